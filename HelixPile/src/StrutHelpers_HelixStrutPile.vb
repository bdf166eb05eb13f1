' Computes display colors, structural safety factors and steel beam-check data for a strut,
' including a strut that other splayed struts bear on along its length. In the plan model, the
' splay connection points on the strut are gathered and sorted, then turned into segments. The
' strut's end forces and the splays' axial components give each segment its axial force, and
' self-weight, splay weight and transverse splay forces become moments. One check and one load per
' segment, usually plus one at midspan, go into two caller lists kept in the same order. For 3D
' FEM results, Has3FEMresults guards the stage, after which checks and loads are produced per FEM
' point, again index-aligned. Stage numbers are capped at each strut's IsActive bound before use,
' and the plan-model methods store the plan length as the support's free length.
Partial Module StrutHelpers
    Partial Public Class Strut
        '0=generic
        '1=strutpile
        '2=wall
        Public Function Return_StressCheckColor(ByRef xStage As Integer, ByRef bCheckFS() As Boolean, ByRef IsStaticComb As Boolean, ByRef StTypeStress As Boolean, ByRef StrutPileTypes As List(Of StrutModel.Strut)) As System.Drawing.Color
            Dim setFS As Integer = 0
            Dim b_UseFS As Boolean
            Dim pencolor As System.Drawing.Color = Nothing

            ' The base color depends on the section type: a strut-pile section (1) takes the color
            ' of the StrutPileTypes entry at SP_Index, generic (0) is crimson and wall (2) is
            ' burlywood. A static combination forces white. This indexing sits outside the Try, so
            ' an out-of-range SP_Index reaches the caller as an exception.
            Select Case StrutSectionType
                Case 1
                    pencolor = StrutPileTypes(SP_Index).MainStrutSection.MyColor
                Case 0
                    pencolor = Color.Crimson
                Case 2
                    pencolor = Color.BurlyWood
            End Select
            If IsStaticComb Then
                pencolor = Color.White
            End If
            ' The base color above is returned only when this block throws, for instance when
            ' bCheckFS has fewer than two entries; otherwise the overload's result replaces it.
            Try
                b_UseFS = False
                ' Stress coloring is switched on only when flag 1 of bCheckFS and StTypeStress are
                ' both set. The code type passed on is 0 by default, 1 when metric and 2 when
                ' solving, with the solving test winning when both hold.
                If bCheckFS(1) Then
                    If StTypeStress = True Then
                        b_UseFS = True
                        If UnitConversions.IsMetric Then
                            setFS = 1
                        End If
                        If UnitConversions.IsSolving Then
                            setFS = 2
                        End If
                    End If
                End If
                pencolor = Return_StressCheckColor(xStage, b_UseFS, setFS, IsStaticComb, StTypeStress)
            Catch ex As Exception

            End Try

            Return pencolor

        End Function

        ''' <summary>
        ''' Starts from crimson, or white for a static combination, and switches to the support's
        ''' stress color only when both flags are set. The stage is capped at the upper bound of
        ''' IsActive first, so a stage past the strut's last one uses the last.
        ''' </summary>
        Public Function Return_StressCheckColor(ByRef xStage As Integer, ByRef b_UseFS As Boolean, ByRef codeType As Integer, ByRef IsStaticComb As Boolean, ByRef StTypeStress As Boolean) As System.Drawing.Color
            Dim pencolor As System.Drawing.Color = Color.Crimson
            If IsStaticComb Then
                pencolor = Color.White
            End If

            If StTypeStress And b_UseFS Then
                pencolor = SupportDrawingModule.BoringSectionRenderer.SupportStressColor(MySupport, Math.Min(xStage, IsActive.GetUpperBound(0)), 0, codeType)
            End If
            Return pencolor
        End Function
        ''' <summary>
        ''' Picks the structural safety factor for a stage. Service combinations always get 1.0.
        ''' Otherwise the stage's own wall value applies when its UseWallFS flag is set, and a user
        ''' soil code set, when in use, can override it.
        ''' </summary>
        Public Function Return_STR_SafetyFactor(ByRef xStage As Integer, ByRef MyGeotech As SummaryTableBuilder.DesignSection, ByRef MyComboTypeCode As SteelCodes.SteelCode) As Double
            Dim val As Double = 1.0
            If MyComboTypeCode.IsService = False Then
                Dim wallFS As Double = 1.0
                Dim tempFINcode As Integer
                Dim userTempCode As New SoilCodeDefaults.SoilCodeSet
                SoilCodeDefaults.Reset_SoilCode(userTempCode)
                Dim XS As Integer = Math.Min(xStage, MyGeotech.GetNumberOfStages)
                If MyGeotech.Walls(0).Stages(XS).UseWallFS Then
                    val = MyGeotech.Walls(0).Stages(xStage).FS_STR_Wall
                End If
                ' The code set is consulted when stage 0 enables multiple codes or stage XS
                ' enables its soil code, and only case 0 of that set is read. A non-positive
                ' F_Wall falls back to 1.0, and when the set's UseWallFS is on, its value replaces
                ' any stage value chosen above.
                If MyGeotech.Walls(0).Stages(0).UseMultipleCodes = True Or MyGeotech.Walls(0).Stages(XS).SoilCode_Use = True Then
                    tempFINcode = MyGeotech.Return_CurrentUserSoilCode
                    MyGeotech.Return_TempUserCode(XS, tempFINcode, userTempCode)
                    Dim bUseWallFS As Boolean = userTempCode.Cases(0).UseWallFS
                    wallFS = userTempCode.Cases(0).F_Wall
                    If wallFS <= 0.0 Then wallFS = 1.0
                    If bUseWallFS Then
                        val = wallFS
                    End If
                End If
            End If

            Return val
        End Function
        ''' <summary>
        ''' True when any active connected strut of GENERALTYPE 2 or 3 has its end connection tagged
        ''' with this strut, or is type 3 with its start connection tagged so. Each connected
        ''' strut's stage is capped at its own IsActive bound. Declared without a return type, so
        ''' callers receive the Boolean as Object.
        ''' </summary>
        Public Function SplaysAreConnected(ByRef xStage As Integer, ByRef ConnectedStruts As List(Of Strut))
            Dim XST As Integer = Math.Min(xStage, IsActive.GetUpperBound(0))
            For Each connected In ConnectedStruts
                Dim XACT As Integer = Math.Min(XST, connected.IsActive.GetUpperBound(0))
                If connected.IsActive(XACT) Then
                    If connected.GENERALTYPE = 2 Or connected.GENERALTYPE = 3 Then
                        If connected.EndConnectionItemTag = Tag Then
                            Return True
                        ElseIf connected.GENERALTYPE = 3 Then
                            If connected.StartConnectionItemTag = Tag Then
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Builds beam checks (SBC) and matching loads (All3E) for this strut as a simply supported
        ''' span of plan length L carrying splay struts. Both lists are cleared first and then
        ''' filled in step. Nothing is added when no active splay lands strictly inside the span.
        ''' </summary>
        Public Sub SetupSplayedStrutBeamChecksCompleteLoad(ByRef xStage As Integer,
                                                   ByRef ConnectedStruts As List(Of Strut),
                                                   ByRef TestBoreholes As System.Collections.Generic.List(Of NodeTools.Node),
                                                   ByRef SP As ProjectInfoHelper.ProjectInfo2,
                                                   ByRef WallPerimeters As List(Of WallModel.WallPerimeter),
                                                   ByRef BH As List(Of WalerAnalysis.Waler),
                                                   ByRef SBC As List(Of SteelBeamXml.BeamCheckData),
                                                   ByRef All3E As List(Of BeamLoadFunctions.BeamLoad),
                                                   ByRef defaultUnits As CountryLookup.ProjectModel)
            SBC.Clear()
            All3E.Clear()
            Dim XST As Integer = Math.Min(xStage, IsActive.GetUpperBound(0))
            Dim bpax As New List(Of Double)
            Dim strIdx As New List(Of Integer)
            Dim JJ As Integer = -1
            Dim startNode As New NodeTools.Node(False)
            Dim endNode As New NodeTools.Node(False)

            SetStartAndEndNodes(startNode, endNode, TestBoreholes, Nothing, Nothing, WallPerimeters, BH, False, defaultUnits, False, False)
            Dim angle As Double = GeometryHelpers.FindAnglefromX(startNode, endNode)
            Dim L As Double = GeometryHelpers.Node_DistancePlan(startNode, endNode)
            Dim splayAng As New List(Of Double)
            Dim IsStartingNode As New List(Of Boolean)
            ' Index 0 of the four parallel lists is the strut start at position 0 with no splay
            ' (strIdx -1). Each splay hit appends one entry to every list, so the lists stay
            ' aligned by index.
            bpax.Add(0.0)
            splayAng.Add(0.0)
            strIdx.Add(-1)
            IsStartingNode.Add(False)
            MySupport.Lfree = L
            For Each splayStrut In ConnectedStruts
                JJ += 1
                Dim XACT As Integer = Math.Min(XST, splayStrut.IsActive.GetUpperBound(0))

                If splayStrut.IsActive(XACT) Then


                    If splayStrut.GENERALTYPE = 2 Or splayStrut.GENERALTYPE = 3 Then
                        If splayStrut.EndConnectionItemTag = Tag Then
                            Dim lp As Double
                            ' OFFset2 is measured from this strut's start unless OffsetFromEnd is
                            ' set; for example, L = 10 with OFFset2 = 3 from the end gives lp = 7.
                            ' Points at or beyond either end are dropped, since they would not
                            ' split the span.
                            If splayStrut.OffsetFromEnd Then
                                lp = L - splayStrut.OFFset2
                            Else
                                lp = splayStrut.OFFset2
                            End If
                            If lp > 0.0 And lp < L Then
                                strIdx.Add(JJ)
                                bpax.Add(lp)
                                Dim startNode1 As New NodeTools.Node(False)
                                Dim endNode1 As New NodeTools.Node(False)
                                splayStrut.SetStartAndEndNodes(startNode1, endNode1, TestBoreholes, Nothing, Nothing, WallPerimeters, BH, False, defaultUnits, False, False)
                                ' The splay's direction runs from its end node back to its start
                                ' node and is expressed relative to this strut's axis. Its cosine
                                ' later gives the axial share and its sine the transverse share.
                                Dim ang As Double = GeometryHelpers.FindAnglefromX(endNode1, startNode1)
                                ang = ang - angle
                                splayAng.Add(ang)
                                IsStartingNode.Add(True)
                            End If
                        End If
                        ' A type 3 strut can bear on this strut at both ends, so its start
                        ' connection, located with OFFset1 and OffsetStartFromEnd, is checked on
                        ' its own and can add a second breakpoint.
                        If splayStrut.GENERALTYPE = 3 Then
                            If splayStrut.StartConnectionItemTag = Tag Then
                                Dim lp As Double
                                If splayStrut.OffsetStartFromEnd Then
                                    lp = L - splayStrut.OFFset1
                                Else
                                    lp = splayStrut.OFFset1
                                End If
                                If lp > 0.0 And lp < L Then
                                    strIdx.Add(JJ)
                                    bpax.Add(lp)
                                    Dim startNode1 As New NodeTools.Node(False)
                                    Dim endNode1 As New NodeTools.Node(False)
                                    splayStrut.SetStartAndEndNodes(startNode1, endNode1, TestBoreholes, Nothing, Nothing, WallPerimeters, BH, False, defaultUnits, False, False)
                                    Dim ang As Double = GeometryHelpers.FindAnglefromX(endNode1, startNode1)
                                    ang = ang - angle
                                    splayAng.Add(ang)
                                    IsStartingNode.Add(False)
                                End If
                            End If
                        End If

                    End If

                End If

            Next
            ' A count of 1 means only the start point was recorded, so both output lists are left
            ' empty.
            If bpax.Count <> 1 Then
                'create X sequence
                Dim nN As Integer
                Dim II As Integer
                Dim tval As Double
                Dim t2 As Integer
                'rearrange
                If bpax.Count > 2 Then
                    nN = bpax.Count - 2
                    For JJ = 1 To nN
                        For II = JJ + 1 To bpax.Count - 1
                            If bpax(II) < bpax(JJ) Then
                                Call GeometryHelpers.SwapValues(bpax(II), bpax(JJ))
                                Call GeometryHelpers.SwapValues(strIdx(II), strIdx(JJ))
                                Call GeometryHelpers.SwapValues(splayAng(II), splayAng(JJ))
                                Call GeometryHelpers.SwapValues(IsStartingNode(II), IsStartingNode(JJ))
                            End If
                        Next
                    Next
                End If
                ' The end point L closes the sequence. IsStartingNode gets no entry here; the loop
                ' below only reads it up to the last splay index t2.
                bpax.Add(L)
                splayAng.Add(0.0)
                strIdx.Add(-1)
                ' pa(k) is the axial force in the segment from breakpoint k to k+1. It starts at
                ' the support's start force, and each splay subtracts its axial component; for
                ' example, FxST 100 and one splay force 40 at 60° (cos 0.5) give 100 then 80. The
                ' last entry also subtracts FxEND.
                Dim pa As New List(Of Double)
                pa.Add(MySupport.FxST(XST))
                Dim N1 As Double = MySupport.FxST(XST)
                Dim pwf As New List(Of Double)
                pwf.Add(0.0)
                t2 = strIdx.Count - 2
                JJ = 1
                While JJ <= t2
                    If strIdx(JJ) >= 0 Then
                        Dim splayStrut As Strut = ConnectedStruts(strIdx(JJ))
                        Dim XACT As Integer = Math.Min(XST, splayStrut.IsActive.GetUpperBound(0))
                        ' A splay found through its end connection contributes its FxST, and one
                        ' found through its start connection contributes its FxEND.
                        If IsStartingNode(JJ) Then
                            tval = -splayStrut.MySupport.FxST(XACT) * Math.Cos(splayAng(JJ))
                        Else
                            tval = -splayStrut.MySupport.FxEND(XACT) * Math.Cos(splayAng(JJ))
                        End If
                        N1 = N1 + tval
                        pa.Add(N1)
                        ' Half of each splay's weight acts as a point load at its breakpoint,
                        ' stored in pwf aligned with bpax; both span ends get 0.
                        Dim pw As Double = splayStrut.Return_Weight_ForceUnits(defaultUnits) / 2.0
                        pwf.Add(pw)
                    End If
                    JJ += 1
                End While
                N1 = N1 - MySupport.FxEND(XST)
                pa.Add(N1)
                pwf.Add(0.0)
                'non uniform weight
                Dim t3 As Integer = bpax.Count - 1
                Dim Mx As New List(Of Double)
                II = t3
                For JJ = 0 To II
                    Mx.Add(0.0)
                Next
                Dim Wp As Double
                Dim lp As Double
                Dim U As Integer
                ' For each splay load P at Wp, Mx(JJ) first gets the simply supported moment under
                ' the load, P·Wp·(L−Wp)/L; for example, P = 2, Wp = 4 and L = 10 give 4.8. It then
                ' gets the moment that same load gives at each later breakpoint, using the side of
                ' the influence line on which that point lies.
                For JJ = 1 To t3 - 1
                    Wp = bpax(JJ)
                    lp = L - Wp
                    Mx(JJ) += pwf(JJ) * Wp * lp / L
                    U = t3 - 1
                    II = JJ
                    While II <= U
                        If JJ <> II Then
                            If bpax(II) <= bpax(JJ) Then
                                Mx(JJ) += pwf(JJ) * bpax(II) * lp / L
                            Else
                                Mx(JJ) += pwf(JJ) * (L - bpax(II)) * Wp / L
                            End If
                        End If
                        II += 1
                    End While
                Next
                'UNIFORM WEIGHT
                Dim w As Double = Return_Weight_ForceUnits(defaultUnits) / L
                II = t3 - 1
                For JJ = 1 To II
                    Mx(JJ) += 0.5 * w * bpax(JJ) * (L - bpax(JJ))
                Next
                ' Each segment JJ gets one check whose unbraced length is the segment length. Its
                ' load is the segment's axial force with the moment at its right-hand breakpoint,
                ' so the last segment carries Mx(t3) = 0.
                II = t3
                For JJ = 1 To II
                    Dim tbc As SteelBeamXml.BeamCheckData = Nothing
                    Dim l1 As Double = bpax(JJ) - bpax(JJ - 1)
                    tbc = SetBasicBeamCheck(l1, L, defaultUnits)
                    SBC.Add(tbc)
                    Dim b1 As BeamLoadFunctions.BeamLoad = Nothing
                    b1.AxialForce = pa(JJ - 1)
                    b1.MomentX = Mx(JJ)
                    All3E.Add(b1)
                Next
                'interpolate for new MOMENT on wall
                Dim Lw As Double = L / 2.0
                For JJ = 1 To II
                    If Lw > bpax(JJ - 1) And Lw < bpax(JJ) Then
                        tval = Math.Max(pa(JJ - 1), pa(JJ))
                        Dim MwW As Double = GeometryHelpers.Find_VALinBetweenX(Lw, bpax(JJ - 1), Mx(JJ - 1), bpax(JJ), Mx(JJ))
                        MwW += 0.5 * w * Lw * (L - Lw)
                        Dim tbc As SteelBeamXml.BeamCheckData = Nothing
                        Dim l1 As Double = bpax(JJ) - bpax(JJ - 1)
                        tbc = SetBasicBeamCheck(l1, L, defaultUnits)
                        SBC.Insert(JJ, tbc)
                        Dim b1 As BeamLoadFunctions.BeamLoad = Nothing
                        b1.AxialForce = tval
                        b1.MomentX = MwW
                        All3E.Insert(JJ, b1)
                        ' strIdx and splayAng also receive a placeholder at the insertion point,
                        ' but bpax does not.
                        strIdx.Insert(JJ, -1)
                        splayAng.Insert(JJ, 0.0)
                        Exit For
                    End If
                Next
                ' Out-of-plane step: a breakpoint that ListSameValueIndexes reports as unshared
                ' and that holds a splay adds FxST·sin(angle) as a point load. The load acts over
                ' the stretch between the nearest unshared breakpoints on either side and is added
                ' to MomentY of each entry in between.
                Dim tt As Integer = bpax.Count
                For JJ = 1 To tt - 1
                    Dim strI As New List(Of Integer)
                    strI = GeometryHelpers.ListSameValueIndexes(bpax, bpax(JJ), 2)
                    Dim IsZeroPoint As Boolean
                    If strI.Count > 1 Then
                        IsZeroPoint = False
                    Else
                        IsZeroPoint = True
                        If strIdx(JJ) < 0 Then IsZeroPoint = False
                    End If
                    If IsZeroPoint Then
                        Dim IZ As Integer = PreviousBasePosition(JJ, bpax)
                        Dim JZ As Integer = NextBasePosition(JJ, bpax)
                        Dim splayStrut As Strut = ConnectedStruts(strIdx(JJ))
                        Dim XACT As Integer = Math.Min(XST, splayStrut.IsActive.GetUpperBound(0))
                        tval = splayStrut.MySupport.FxST(XACT) * Math.Sin(splayAng(JJ))
                        ' LZ is the stretch length and lp_ is the load's distance from the
                        ' stretch's left end; each point II then uses the simply supported
                        ' point-load formula.
                        Dim LZ As Double = bpax(JZ) - bpax(IZ)
                        Dim lp_ As Double = bpax(JJ) - bpax(IZ)
                        Dim lp_y As Double = L - lp_
                        For II = IZ + 1 To JZ - 1
                            Dim MxZ As Double
                            If bpax(II) - bpax(IZ) <= lp_ Then
                                MxZ = tval * bpax(II) * lp_y / LZ
                            Else
                                MxZ = tval * (LZ - bpax(II)) * lp_ / LZ
                            End If
                            ' BeamLoad is set field by field after = Nothing, so it is a
                            ' structure. Visual Basic copies a list item passed ByRef back into
                            ' the list after the call, which is what makes the addition stick.
                            AddBeamLoadMyy(All3E(II), MxZ)
                        Next
                    End If
                Next

            End If
        End Sub
        Public Sub AddBeamLoadMyy(ByRef sourceBeamForce As BeamLoadFunctions.BeamLoad, ByRef val As Double)
            'out of plane moments add normally
            sourceBeamForce.MomentY += val
        End Sub
        ''' <summary>
        ''' Walks back from Idx and returns the first index whose position differs from px(Idx) at
        ''' two decimals and is not shared with another entry, or 0 when none is found. For example,
        ''' with px = {0, 3, 3, 5, 10} and Idx 3, the two 3s are skipped and 0 is returned.
        ''' </summary>
        Public Function PreviousBasePosition(ByRef Idx As Integer, ByRef px As List(Of Double)) As Integer
            Dim pval As Double = px(Idx)
            For II = Idx - 1 To 0 Step -1
                If Math.Round(px(II), 2) <> Math.Round(pval, 2) Then
                    Dim STI As New List(Of Integer)
                    STI = GeometryHelpers.ListSameValueIndexes(px, px(II), 2)
                    If STI.Count <= 1 Then
                        Return II
                    End If
                End If
            Next
            Return 0
        End Function
        ''' <summary>
        ''' Searches forward in the same way, stopping before the last entry and falling back to the
        ''' last index. With the same px and Idx 1, index 2 equals px(1), so index 3 is returned.
        ''' </summary>
        Public Function NextBasePosition(ByRef Idx As Integer, ByRef px As List(Of Double)) As Integer
            Dim pval As Double = px(Idx)
            For II = Idx + 1 To px.Count - 2
                If Math.Round(px(II), 2) <> Math.Round(pval, 2) Then
                    Dim STI As New List(Of Integer)
                    STI = GeometryHelpers.ListSameValueIndexes(px, px(II), 2)
                    If STI.Count <= 1 Then
                        Return II
                    End If
                End If
            Next
            Return px.Count - 1
        End Function
        ''' <summary>
        ''' Builds a basic check for one segment: L is the segment length, used for Lb and Ly, and
        ''' l2 is the whole span, used for Lx and Ltotal. Effective-length factors, capacities and
        ''' eccentricity are all 1, and the frame is braced and non-sway.
        ''' </summary>
        Public Function SetBasicBeamCheck(ByRef L As Double, ByRef l2 As Double, ByRef defaultUnits As CountryLookup.ProjectModel) As SteelBeamXml.BeamCheckData
            Dim tbc As SteelBeamXml.BeamCheckData = Nothing
            Dim l1 As Double = L
            tbc.AppliedLoad = 0.0
            tbc.PhiFactor = 0.0
            tbc.Eccentricity = 1.0
            tbc.FlexuralCapacity = 1.0
            tbc.ShearCapacity = 1.0
            tbc.Kx = 1.0
            tbc.Ky = 1.0
            tbc.Lb = l1
            tbc.Lx = l2
            tbc.Ly = l1
            tbc.Ltotal = l2
            tbc.IsBraced = True
            tbc.IsSwayFrame = False
            ' PhiFactor is 180 only for a generic section (type 0) whose Corners(SP_Index) entry
            ' has BeamData type 0, 2 or 3 and is flat; every other case leaves it at 0.
            Select Case StrutSectionType
                Case 0
                    Dim SoilStrutSection As StrutFunctions.StrutSection
                    SoilStrutSection = defaultUnits.Corners(SP_Index)
                    If (SoilStrutSection.BeamData.Type = 0 Or SoilStrutSection.BeamData.Type = 3 Or SoilStrutSection.BeamData.Type = 2) Then
                        If SoilStrutSection.BeamData.IsFlat Then
                            tbc.PhiFactor = 180.0
                        Else
                            tbc.PhiFactor = 0.0
                        End If
                    Else
                        tbc.PhiFactor = 0.0
                    End If
                Case 1
                    tbc.PhiFactor = 0.0
                Case 2

                    tbc.PhiFactor = 0.0
            End Select
            Return tbc
        End Function
        ''' <summary>
        ''' Splits weight into vertical reactions at this strut's two ends, returned as {start,
        ''' end}. Only GENERALTYPE 2 splays whose end lands strictly inside the span are counted.
        ''' </summary>
        Public Function VerticalReactionAtEnds(ByRef xStage As Integer,
                                                   ByRef ConnectedStruts As List(Of Strut),
                                                   ByRef TestBoreholes As System.Collections.Generic.List(Of NodeTools.Node),
                                                   ByRef SP As ProjectInfoHelper.ProjectInfo2,
                                                   ByRef WallPerimeters As List(Of WallModel.WallPerimeter),
                                                   ByRef BH As List(Of WalerAnalysis.Waler),
                                                   ByRef defaultUnits As CountryLookup.ProjectModel) As List(Of Double)

            Dim XST As Integer = Math.Min(xStage, IsActive.GetUpperBound(0))
            Dim bpax As New List(Of Double)
            Dim strIdx As New List(Of Integer)
            Dim JJ As Integer = -1
            Dim startNode As New NodeTools.Node(False)
            Dim endNode As New NodeTools.Node(False)
            SetStartAndEndNodes(startNode, endNode, TestBoreholes, Nothing, Nothing, WallPerimeters, BH, False, defaultUnits, False, False)
            Dim angle As Double = GeometryHelpers.FindAnglefromX(startNode, endNode)
            Dim L As Double = GeometryHelpers.Node_DistancePlan(startNode, endNode)
            Dim splayAngle As New List(Of Double)
            Dim ptw0 As Double
            Dim ptw1 As Double
            bpax.Add(0.0)
            splayAngle.Add(0.0)
            strIdx.Add(-1)
            MySupport.Lfree = L
            For Each splayStrut In ConnectedStruts
                JJ += 1
                Dim XACT As Integer = Math.Min(XST, splayStrut.IsActive.GetUpperBound(0))

                If splayStrut.IsActive(XACT) Then

                    If splayStrut.GENERALTYPE = 2 Then
                        If splayStrut.EndConnectionItemTag = Tag Then
                            Dim lp As Double
                            If splayStrut.OffsetFromEnd Then
                                lp = L - splayStrut.OFFset2
                            Else
                                lp = splayStrut.OFFset2
                            End If
                            If lp > 0.0 And lp < L Then
                                strIdx.Add(JJ)
                                bpax.Add(lp)
                                Dim startNode1 As New NodeTools.Node(False)
                                Dim endNode1 As New NodeTools.Node(False)
                                splayStrut.SetStartAndEndNodes(startNode1, endNode1, TestBoreholes, Nothing, Nothing, WallPerimeters, BH, False, defaultUnits, False, False)
                                ' Half of the splay's weight is shared between the two ends by the
                                ' lever rule. For example, L = 10 and a splay weight of 8 at lp =
                                ' 2 give 4·8/10 = 3.2 at the start and 0.8 at the end.
                                ptw0 += 0.5 * splayStrut.Return_Weight(defaultUnits) * (L - lp) / L
                                ptw1 += 0.5 * splayStrut.Return_Weight(defaultUnits) * lp / L
                            End If
                        End If
                    End If

                End If

            Next
            ' Half of this strut's own weight is then added at each end.
            Dim Wst As Double = Return_Weight(defaultUnits) / 2.0
            ptw0 = ptw0 + Wst
            ptw1 = ptw1 + Wst
            Return New List(Of Double) From {ptw0, ptw1}
        End Function
        ''' <summary>
        ''' True only when the support exists, has FEM results reaching index xStage, and that
        ''' stage's x coordinates are set. The two 3D FEM methods below index FemResults(XSt) and
        ''' its arrays without these checks, so this should pass first.
        ''' </summary>
        Public Function Has3FEMresults(ByRef xStage As Integer) As Boolean
            If MySupport Is Nothing Then Return False
            If MySupport.FemResults Is Nothing Then Return False
            Dim iub As Integer = MySupport.FemResults.GetUpperBound(0)
            If iub < 0 Then Return False
            If iub < xStage Then Return False
            If MySupport.FemResults(xStage).x Is Nothing Then Return False
            Return True
        End Function
        ''' <summary>
        ''' Produces one check per FEM result point, in the same order as the loads from
        ''' SetBeamLoadsFor3DFEM. Each point's straight distance from the first point is located in
        ''' the breakpoint sequences pax and payy, and the length of the bay containing it becomes
        ''' Lx or Ly.
        ''' </summary>
        Public Function SetBeamChecksFor3DFEM(ByRef defaultUnits As CountryLookup.ProjectModel, ByRef FemMode As Integer, ByRef XSt As Integer) As List(Of SteelBeamXml.BeamCheckData)
            Dim Output As New List(Of SteelBeamXml.BeamCheckData)
            Dim pax As New List(Of Double)
            Dim payy As New List(Of Double)
            Call ExcavationHelpers.WalerAnalyzer.SetUnbracedLengthsForStrut3D(Me, defaultUnits, FemMode, XSt, pax, payy)
            Dim beamFEM As HelixPile.supportElement_FEMresults = MySupport.FemResults(XSt)
            Dim SU, JJ As Integer
            SU = beamFEM.x.GetUpperBound(0)
            For JJ = 0 To SU
                Dim L As Double = Math.Sqrt((beamFEM.x(JJ) - beamFEM.x(0)) ^ 2 + (beamFEM.y(JJ) - beamFEM.y(0)) ^ 2 + (beamFEM.z(JJ) - beamFEM.z(0)) ^ 2)
                Dim I1 As Integer = LengthSequenceFindIndex(pax, L)
                Dim I2 As Integer = LengthSequenceFindIndex(payy, L)
                Dim bpbc As SteelBeamXml.BeamCheckData = Nothing
                bpbc.Kx = 1.0
                bpbc.Ky = 1.0
                bpbc.Lx = GetNetLengthSequence(pax, I1)
                bpbc.Ly = GetNetLengthSequence(payy, I2)
                ' An empty second sequence gives Ly 0, which falls back to Lx; Lb follows Ly, and
                ' Ltotal is the larger of the two.
                If bpbc.Ly = 0.0 Then bpbc.Ly = bpbc.Lx
                bpbc.Ltotal = Math.Max(bpbc.Lx, bpbc.Ly)
                bpbc.Lb = bpbc.Ly
                bpbc.Eccentricity = 1.0
                bpbc.FlexuralCapacity = 1.0
                bpbc.ShearCapacity = 1.0
                bpbc.IsSwayFrame = False
                Output.Add(bpbc)
            Next
            ' When GENERALTYPE equals TypeThree, Lx, Ly and Lb are doubled. Each structure is
            ' copied out, changed and written back, since list items come out as copies.
            If GENERALTYPE = TypeThree Then
                For JJ = 0 To Output.Count - 1
                    Dim bpbc As SteelBeamXml.BeamCheckData = Output(JJ)
                    bpbc.Lx *= 2.0
                    bpbc.Ly *= 2.0
                    bpbc.Lb *= 2.0
                    Output(JJ) = bpbc
                Next
            End If

            Return Output
        End Function
        ''' <summary>
        ''' Produces one load per FEM point from the Bottom result arrays: moments and shears about
        ''' both axes, with the normal force as the axial force.
        ''' </summary>
        Public Function SetBeamLoadsFor3DFEM(ByRef defaultUnits As CountryLookup.ProjectModel, ByRef FemMode As Integer, ByRef XSt As Integer) As List(Of BeamLoadFunctions.BeamLoad)
            Dim beamFEM As HelixPile.supportElement_FEMresults = MySupport.FemResults(XSt)
            Dim bf As New List(Of BeamLoadFunctions.BeamLoad)
            Dim piv, SU As Integer
            Dim resultSet As Integer = 0
            If resultSet = 0 Then
                SU = beamFEM.x.GetUpperBound(0)
                For piv = 0 To SU
                    Dim bfr As BeamLoadFunctions.BeamLoad = Nothing
                    bfr.MomentX = beamFEM.BottomMoment(piv)
                    bfr.MomentY = beamFEM.BottomMomentY(piv)
                    bfr.ShearX = beamFEM.BottomShear(piv)
                    bfr.ShearY = beamFEM.BottomShearY(piv)
                    bfr.AxialForce = beamFEM.BottomNormal(piv)
                    bf.Add(bfr)
                Next
            Else
                SU = beamFEM.OriginalX.GetUpperBound(0)
                For piv = 0 To SU
                    Dim bfr As BeamLoadFunctions.BeamLoad = Nothing
                    bfr.MomentX = beamFEM.OriginalBottomMoment(piv)
                    bfr.MomentY = beamFEM.OriginalBottomMomentY(piv)
                    bfr.ShearX = beamFEM.OriginalBottomShear(piv)
                    bfr.ShearY = beamFEM.OriginalBottomShearY(piv)
                    bfr.AxialForce = beamFEM.OriginalBottomNormal(piv)
                    bf.Add(bfr)
                Next
            End If

            Return bf
        End Function
        ''' <summary>
        ''' Returns the bay of sorted breakpoints pay that contains LB. That is the last index when
        ''' LB exceeds the last value, otherwise the highest index below the last whose value LB
        ''' reaches, else 0. For example, pay = {0, 3, 7, 10} gives 1 for LB 5, 2 for LB 10 and 3
        ''' for LB 12. pay must not be empty.
        ''' </summary>
        Public Function LengthSequenceFindIndex(ByRef pay As List(Of Double), ByRef LB As Double) As Integer
            Dim iub As Integer = pay.Count - 1
            If LB > pay(iub) Then
                Return iub
            End If
            For IU As Integer = iub - 1 To 0 Step -1
                If LB >= pay(IU) Then
                    Return IU
                End If
            Next
            Return 0
        End Function
        ''' <summary>
        ''' Returns the length of bay IU, pay(IU+1) − pay(IU), with indexes at or past either end
        ''' clamped to the first or last bay; fewer than two values give 0. With pay = {0, 3, 7,
        ''' 10}, IU 1 gives 4 and IU 3 gives 3.
        ''' </summary>
        Public Function GetNetLengthSequence(ByRef pay As List(Of Double), ByRef IU As Integer) As Double
            Dim iub As Integer = pay.Count - 1
            If iub <= 0 Then
                Return 0.0
            Else
                If IU <= 0 Then
                    Return pay(1) - (pay(0))
                ElseIf IU >= iub Then
                    Return pay(iub) - (pay(iub - 1))
                Else
                    Return pay(IU + 1) - pay(IU)
                End If
            End If
        End Function
    End Class
End Module
