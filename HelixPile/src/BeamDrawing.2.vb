Partial Module BeamDrawing

    ''' <summary>
    ''' In this class similar to walls, the iOption=0 is from top of the basewall to top of the slab, iOption=1 is from bottom of the basewall to top of the slab
    ''' </summary>
    ''' <remarks></remarks>
    Partial Public Class WallElement









        ''' <summary>
        ''' Serialises the element into one text record. It holds a decoded start marker, the name,
        ''' the position and fixity fields joined by Separator, the version-gated fields, the
        ''' per-stage pairs and a decoded end marker, with each group closed by a decoded delimiter.
        ''' FromString must read the fields in exactly this order with the same version number, or
        ''' every later field shifts.
        ''' </summary>
        Public Overloads Function ToString(ByRef Separator As String, ByRef _CADObjectVersionNumber As Double) As String
            Dim str As String = Nothing
            str &= TextDecoder.Decode("", 59072)
            ' An empty Name is replaced on the object itself, not only in the output, so calling
            ' ToString can change Name.
            If Name = "" Then
                Name = TextDecoder.Decode("", 58411)
            End If
            str = str & Name & TextDecoder.Decode("", 62067)
            str = str & WallIndex & Separator & XPosition & Separator & Xoff & Separator & Top & Separator & Bottom & Separator & Left & Separator & PositionOption & Separator
            str = str & FIX_ROT_bot & Separator & FIX_ROT_top & Separator & FIX_TR_bot & Separator & FIX_TR_top & TextDecoder.Decode("", 62067)
            ' IsSlave is written only at or above the version threshold from GetDouble(215), and
            ' FromString applies the same test when reading.
            If _CADObjectVersionNumber >= BinaryResources.GetDouble(215) Then
                str = str & IsSlave & TextDecoder.Decode("", 62067)
            End If

            Dim i As Integer
            Dim iNumOfBaseWallStages As Integer
            ' GetUpperBound throws when IsActive is Nothing; the catch writes -1, which FromString
            ' reads as "no stage entries". For example, three stages give upper bound 2, so "2" is
            ' written followed by three IsActive/WallProperty pairs.
            Try
                iNumOfBaseWallStages = IsActive.GetUpperBound(0)
            Catch ex As Exception
                iNumOfBaseWallStages = -1
            End Try
            str = str & iNumOfBaseWallStages & TextDecoder.Decode("", 62067)
            If iNumOfBaseWallStages >= 0 Then
                For i = 0 To iNumOfBaseWallStages
                    ' Each stage writes IsActive and WallProperty at the same index, so
                    ' WallProperty must be at least as long as IsActive.
                    str = str & IsActive(i) & Separator & WallProperty(i) & TextDecoder.Decode("", 62067)
                Next i
            End If

            ' Records below the GetDouble(716) threshold omit this field, and FromString then
            ' defaults it to True.
            If _CADObjectVersionNumber >= BinaryResources.GetDouble(716) Then
                str = str & UseDifferentWallSections & TextDecoder.Decode("", 62067)
            End If
            str &= TextDecoder.Decode("", 62583)
            Return str
        End Function

        ''' <summary>
        ''' Parses a record written by ToString. Each UnitConversions.GetTextToCharNew call advances
        ''' the cursor i1 through SourceString, and i1 is ByRef so the caller resumes after this
        ''' record. This first call discards the start marker.
        ''' </summary>
        Public Sub FromString(ByRef SourceString As String, ByRef Separator As String, ByRef _CADObjectVersionNumber As Double, ByRef i1 As Integer)

            Dim i As Integer
            UnitConversions.GetTextToCharNew(SourceString, i1)
            Me.Name = UnitConversions.GetTextToCharNew(SourceString, i1)

            ' Fields that ToString follows with Separator are read here with Separator and True,
            ' and fields it follows with the decoded delimiter use the shorter call. CInt, CDbl
            ' and CBool throw InvalidCastException on text that does not convert, which aborts the
            ' load.
            Me.WallIndex = CInt(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))
            Me.XPosition = CDbl(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))


            Me.Xoff = CDbl(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))


            Me.Top = CDbl(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))
            Me.Bottom = CDbl(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))
            Me.Left = CDbl(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))
            Me.PositionOption = CInt(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))


            Me.FIX_ROT_bot = CBool(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))
            Me.FIX_ROT_top = CBool(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))

            Me.FIX_TR_bot = CBool(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))
            Me.FIX_TR_top = CBool(UnitConversions.GetTextToCharNew(SourceString, i1))

            ' Older records carry no IsSlave field, so it is reset to False rather than keeping a
            ' value from earlier state.
            If _CADObjectVersionNumber >= BinaryResources.GetDouble(215) Then
                Me.IsSlave = CBool(UnitConversions.GetTextToCharNew(SourceString, i1))
            Else
                Me.IsSlave = False
            End If


            ' A stored count of -1 means no stages were written; single-element arrays are then
            ' allocated so reads at index 0 still work. Otherwise both arrays are sized to the
            ' stored upper bound, and any previous contents are discarded.
            Dim iNumOfBaseWallStages As Integer = CInt(UnitConversions.GetTextToCharNew(SourceString, i1))
            If iNumOfBaseWallStages >= 0 Then
                ReDim IsActive(iNumOfBaseWallStages)
                ReDim WallProperty(iNumOfBaseWallStages)
                For i = 0 To iNumOfBaseWallStages
                    IsActive(i) = CBool(UnitConversions.GetTextToCharNew(SourceString, i1, Separator, True))
                    WallProperty(i) = CInt(UnitConversions.GetTextToCharNew(SourceString, i1))
                Next i
            Else
                Try
                    ReDim IsActive(0)
                    ReDim WallProperty(0)
                Catch ex As Exception

                End Try
            End If


            ' Defaulted to True before the version gate, so records below the GetDouble(716)
            ' threshold load with UseDifferentWallSections on.
            Me.UseDifferentWallSections = True
            If _CADObjectVersionNumber >= BinaryResources.GetDouble(716) Then
                Me.UseDifferentWallSections = CBool(UnitConversions.GetTextToCharNew(SourceString, i1))
            End If


            ' Consumes the end marker written by ToString so that i1 points past this record.
            UnitConversions.GetTextToCharNew(SourceString, i1)
        End Sub
        ''' <summary>
        ''' Resizes the stage arrays to upper bound iNumberOfStages, which is one more entry than
        ''' that number, keeping existing entries. New stages start inactive with WallProperty 0,
        ''' and shrinking drops the last stages.
        ''' </summary>
        Public Sub ResetStages(ByRef iNumberOfStages As Integer)

            ReDim Preserve IsActive(iNumberOfStages)
            ReDim Preserve WallProperty(iNumberOfStages)

        End Sub


        ''' <summary>
        ''' Reallocates every result array without Preserve, so all prior results reset to zero or
        ''' False. Both arguments are upper bounds: element arrays get NumOfWallElm + 1 entries and
        ''' stage arrays NumOfStages + 1. Two-dimensional arrays are indexed by element first and
        ''' stage second.
        ''' </summary>
        Public Sub ResetResultElements(ByRef NumOfWallElm As Integer, ByVal NumOfStages As Integer)
            ReDim Me.Elevations(NumOfWallElm)


            ReDim Me.AxialForce(NumOfWallElm, NumOfStages)
            ReDim Me.MomentI(NumOfWallElm, NumOfStages)
            ReDim Me.MomentJ(NumOfWallElm, NumOfStages)
            ReDim Me.ShearI(NumOfWallElm, NumOfStages)
            ReDim Me.ShearJ(NumOfWallElm, NumOfStages)
            ReDim Me.Displacements(NumOfWallElm, NumOfStages)
            ReDim Me.ModulusTop(NumOfWallElm, NumOfStages)
            ReDim Me.StiffnessMatrix(NumOfWallElm, NumOfStages)
            ReDim Me.ElasticModulusMajor(NumOfWallElm, NumOfStages)
            ReDim Me.Compliance(NumOfWallElm, NumOfStages)
            ReDim Me.StressCheck(NumOfWallElm, NumOfStages)
            ReDim Me.StressCheckM(NumOfWallElm, NumOfStages)
            ReDim Me.StressCheckV(NumOfWallElm, NumOfStages)


            ReDim Me.ActiveFlags(NumOfStages)
            ReDim Me.AxialGrid(NumOfWallElm, NumOfStages)
            ReDim Me.AxialLoadJ(NumOfWallElm, NumOfStages)
            ReDim Me.Areas(NumOfStages)
            ReDim Me.CircumferentialForces(NumOfStages)
            ReDim Me.CapacityFactors(NumOfStages)
            ReDim Me.CircumferentialStresses(NumOfStages)
            ReDim Me.BucklingStresses(NumOfStages)
            ReDim Me.Buckled(NumOfStages)
            ReDim Me.EnvelopeMaxMoment(NumOfWallElm)
            ReDim Me.EnvelopeMinMoment(NumOfWallElm)
            ReDim Me.Curvatures(NumOfWallElm)
            ReDim Me.EnvelopeMaxShearJ(NumOfWallElm)
            ReDim Me.EnvelopeMinShearI(NumOfWallElm)
            ReDim Me.EnvelopeMinShearJ(NumOfWallElm)
            ReDim Me.CoefficientsA(NumOfStages)
            ReDim Me.CoefficientsB(NumOfStages)
            ReDim Me.Eccentricities(NumOfWallElm)
            ReDim Me.GlobalMinMoment(NumOfWallElm)
            ReDim Me.EnvelopeMaxPrimary(NumOfWallElm)
            ReDim Me.Costs(NumOfWallElm)
            ReDim Me.EnvelopeMaxSecondary(NumOfWallElm)
            ReDim Me.EnvelopeMinSecondary(NumOfWallElm)
            ReDim Me.Masses(NumOfStages)
            ReDim Me.NodalCoefB(NumOfStages)
            ReDim Me.Frequencies(NumOfStages)

            ReDim Me.ResultMatrixH(NumOfWallElm, NumOfStages)
            ReDim Me.ResultMatrixI(NumOfWallElm, NumOfStages)

            ReDim Me.ElementLoads(NumOfStages)
            ReDim Me.NodalLimitsL(NumOfStages)

            ReDim Me.AxialForceMax(NumOfStages)
            ReDim Me.AxialForceMin(NumOfStages)
            ReDim Me.IsSelected(NumOfStages)
            ReDim Me.Levels(NumOfStages)
            ReDim Me.Heights(NumOfStages)
            ReDim Me.NodalRatesT(NumOfStages)
            ReDim Me.IsFixed(NumOfStages)
            ReDim Me.Capacities(NumOfStages)
            ReDim Me.NodalValuesW(NumOfStages)

            ReDim Me.HasBraces(NumOfStages)
            ReDim Me.IsCracked(NumOfStages)
            ReDim Me.EndStress(NumOfStages)

            ReDim Me.Clearances(NumOfStages)
            ReDim Me.EndCapacity(NumOfStages)
            ReDim Me.Anchors(NumOfStages)
            ReDim Me.NodalValuesCd(NumOfStages)
            ReDim Me.Connections(NumOfStages)
            ReDim Me.Joints(NumOfStages)
            ReDim Me.NodalValuesCg(NumOfStages)
            ReDim Me.CheckRatios(NumOfStages)
            ReDim Me.Braces(NumOfStages)
            ReDim Me.NodalValuesCj(NumOfStages)
            ReDim Me.NodalValuesCk(NumOfStages)
            ReDim Me.Bolts(NumOfStages)
        End Sub


        ''' <summary>
        ''' Sets the elevation of the wall Slab to its Base Wall
        ''' </summary>
        ''' <param name="WP_indx">Index of the BaseWall in iELWM</param>
        ''' <remarks></remarks>
        Public Sub SetElevationsAllElements(ByRef oWaterFoundation As SummaryTableBuilder.DesignSection, ByRef WP_indx As Integer)
            Dim jStg As Integer = oWaterFoundation.GetNumberOfStages
            Dim bw_ws_indx As Integer
            ' Anchors attached to base wall WP_indx get their elevations recomputed from the
            ' Settings of the wall they index, using the stage count read once above. A failure
            ' for one anchor is swallowed, so the remaining anchors are still processed.
            For bw_ws_indx = 0 To oWaterFoundation.Anchors.Count - 1
                Try
                    If oWaterFoundation.Anchors.Item(bw_ws_indx).WallIndex = WP_indx Then
                        oWaterFoundation.Anchors(bw_ws_indx).SetElevationsFromBaseWall(oWaterFoundation.Walls(oWaterFoundation.Anchors(bw_ws_indx).WallIndex).Settings, jStg)
                    End If
                Catch ex As Exception

                End Try
            Next
        End Sub
        ''' <summary>
        ''' Fits the element onto the base wall's nodes. na counts node intervals between the
        ''' indices Find_iAtEL gives for Top and Bottom, and ResetResultElements gives Elevations na
        ''' + 1 slots while clearing all results. The bottom index must not be below the top index.
        ''' </summary>
        Public Sub SetElevationsFromBaseWall(ByRef Wall As WallAnalysis.WallSolver, ByRef Nstages As Integer)
            Dim i As Integer
            Dim nBaseWallElms As Integer = Wall.RES.EL.GetUpperBound(0)
            Dim bw_top_elm As Integer = Find_iAtEL(Wall, Me.Top)
            Dim bw_bot_elm As Integer = Find_iAtEL(Wall, Me.Bottom)
            Dim na As Integer = bw_bot_elm - bw_top_elm
            Me.ResetResultElements(na, Nstages)

            ' The end points take Top and Bottom exactly and interior points copy base wall node
            ' elevations. For example, top index 4 and bottom index 9 give na = 5,
            ' Elevations(1..4) = EL(5..8) and Elevations(5) = Bottom. With na = 0, Bottom
            ' overwrites Top in the single slot.
            Elevations(0) = Me.Top
            For i = 1 To na - 1
                Elevations(i) = Wall.RES.EL(bw_top_elm + i)
            Next i
            Elevations(na) = Me.Bottom
        End Sub


        ''' <summary>
        ''' Returns True only when the element belongs to base wall WIndx and IsActive is True for
        ''' at least one stage, stopping at the first active stage. IsActive must be allocated.
        ''' </summary>
        Public Function IsUsed(ByRef WIndx As Integer) As Boolean
            Dim i As Integer
            IsUsed = False
            If Me.WallIndex = WIndx Then
                For i = 0 To IsActive.GetUpperBound(0)
                    If IsActive(i) Then
                        IsUsed = True
                        Exit For
                    End If
                Next i
            End If

        End Function

        ''' <summary>
        ''' Returns the highest Top among elements whose IsUsed(StageNum) is True, starting from
        ''' BaseWall.Top. The result is never below BaseWall.Top, and an empty list returns
        ''' BaseWall.Top.
        ''' </summary>
        Public Function WallElementsTopEL(ByRef BaseWall As WallAnalysis.RetainingWall, ByRef WallElementsList As List(Of WallElement), ByRef StageNum As Integer) As Double
            WallElementsTopEL = BaseWall.Top
            If WallElementsList.Count > 0 Then
                Dim i As Integer
                For i = 0 To WallElementsList.Count - 1
                    If WallElementsList(i).IsUsed(StageNum) Then
                        WallElementsTopEL = Math.Max(WallElementsTopEL, WallElementsList(i).Top)
                    End If
                Next i
            End If
        End Function

        ''' <summary>
        ''' Returns the lowest Bottom among elements whose IsUsed(StageNum) is True, starting from
        ''' the base wall bottom Top - L. For an inclined wall, the start uses the vertical
        ''' projection L times the cosine of BetaWall scaled by GetDouble(10) / GetDouble(90).
        ''' </summary>
        Public Function WallElementsBotEL(ByRef BaseWall As WallAnalysis.RetainingWall, ByRef WallElementsList As List(Of WallElement), ByRef StageNum As Integer) As Double
            WallElementsBotEL = BaseWall.Top - BaseWall.L
            If BaseWall.WallIsInclined Then WallElementsBotEL = BaseWall.Top - BaseWall.L * Math.Cos(BaseWall.BetaWall * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
            If WallElementsList.Count > 0 Then
                Dim i As Integer
                For i = 0 To WallElementsList.Count - 1
                    If WallElementsList(i).IsUsed(StageNum) Then
                        WallElementsBotEL = Math.Min(WallElementsBotEL, WallElementsList(i).Bottom)
                    End If
                Next i
            End If
        End Function


        ''' <summary>
        ''' Returns the highest Top among elements on base wall BaseWallIndex that are active at
        ''' StgNum, also counting MyWall.Top when the stage's fb flag is set. When no element
        ''' qualifies, the result is MyWall.Top whatever fb is, so the GetDouble(717) start only
        ''' matters when an element is active and fb is False.
        ''' </summary>
        Public Function WallElementTopCurrentStage(ByRef StgNum As Integer, ByRef _Stage As StageHelpers.WallModel, ByRef WallElmsColl As List(Of WallElement), ByRef BaseWallIndex As Integer) As Double
            Dim TempVar As Double = BinaryResources.GetDouble(717)
            Dim ACTIVE_ELM_EXISTS As Boolean = False
            If _Stage.Stages(StgNum).fb = True Then TempVar = _Stage.MyWall.Top

            For ElmIndx As Integer = 0 To WallElmsColl.Count - 1
                ' AndAlso keeps IsActive(StgNum) from being read for elements of other base walls.
                ' Elements on this base wall need an IsActive array that covers StgNum.
                If WallElmsColl.Item(ElmIndx).WallIndex = BaseWallIndex AndAlso WallElmsColl.Item(ElmIndx).IsActive(StgNum) Then
                    TempVar = Math.Max(TempVar, WallElmsColl.Item(ElmIndx).Top)
                    ACTIVE_ELM_EXISTS = True
                End If
            Next
            If ACTIVE_ELM_EXISTS = False Then TempVar = _Stage.MyWall.Top
            Return TempVar
        End Function
        ''' <summary>
        ''' Mirrors the top search with Math.Min, the stage's fa flag and the base wall bottom Top -
        ''' L. It starts from GetDouble(252) and falls back to the bottom when no element on this
        ''' base wall is active.
        ''' </summary>
        Public Function WallElementBottomCurrentStage(ByRef StgNum As Integer, ByRef _Stage As StageHelpers.WallModel, ByRef WallElmsColl As List(Of WallElement), ByRef BaseWallIndex As Integer) As Double
            Dim TempVar As Double = BinaryResources.GetDouble(252)
            Dim ACTIVE_ELM_EXISTS As Boolean = False
            If _Stage.Stages(StgNum).fa = True Then TempVar = _Stage.MyWall.Top - _Stage.MyWall.L

            For ElmIndx As Integer = 0 To WallElmsColl.Count - 1
                If WallElmsColl.Item(ElmIndx).WallIndex = BaseWallIndex AndAlso WallElmsColl.Item(ElmIndx).IsActive(StgNum) Then
                    TempVar = Math.Min(TempVar, WallElmsColl.Item(ElmIndx).Bottom)
                    ACTIVE_ELM_EXISTS = True
                End If
            Next
            If ACTIVE_ELM_EXISTS = False Then TempVar = _Stage.MyWall.Top - _Stage.MyWall.L
            Return TempVar
        End Function
        ''' <summary>
        ''' Switches off base wall springs at stage StgNum above the current top HC: both A and B
        ''' springs above HC, and only A springs at exactly HC. The scan runs from index 0 and stops
        ''' after the first node below _StageWall.Top, so it relies on EL descending and leaves
        ''' lower nodes untouched.
        ''' </summary>
        Public Sub DeactivateWallSpringsAboveCurrentWallTop(ByRef StgNum As Integer, ByRef _BaseWall As WallAnalysis.WallSolver, ByRef WallElmsColl As List(Of WallElement), ByRef BaseWallIndex As Integer, ByRef _StageWall As WallAnalysis.RetainingWall, ByRef _Stage As StageHelpers.WallModel)

            Dim HC As Double = WallElementTopCurrentStage(StgNum, _Stage, WallElmsColl, BaseWallIndex)

            For ElmIndx As Integer = 0 To _BaseWall.RES.EL.GetUpperBound(0)
                If _BaseWall.RES.EL(ElmIndx) > HC Then

                    _BaseWall.ActiveSpringsA(ElmIndx).IsActive(StgNum) = False
                    _BaseWall.ActiveSpringsB(ElmIndx).IsActive(StgNum) = False

                    _BaseWall.PassiveSpringsA(ElmIndx).IsActive(StgNum) = False
                    _BaseWall.PassiveSpringsB(ElmIndx).IsActive(StgNum) = False
                Else
                    ' This is an exact Double comparison, so the branch runs only when a node lies
                    ' exactly at HC.
                    If _BaseWall.RES.EL(ElmIndx) = HC Then
                        _BaseWall.ActiveSpringsA(ElmIndx).IsActive(StgNum) = False
                        _BaseWall.PassiveSpringsA(ElmIndx).IsActive(StgNum) = False
                    End If
                End If
                If _BaseWall.RES.EL(ElmIndx) < _StageWall.Top Then Exit For
            Next
        End Sub
        ''' <summary>
        ''' Inserts the Top of each element with IsUsed(StageIndex) True, then SpringTopEl, into the
        ''' descending array EL. A value is passed to Array_InsertPoint at index iEL only when it
        ''' falls strictly between two nodes. Values equal to a node, at or above EL(0), or below
        ''' the last node are not inserted, and the function returns Nothing.
        ''' </summary>
        Public Function InsertWallElementTopPointsToWall(ByRef WallElementsList As List(Of WallElement), _
                                                         ByRef EL() As Double, ByRef StageIndex As Integer, ByRef SpringTopEl As Double) As Object
            Dim ElmIndx As Integer
            Dim UBnd As Integer = WallElementsList.Count - 1
            Dim iEL As Integer
            For ElmIndx = 0 To UBnd
                If WallElementsList(ElmIndx).IsUsed(StageIndex) Then
                    If WallElementsList(ElmIndx).Top < EL(0) Then
                        ' The upper bound is re-read for each element because an earlier insertion
                        ' may have lengthened EL. For example, with EL = {10, 8, 6} and Top 7, iEL
                        ' = 1 matches nothing, and at iEL = 2 7 < 8 and 7 > 6, so
                        ' Array_InsertPoint is called with index 2.
                        Dim elUpperBound As Integer = EL.GetUpperBound(0)
                        For iEL = 1 To elUpperBound
                            If WallElementsList(ElmIndx).Top = EL(iEL) Then
                                Exit For
                            ElseIf WallElementsList(ElmIndx).Top < EL(iEL - 1) And WallElementsList(ElmIndx).Top > EL(iEL) Then
                                Array_InsertPoint(EL, WallElementsList(ElmIndx).Top, iEL)

                                Exit For
                            End If
                        Next iEL
                    End If
                End If
            Next ElmIndx


            ' SpringTopEl follows the same rule after the element tops, so it is compared against
            ' the already extended array.
            If SpringTopEl < EL(0) Then
                Dim elUpperBound As Integer = EL.GetUpperBound(0)
                For iEL = 1 To elUpperBound
                    If SpringTopEl = EL(iEL) Then
                        Exit For
                    ElseIf SpringTopEl < EL(iEL - 1) And SpringTopEl > EL(iEL) Then
                        Array_InsertPoint(EL, SpringTopEl, iEL)
                        Exit For
                    End If
                Next iEL
            End If

            Return Nothing
        End Function


        ''' <summary>
        ''' Marks base wall nodes Excluded at stage StgNum when they lie above RES.Top or below
        ''' RES.Top - RES.L. The forward scan stops after the first node below RES.Top. For example,
        ''' with Top 0, L 10 and EL {2, 1, 0, -5, -10, -12}, it excludes 2 and 1 and stops at -5.
        ''' </summary>
        Public Sub DeactivateBaseWallSTRaboveCurrentWallTop(ByRef StgNum As Integer, ByRef BaseWall As WallAnalysis.WallSolver, ByRef WallElmsColl As List(Of WallElement), ByRef BaseWallIndex As Integer)

            Dim InsertionPointTop As Double = BaseWall.RES.Top
            Dim InsertionPointBot As Double = BaseWall.RES.Top - BaseWall.RES.L



            For jEL As Integer = 0 To BaseWall.RES.EL.GetUpperBound(0)
                If BaseWall.RES.EL(jEL) > InsertionPointTop Then
                    BaseWall.RES.Excluded(jEL, StgNum) = True


                End If



                If BaseWall.RES.EL(jEL) < BaseWall.RES.Top Then Exit For
            Next jEL
            ' The backward scan from the last node excludes nodes below the bottom and stops at
            ' the first node at or above it. In the same example it excludes -12 and stops at -10.
            For jEL As Integer = BaseWall.RES.EL.GetUpperBound(0) To 0 Step -1
                If BaseWall.RES.EL(jEL) >= InsertionPointBot Then
                    Exit For
                Else
                    BaseWall.RES.Excluded(jEL, StgNum) = True


                End If
            Next jEL

        End Sub

    End Class

End Module
