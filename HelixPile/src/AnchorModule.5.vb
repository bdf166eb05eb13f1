Partial Module AnchorModule

    Partial Public Class SoilReinforcement

        ''' <summary>
        ''' Computes the pull-out capacity of this reinforcement for the column
        ''' IndexOfSoilReinforcement, which also indexes Walls(0).Stages and IsActive. For each node
        ''' from 3 to MaxX it samples water and soil at (Forces(j), NodeZ(j)) and stores a
        ''' resistance per unit length in Moduli. It then integrates Moduli from the far end back to
        ''' node 0 into AccumulatedForce. PultGEO receives the full total and PallGEO receives that
        ''' total divided by FS_GEO. CAP_SoilReinf_GEO and ReturnReinfCapTN later read these arrays.
        ''' </summary>
        Sub SetSoilReinfSkinFrictionsAtEachNode(ByRef IndexOfSoilReinforcement As Integer, ByRef pf As SummaryTableBuilder.DesignSection, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef soilCodes As SoilCodeDefaults.SoilCodeSet, ByRef generateBoring As Boolean, ByRef isStage0 As Boolean, ByRef project As CountryLookup.ProjectModel, ByRef stageIndex As Integer)

            Dim MaxX As Integer
            Dim aIntx As Double
            Dim FS_GEO As Double
            Dim WStres_SR As Double
            Dim Y_init As Double
            Dim Bgeo_i As Double
            Dim T1 As Double
            Dim qminus As Double

            ' Nodes run from 0 to MaxX. Forces(j) is used as the node's x coordinate throughout,
            ' paired with NodeZ(j).
            MaxX = Forces.GetUpperBound(0)

            pf.GetNumberOfStages()
            ' Rows 0 and 1 are zeroed because the node loop below writes only rows 3 and up. The
            ' integration at the end reads every row from 0 to MaxX.
            Moduli(0, IndexOfSoilReinforcement) = 0
            Moduli(1, IndexOfSoilReinforcement) = 0
            ' The equivalent boring is built at FirstPointX into boring and soilLayers before any
            ' soil lookup below reads them.
            If generateBoring Then
                pf.SurfaceLines(0).GenerateEquivalentBoringAtX(IndexOfSoilReinforcement, FirstPointX, pf, boring, soilLayers, project)
            End If

            ' stageIndex is passed as the wall index I1 of Return_FS_GEO, and
            ' IndexOfSoilReinforcement is passed as its stage index I2.
            FS_GEO = Return_FS_GEO(pf, stageIndex, IndexOfSoilReinforcement, soilCodes, isStage0)

            ' Type 0 uses a unit area. Types 1 and 2 read their area from BinaryResources. Any
            ' other Type leaves Area and Coefficient at whatever values they already held.
            Select Case [Type]
                Case 0
                    Area = 1
                    Coefficient = 2
                Case 1
                    Area = BinaryResources.GetDouble(155)
                    Coefficient = 2
                Case 2
                    Area = BinaryResources.GetDouble(111)
                    Coefficient = 2
            End Select
            aIntx = pf.Walls(0).MyWall.X
            ' Bgeo_i multiplies every integration segment below. A zero width is replaced by 1 so
            ' that the capacity is not wiped out.
            Bgeo_i = Return_b_Geo(Me, pf, project)
            If Bgeo_i = 0 Then
                Bgeo_i = 1
            End If

            ' Coefficient drops from 2 to 1 when Bgeo_i/Spacing exceeds 100/5.6 (about 17.86), or
            ' when the reinforcement is continuous. For example, Bgeo_i = 2 and Spacing = 0.1 give
            ' 20, so Coefficient becomes 1. A zero Spacing gives Infinity under Double division,
            ' so it takes the same branch.
            If (Bgeo_i / Spacing) > 100 / 5.6 Or IsContinuous Then
                Coefficient = 1
            End If

            ' These lists collect every other control point that is active in this column, has a
            ' higher head and overlaps this reinforcement in x. Each index is paired with that
            ' point's HeadZ.
            Dim OrderedListOfActiveReinforcement As New List(Of Integer)
            Dim OrderedListOfZ As New List(Of Double)
            For j = 0 To pf.ControlPoints.Count - 1
                If pf.ControlPoints(j).IsActive(IndexOfSoilReinforcement) Then
                    If pf.ControlPoints(j).HeadZ > HeadZ Then
                        If ReinforcementR2Overlaps(pf.ControlPoints(j)) Then
                            OrderedListOfActiveReinforcement.Add(j)
                            OrderedListOfZ.Add(pf.ControlPoints(j).HeadZ)
                        End If
                    End If
                End If
            Next
            ' The pair is put in ascending HeadZ order. Both lists are swapped together so that
            ' each index stays with its own z.
            If OrderedListOfActiveReinforcement.Count > 1 Then '' bubble sort
                For j = 0 To OrderedListOfActiveReinforcement.Count - 2
                    For k = j + 1 To OrderedListOfActiveReinforcement.Count - 1
                        If OrderedListOfZ.Item(j) > OrderedListOfZ.Item(k) Then
                            GeometryHelpers.SwapValues(OrderedListOfZ.Item(j), OrderedListOfZ.Item(k))
                            GeometryHelpers.SwapValues(OrderedListOfActiveReinforcement.Item(j), OrderedListOfActiveReinforcement.Item(k))
                        End If
                    Next
                Next
            End If

            ' This flag decides whether the vertical stress at an overlapping reinforcement above
            ' a node (qminus) is subtracted from the node's stress.
            Dim IsTaulimitedduetoUcap As Boolean = False

            If (OrderedListOfActiveReinforcement.Count > 0) Then
                If [Type] = 0 Then
                    ' Strips (Type 0) are limited only when Spacing is at most strip width × Span.
                    ' For example, width 0.05 and Span 20 give 1.0, so a Spacing of 0.75 sets the
                    ' flag. Every other type, and any continuous reinforcement, is limited
                    ' whenever an overlapping reinforcement exists.
                    If Spacing <= project.SteelStrips(Index).Width * pf.ProjectInfo.Span Then
                        IsTaulimitedduetoUcap = True
                    End If
                Else
                    IsTaulimitedduetoUcap = True
                End If
                If IsContinuous Then
                    IsTaulimitedduetoUcap = True
                End If
            End If

            ' Node loop. Water, soil and surface level are sampled at each node before the
            ' friction factor and the vertical stress are combined into Moduli(j).
            For j = 3 To MaxX
                FlowBoundaryHelpers.Water_EL(IndexOfSoilReinforcement, Forces(j), pf, aIntx, pf.Walls(0).Stages(IndexOfSoilReinforcement))
                ' This pore pressure is passed into SVE as its water term for the node's vertical
                ' stress.
                WStres_SR = FlowBoundaryHelpers.Water_UatXYZ(IndexOfSoilReinforcement, pf, Forces(j), NodeZ(j), 0, pf.ProjectInfo)
                Dim WAT As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ_DS(IndexOfSoilReinforcement, Forces(j), NodeZ(j), pf, boring, soilLayers, soilCodes, False, generateBoring, isStage0, True, project.Slabs, project, 0)
                Y_init = SurfaceCalculations.Y_SurfaceGeneral(IndexOfSoilReinforcement, Forces(j), pf, project)
                FrictionRatios(j, IndexOfSoilReinforcement) = WAT.FrictionAngle
                CohesionNodes(j, IndexOfSoilReinforcement) = WAT.Cohesion
                SkinUndrainedStrength(j, IndexOfSoilReinforcement) = WAT.Cu
                ' A zero Cu is replaced by a value read from BinaryResources before Fstar_Calc
                ' uses it.
                If SkinUndrainedStrength(j, IndexOfSoilReinforcement) = 0 Then
                    SkinUndrainedStrength(j, IndexOfSoilReinforcement) = BinaryResources.GetDouble(15)
                End If
                ' qminus is reset at every node, so a stress found at a previous node is not
                ' carried over.
                qminus = 0
                ' Strips use the overload that also takes depth, surface level and Cu. Other types
                ' derive F* from the friction angle alone.
                If ([Type] = 0) Then
                    ConstraintMatrix(j, IndexOfSoilReinforcement) = Fstar_Calc(project.SteelStrips(Index), NodeZ(j), FrictionRatios(j, IndexOfSoilReinforcement), Y_init, SkinUndrainedStrength(j, IndexOfSoilReinforcement), False)
                Else
                    ConstraintMatrix(j, IndexOfSoilReinforcement) = Fstar_Calc(FrictionRatios(j, IndexOfSoilReinforcement), False)
                End If
                SkinSupportValues(j, IndexOfSoilReinforcement) = SurfaceCalculations.SVE(project.Slabs, IndexOfSoilReinforcement, Forces(j), NodeZ(j), WStres_SR, 0.0, boring, False, pf.ProjectInfo.UnitSystem, soilLayers, pf, False, generateBoring, soilCodes, True, project)
                If IsTaulimitedduetoUcap Then
                    ' The list is in ascending HeadZ order, and each qualifying reinforcement
                    ' overwrites qminus. The last one that spans this x and lies above the node
                    ' therefore decides qminus. WStres_SR is reused here and is recomputed at the
                    ' next node.
                    For Each ii As Integer In OrderedListOfActiveReinforcement
                        If pf.ControlPoints(ii).PointXisWithinLimits(Forces(j)) Then
                            ' This interpolates the other reinforcement's z at this node's x along
                            ' its line from EndPoint to FirstPoint.
                            Dim joint As Double = GeometryHelpers.Find_VALinBetweenX(Forces(j), pf.ControlPoints(ii).EndPointX, pf.ControlPoints(ii).EndPointZ, pf.ControlPoints(ii).FirstPointX, pf.ControlPoints(ii).FirstPointZ)
                            If joint > NodeZ(j) Then
                                WStres_SR = FlowBoundaryHelpers.Water_UatXYZ(IndexOfSoilReinforcement, pf, Forces(j), joint, 0, pf.ProjectInfo)
                                qminus = SurfaceCalculations.SVE(project.Slabs, IndexOfSoilReinforcement, Forces(j), joint, WStres_SR, 0.0, boring, False, pf.ProjectInfo.UnitSystem, soilLayers, pf, False, generateBoring, soilCodes, True, project)
                            End If
                        End If
                    Next
                End If

                ' Resistance per unit length is Coefficient × F* × Area × (σv − qminus). For
                ' example, 2 × 0.5 × 1 × (100 − 40) = 60.
                Moduli(j, IndexOfSoilReinforcement) = Coefficient * ConstraintMatrix(j, IndexOfSoilReinforcement) * Area * (SkinSupportValues(j, IndexOfSoilReinforcement) - qminus)
                If WAT.PL < 0 Then
                    WAT.PL = 0
                End If
            Next

            ' The far end carries nothing. Each AccumulatedForce(j) holds the resistance from node
            ' j out to node MaxX.
            AccumulatedForce(MaxX, IndexOfSoilReinforcement) = 0.0
            For j = MaxX - 1 To 0 Step -1
                T1 = Math.Sqrt((Forces(j) - Forces(j + 1)) ^ 2 + (NodeZ(j) - NodeZ(j + 1)) ^ 2)
                ' This is trapezoidal integration over segment lengths. For example, nodes (0,0)
                ' and (3,4) give T1 = 5. With Moduli 10 and 20 and Bgeo_i = 1, the increment is 5
                ' × 30 × 1 / 2 = 75.
                AccumulatedForce(j, IndexOfSoilReinforcement) = AccumulatedForce(j + 1, IndexOfSoilReinforcement) + T1 * (Moduli(j + 1, IndexOfSoilReinforcement) + Moduli(j, IndexOfSoilReinforcement)) * Bgeo_i / 2
            Next

            ' The whole-length total becomes the ultimate value. An FS_GEO of zero would give
            ' Infinity or NaN under Double division.
            PultGEO(IndexOfSoilReinforcement) = AccumulatedForce(0, IndexOfSoilReinforcement)
            PallGEO(IndexOfSoilReinforcement) = PultGEO(IndexOfSoilReinforcement) / FS_GEO
            FactorOfSafetyGeo(IndexOfSoilReinforcement) = FS_GEO

        End Sub

        ''' <summary>
        ''' Sums, over the control points active in this column, the absolute moment about the slip
        ''' point's Y of each reinforcement's horizontal capacity per unit spacing. It returns 0
        ''' when ControlPoints is Nothing or SUP_Type is 2. An exception inside the loop ends it,
        ''' and the partial sum is returned.
        ''' </summary>
        Function SoilReinf_FxFyMXY(ByRef analysis As SlopeStability2.SlopeAnalysis, ByRef pf As SummaryTableBuilder.DesignSection, ByRef IndexOfSoilReinforcement As Integer, ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef boring As BoringHelpers.Boring, ByRef settings As SlopeStability2.SlopeSearchSettings, ByRef slipPoint As SlopeStability2.SlipPoint, ByRef MaxStage As Integer, ByRef project As CountryLookup.ProjectModel, ByRef isStage0 As Boolean) As Double

            Dim qTotal As Double
            ' These locals are shared by all iterations and filled ByRef by CAP_SoilReinf_Tension.
            ' CrossX and CrossY keep the previous point's values whenever a call finds no
            ' crossing.
            Dim PallGeo, PultGeo, CrossX, CrossY As Double
            Dim FoundCrossingpcw As Integer
            Dim IsCrossingPM As Integer
            If Not pf.ControlPoints Is Nothing Then
                If settings.SUP_Type <> 2 Then
                    Try
                        Dim NodeIndex As Integer
                        Dim q As Double
                        For i = 0 To pf.ControlPoints.Count - 1
                            ' The per-stage result arrays are created on first use, with upper
                            ' bound GetNumberOfStages().
                            If pf.ControlPoints(i).DisplacedXs Is Nothing Then
                                ReDim pf.ControlPoints(i).DisplacedXs(pf.GetNumberOfStages())
                                ReDim pf.ControlPoints(i).DisplacedZs(pf.GetNumberOfStages())
                                ReDim pf.ControlPoints(i).Deflections(pf.GetNumberOfStages())
                            End If
                            If pf.ControlPoints(i).IsActive(IndexOfSoilReinforcement) Then
                                NodeIndex = -1
                                With pf.ControlPoints(i)
                                    ' The control point is both the instance and the sr argument,
                                    ' so its own PultSTR and PallSTR cap its own geotechnical
                                    ' value.
                                    q = .CAP_SoilReinf_Tension(IndexOfSoilReinforcement, pf.ControlPoints(i), analysis, boring, PallGeo, PultGeo, MaxStage, pf.Geometry.UnitSystem, soilLayers, SoilCodes, pf, CrossX, CrossY, FoundCrossingpcw, IsCrossingPM, NodeIndex, project, isStage0, settings.SOILREINF_TYPE)
                                End With
                                ' Per control point, these analysis arrays receive the capacity,
                                ' the crossing x, the crossing y and the node index, in that
                                ' order.
                                analysis.ExtraXs(i) = q
                                analysis.ExtraYs(i) = CrossX
                                analysis.EarthquakeHorizontalForces(i) = CrossY
                                analysis.EarthquakeVerticalForces(i) = NodeIndex
                                ' HorizontalForces keeps the largest capacity seen for this column
                                ' over repeated calls. The crossing data are overwritten only when
                                ' this call reaches or equals that maximum.
                                pf.ControlPoints(i).HorizontalForces(IndexOfSoilReinforcement) = Math.Max(q, pf.ControlPoints(i).HorizontalForces(IndexOfSoilReinforcement))
                                If q > 0 Then
                                    If pf.ControlPoints(i).HorizontalForces(IndexOfSoilReinforcement) = q Then
                                        pf.ControlPoints(i).DisplacedXs(IndexOfSoilReinforcement) = CrossX
                                        pf.ControlPoints(i).DisplacedZs(IndexOfSoilReinforcement) = CrossY
                                        pf.ControlPoints(i).Deflections(IndexOfSoilReinforcement) = NodeIndex
                                    End If
                                    ' The capacity is spread per spacing, and its horizontal
                                    ' component is multiplied by the lever arm. For example, q =
                                    ' 100 and Spacing = 2 give 50. At 60°, cos = 0.5 gives 25. A
                                    ' lever arm of 4 then adds 100 to qTotal.
                                    q = q / pf.ControlPoints(i).Spacing
                                    Dim teta As Double = pf.ControlPoints(i).Angle * Math.PI / 180
                                    Dim lxfy As Double = q * Math.Cos(teta) * (slipPoint.Y - CrossY)
                                    qTotal = qTotal + Math.Abs(lxfy)
                                End If
                            End If
                        Next
                    Catch ex As Exception

                    End Try
                End If
            End If
            Return qTotal

        End Function

        ''' <summary>
        ''' Chooses the factor of safety for wall I1 and stage I2. The stage's
        ''' GeosyntheticFactorOfSafety is the default. With SoilCode_Use, case 0 of SoilCodes
        ''' supplies F_QskinNails, which is replaced by FS_SoilReinforcementGeo when
        ''' UseSoilReinf_FS_GEO is set, or by its EQ variant under EQ_Use. Stage 0 instead reads the
        ''' shared SoilCodeDefaults.Columns entry selected by Supports(0).
        ''' </summary>
        Function Return_FS_GEO(ByRef pf As SummaryTableBuilder.DesignSection, ByRef I1 As Integer, ByRef I2 As Integer, ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByVal IsStage0 As Boolean) As Double
            Dim qFSmin As Double

            qFSmin = pf.Walls(I1).Stages(I2).LoadSettings.GeosyntheticFactorOfSafety
            If pf.Walls(I1).Stages(I2).SoilCode_Use Then
                qFSmin = SoilCodes.Cases(0).F_QskinNails
                If SoilCodes.Cases(0).UseSoilReinf_FS_GEO Then
                    qFSmin = SoilCodes.Cases(0).FS_SoilReinforcementGeo
                    If pf.Walls(I1).Stages(I2).EQ_Use Then
                        qFSmin = SoilCodes.Cases(0).FS_SoilReinforcementGeo_EQ
                    End If
                End If
                ' This stage-0 branch is reached only under SoilCode_Use, and it overrides the
                ' case-0 choice made just above. It is gated by UseSoilReinf_FS rather than
                ' UseSoilReinf_FS_GEO.
                If IsStage0 Then
                    qFSmin = SoilCodeDefaults.Columns(pf.Supports(0).SoilCode_Index).Cases(pf.Supports(0).SoilCode_Case).F_QskinNails
                    If SoilCodeDefaults.Columns(pf.Supports(0).SoilCode_Index).Cases(pf.Supports(0).SoilCode_Case).UseSoilReinf_FS Then
                        qFSmin = SoilCodeDefaults.Columns(pf.Supports(0).SoilCode_Index).Cases(pf.Supports(0).SoilCode_Case).FS_SoilReinforcementGeo
                        If pf.Walls(I1).Stages(I2).EQ_Use Then
                            qFSmin = SoilCodeDefaults.Columns(pf.Supports(0).SoilCode_Index).Cases(pf.Supports(0).SoilCode_Case).FS_SoilReinforcementGeo_EQ
                        End If
                    End If

                End If

            End If
            Return qFSmin

        End Function

        ''' <summary>
        ''' Takes the smaller of the geotechnical value and this instance's PultSTR. Method 1
        ''' further caps the result by the allowable geotechnical value and PallSTR. For example,
        ''' geo 80 and PultSTR 100 give 80. With method 1, Pall 60 and PallSTR 70 then give 60.
        ''' </summary>
        Function CAP_SoilReinf_Tension(ByRef I1 As Integer, ByRef sr As SoilReinforcement, ByRef analysis As SlopeStability2.SlopeAnalysis, ByRef boring As BoringHelpers.Boring, ByRef Pall_SR_GEO_LimEq As Double, ByRef Pult_SR_GEO_LimEq As Double, ByRef MaxStage As Integer, ByRef UnitSystem As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef pf As SummaryTableBuilder.DesignSection, ByRef CrossX As Double, ByRef CrossY As Double, ByRef FoundCrossingpcw As Integer, ByRef FoundCrossingpcwOnly1Sloping As Boolean, ByRef NodeIndex As Integer, ByRef project As CountryLookup.ProjectModel, ByVal isStage0 As Boolean, ByRef SoilReinforcementCALCMETHOD As Integer) As Double

            NodeIndex = -1
            CAP_SoilReinf_Tension = Math.Min(CAP_SoilReinf_GEO(I1, sr, analysis, boring, Pall_SR_GEO_LimEq, Pult_SR_GEO_LimEq, MaxStage, UnitSystem, soilLayers, SoilCodes, pf, CrossX, CrossY, FoundCrossingpcw, FoundCrossingpcwOnly1Sloping, NodeIndex, project, isStage0), PultSTR(I1))
            If SoilReinforcementCALCMETHOD = 1 Then
                ' Pall_SR_GEO_LimEq can be read here only because CAP_SoilReinf_GEO has just
                ' written it.
                CAP_SoilReinf_Tension = Math.Min(CAP_SoilReinf_Tension, Pall_SR_GEO_LimEq)
                CAP_SoilReinf_Tension = Math.Min(CAP_SoilReinf_Tension, PallSTR(I1))
            End If

        End Function

        ''' <summary>
        ''' Finds where the reinforcement segment crosses the slip surface and returns the capacity
        ''' there. When the whole bar lies at or above the base, or no crossing is found, it returns
        ''' 0 with Pall and Pult zeroed. When the first end lies at or below the base, it leaves 1
        ''' as the return value and passes the stored PallGEO and PultGEO out through the ByRef
        ''' arguments.
        ''' </summary>
        Function CAP_SoilReinf_GEO(ByRef I1 As Integer, ByRef sr As SoilReinforcement, ByRef analysis As SlopeStability2.SlopeAnalysis, ByRef boring As BoringHelpers.Boring, ByRef Pall_SR_GEO_LimEq As Double, ByRef Pult_SR_GEO_LimEq As Double, ByRef MaxStage As Integer, ByRef UnitSystem As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef pf As SummaryTableBuilder.DesignSection, ByRef CrossX As Double, ByRef CrossY As Double, ByRef FoundCrossingpcw As Integer, ByRef FoundCrossingpcwOnly1Sloping As Boolean, ByRef NodeIndex As Integer, ByRef project As CountryLookup.ProjectModel, ByVal isStage0 As Boolean) As Double

            Dim Wall_X1, Wall_Y1, Wall_X2, Wall_Y2 As Double
            Dim YB1, YB2 As Double
            Dim IntX, IntY As Double
            Dim Index As Integer

            FoundCrossingpcw = -1
            FoundCrossingpcwOnly1Sloping = False

            Dim IntersectionBranch_1 As Boolean = False
            Dim QSURCHtopandGOS_SR_TN As Boolean = False

            Wall_X1 = sr.FirstPointX
            Wall_Y1 = sr.FirstPointZ
            Wall_X2 = sr.EndPointX
            Wall_Y2 = sr.EndPointZ

            ' The Boolean result is used as whether a slip-surface base exists at that x, and YB1
            ' and YB2 as the base's elevation there.
            Dim HasBase1 As Boolean = analysis.Y_SlidingSurfaceBase(analysis, Wall_X1, YB1)
            Dim HasBase2 As Boolean = analysis.Y_SlidingSurfaceBase(analysis, Wall_X2, YB2)

            ' With no base under the first point, the search below starts from the head instead.
            If Not HasBase1 Then
                CAP_SoilReinf_GEO = 0
                Wall_X1 = sr.HeadX
                Wall_Y1 = sr.HeadZ
            Else
                If HasBase1 And HasBase2 Then
                    If Wall_Y1 >= YB1 And Wall_Y2 >= YB2 Then
                        ''case all soil reinf are in shear plane no cap.
                        CAP_SoilReinf_GEO = 0
                        Pall_SR_GEO_LimEq = 0
                        Pult_SR_GEO_LimEq = 0
                        GoTo ReturnLine
                    End If
                End If
                ' The first end is at or below the base, either with no base under the far end or
                ' with both ends below. The stored capacities are used and the crossing search
                ' then only locates the point.
                If (HasBase1 And Not HasBase2) AndAlso Wall_Y1 <= YB1 Then
                    CAP_SoilReinf_GEO = 1
                    Pall_SR_GEO_LimEq = sr.PallGEO(I1)
                    Pult_SR_GEO_LimEq = sr.PultGEO(I1)
                    QSURCHtopandGOS_SR_TN = True

                    Wall_X1 = sr.HeadX
                    Wall_Y1 = sr.HeadZ
                ElseIf (HasBase1 And HasBase2) AndAlso (Wall_Y1 <= YB1 And Wall_Y2 <= YB2) Then
                    CAP_SoilReinf_GEO = 1
                    Pall_SR_GEO_LimEq = sr.PallGEO(I1)
                    Pult_SR_GEO_LimEq = sr.PultGEO(I1)
                    QSURCHtopandGOS_SR_TN = True

                    Wall_X1 = sr.HeadX
                    Wall_Y1 = sr.HeadZ
                End If
            End If

            Index = analysis.Slices.GetUpperBound(0)
            ' Sliding to the left (DR_Side = -1) with the surface above the first slice's base.
            ' The vertical left edge of slice 0 is tested first.
            If analysis.Slices(0).Eta > analysis.Slices(0).BottomLeftY And analysis.DR_Side = -1 Then
                IntersectionBranch_1 = GeometryHelpers.LineSegmentsIntesect(analysis.Slices(0).LeftX, analysis.Slices(0).BottomLeftY, analysis.Slices(0).LeftX, analysis.Slices(0).Eta, Wall_X1, Wall_Y1, Wall_X2, Wall_Y2, IntX, IntY)
                If IntersectionBranch_1 Then
                    CrossX = IntX
                    CrossY = IntY
                    FoundCrossingpcw = 0
                    FoundCrossingpcwOnly1Sloping = True
                    GoTo ReturnLine2
                End If
            End If

            ' The mirror case for DR_Side = 1 tests the vertical right edge of the last slice.
            If analysis.Slices(Index).RightSurfaceY > analysis.Slices(Index).BottomLevel And analysis.DR_Side = 1 Then
                IntersectionBranch_1 = GeometryHelpers.LineSegmentsIntesect(analysis.Slices(Index).RightX, analysis.Slices(Index).BottomLevel, analysis.Slices(Index).RightX, analysis.Slices(Index).RightSurfaceY, Wall_X1, Wall_Y1, Wall_X2, Wall_Y2, IntX, IntY)
                If IntersectionBranch_1 Then
                    CrossX = IntX
                    CrossY = IntY
                    FoundCrossingpcw = Index
                    FoundCrossingpcwOnly1Sloping = True
                    GoTo ReturnLine2
                End If
            End If

            Dim s1, s2, s3 As Integer
            s1 = 0
            s2 = Index
            s3 = 1
            ' Slice bases are walked in the sliding direction: last to first when DR_Side is 1,
            ' otherwise first to last. The first base segment hit wins.
            If analysis.DR_Side = 1 Then
                s1 = Index
                s2 = 0
                s3 = -1
            End If

            For j = s1 To s2 Step s3
                IntersectionBranch_1 = GeometryHelpers.LineSegmentsIntesect(analysis.Slices(j).LeftX, analysis.Slices(j).BottomLeftY, analysis.Slices(j).RightX, analysis.Slices(j).BottomLevel, Wall_X1, Wall_Y1, Wall_X2, Wall_Y2, IntX, IntY)
                If IntersectionBranch_1 Then
                    CrossX = IntX
                    CrossY = IntY
                    FoundCrossingpcw = j
                    GoTo ReturnLine2
                End If
            Next

            ' No edge or base segment was crossed, so the reinforcement gives no capacity for this
            ' surface.
            If Not IntersectionBranch_1 Then
                CAP_SoilReinf_GEO = 0
                Pall_SR_GEO_LimEq = 0
                Pult_SR_GEO_LimEq = 0
                GoTo ReturnLine
            End If

ReturnLine2:
            If Not QSURCHtopandGOS_SR_TN Then
                ' Only the crossing case without stored capacities computes a value at the
                ' crossing. Pult and Pall both receive that same value.
                CAP_SoilReinf_GEO = ReturnReinfCapTN(I1, MaxStage, CrossX, CrossY, QSURCHtopandGOS_SR_TN, pf.Geometry, NodeIndex, pf, sr, project)
                Pult_SR_GEO_LimEq = CAP_SoilReinf_GEO
                Return_FS_GEO(pf, 0, I1, SoilCodes, isStage0)
                Pall_SR_GEO_LimEq = CAP_SoilReinf_GEO
            End If

ReturnLine:
        End Function

        ''' <summary>
        ''' Computes the capacity at crossing x. In the interpolation branch, Index returns the node
        ''' position found by Find_VALatX, and GeoFactor is updated as a side effect.
        ''' </summary>
        Function ReturnReinfCapTN(ByRef I1 As Integer, ByRef J1 As Integer, ByRef x As Double, ByRef y As Double, ByRef QSURCHtopandGOS_SR_TN As Boolean, ByRef BTN As ProjectInfoHelper.ProjectInfo2, ByRef Index As Integer, ByRef pf As SummaryTableBuilder.DesignSection, ByRef sr As SoilReinforcement, ByRef project As CountryLookup.ProjectModel) As Double

            Dim L As Integer
            Dim bgeo As Double
            Dim Q As Double

            L = sr.Forces.GetUpperBound(0)
            bgeo = Return_b_Geo(sr, pf, project)
            sr.GeoFactor = bgeo

            If QSURCHtopandGOS_SR_TN Then
                ' This branch sums segment lengths times the summed end Moduli times bgeo, from
                ' node 1 to L. DesignLoad, a member, is overwritten with each segment length.
                For k = 2 To L
                    DesignLoad = Math.Sqrt((sr.Forces(k) - sr.Forces(k - 1)) ^ 2 + (sr.NodeZ(k) - sr.NodeZ(k - 1)) ^ 2)
                    ReturnReinfCapTN = ReturnReinfCapTN + DesignLoad * (sr.Moduli(k - 1, I1) + sr.Moduli(k, I1)) * bgeo
                Next
            Else
                L = Forces.GetUpperBound(0)
                ' Q is AccumulatedForce interpolated at x, which is the resistance from the
                ' crossing to the far end. If the lookup fails, the function returns 0.
                If GeometryHelpers.Find_VALatX(sr.Forces, sr.AccumulatedForce, I1, x, Q, Index) Then
                    ' The head side can resist the facing strength per spacing plus the pull-out
                    ' between the head and the crossing. For example, a total of 100, Q = 70,
                    ' facing 20 and spacing 2 give 10 + 30 = 40, so the capacity is min(70, 40) =
                    ' 40.
                    Dim CapFacing As Double = (sr.FacingStrength / sr.Spacing) + sr.AccumulatedForce(0, I1) - Q
                    ReturnReinfCapTN = Math.Min(Q, CapFacing)
                End If
            End If

        End Function

        ''' <summary>
        ''' Tests whether sr's x span [Cr1, Cr2] overlaps this instance's span [Cr3, Cr4]. Spans
        ''' that only touch do not count. For example, with this span [0, 10], sr [8, 15] returns
        ''' True and sr [10, 15] returns False.
        ''' </summary>
        Public Function ReinforcementR2Overlaps(ByRef sr As SoilReinforcement) As Boolean
            Dim Cr1 As Double
            Dim Cr2 As Double
            Dim Cr3 As Double
            Dim Cr4 As Double
            Cr2 = Math.Max(sr.FirstPointX, sr.EndPointX)
            Cr1 = Math.Min(sr.FirstPointX, sr.EndPointX)
            Cr4 = Math.Max(FirstPointX, EndPointX)
            Cr3 = Math.Min(FirstPointX, EndPointX)
            If Cr2 <= Cr4 And Cr2 > Cr3 Then
                ReinforcementR2Overlaps = True
            ElseIf Cr1 >= Cr3 And Cr1 < Cr4 Then
                ReinforcementR2Overlaps = True
            ElseIf Cr2 < Cr3 Then
                ReinforcementR2Overlaps = False
            ElseIf Cr1 > Cr4 Then
                ReinforcementR2Overlaps = False
            ElseIf Cr2 >= Cr4 And Cr1 < Cr3 Then
                ReinforcementR2Overlaps = True
            Else
                ReinforcementR2Overlaps = False
            End If
        End Function
        Public Function PointXisWithinLimits(ByRef Ux As Double) As Boolean

            ' The test is inclusive at both ends, so a point exactly at FirstPointX or EndPointX
            ' counts as within.
            If Ux >= Math.Min(FirstPointX, EndPointX) And Ux <= Math.Max(FirstPointX, EndPointX) Then
                PointXisWithinLimits = True
            Else
                PointXisWithinLimits = False
            End If
        End Function

        Public Shared Function Return_RF_From_Caploss_Percentage(ByRef LossInPercent As Double) As Double
            Try
                ' The factor is 100/(100 − loss). For example, a 20% loss gives 1.25. At exactly
                ' 100 the Double division gives Infinity rather than throwing.
                Return_RF_From_Caploss_Percentage = 1 / ((100 - LossInPercent) / 100)
            Catch ex As Exception
                Return_RF_From_Caploss_Percentage = 1
            End Try
        End Function
        Function CapacityWithLoss(ByRef qstage As Integer, ByRef sr As SoilReinforcement, ByRef TCapacity As Double) As Double

            Dim CapLossPers As Double
            CapLossPers = 0
            CapLossPers = CapLoss(qstage)

            ' The per-stage percentage CapLoss(qstage) is read from this instance. For example,
            ' 200 with a 15% loss gives 170.
            CapacityWithLoss = TCapacity * (1 - CapLossPers / 100)

        End Function
        Function ReturnTlossFromPercentage(ByRef sr As SoilReinforcement, ByRef CapLossPers As Double) As Double

            Dim RfDoFor As Double
            Dim RfDo As Double
            Dim RfDs As Double
            Dim CapDoFor As Double
            RfDo = Math.Sqrt(BinaryResources.GetDouble(15) * CapDoFor / Math.PI)
            RfDoFor = CapDoFor * (1 - CapLossPers / 100)
            RfDoFor = Math.Max(RfDoFor, 0)
            RfDs = Math.Sqrt(BinaryResources.GetDouble(15) * RfDoFor / Math.PI)
            ReturnTlossFromPercentage = BinaryResources.GetDouble(17) * (RfDo - RfDs)
        End Function
        Function CalculatePercentageLoss(ByRef sr As SoilReinforcement, ByRef RF As Double) As Double
            Dim Phi As Double
            CalculatePercentageLoss = (1 - Phi) * 100
        End Function

        ''' <summary>
        ''' For each reinforcement, builds envelopes over every stage in which it is active. Rmax
        ''' and Rmin start at 0, so Rmax never falls below 0 and Rmin never rises above 0. Each peak
        ''' records the stage that reached it. pf.MaxDemand is not reset here, so it keeps the
        ''' largest StressCheckMax across calls. An empty list does nothing.
        ''' </summary>
        Sub Calculate_Envelopes(ByRef sralinp As List(Of SoilReinforcement), ByRef pf As SummaryTableBuilder.DesignSection, ByRef logFile As FileUtilities.LogFile)

            Dim I, J, sralOut_Count, LastStage As Integer
            sralOut_Count = sralinp.Count - 1
            If sralOut_Count >= 0 Then
                For J = 0 To sralOut_Count
                    sralinp.Item(J).Rmax = 0
                    sralinp.Item(J).Rmin = 0
                Next

                ' The stage count is taken from the first item, and every item is indexed with
                ' that bound.
                LastStage = sralinp.Item(0).IsActive.GetUpperBound(0)
                For J = 0 To sralOut_Count
                    sralinp.Item(J).StressCheckMax = 0
                    sralinp.Item(J).PeakShearStress = 0
                    sralinp.Item(J).PeakAxialStress = 0

                    sralinp.Item(J).Rmax = 0
                    sralinp.Item(J).Rmin = 0
                    For I = 0 To LastStage
                        If sralinp.Item(J).IsActive(I) Then
                            sralinp.Item(J).Rmax = Math.Max(sralinp.Item(J).Rmax, sralinp.Item(J).AxialForce(I))
                            sralinp.Item(J).Rmax = Math.Max(sralinp.Item(J).Rmax, sralinp.Item(J).HorizontalForces(I))
                            sralinp.Item(J).Rmin = Math.Min(sralinp.Item(J).Rmin, sralinp.Item(J).AxialForce(I))
                            ' With >=, a tie moves the recorded stage to the later stage. A first
                            ' active stage whose value is 0 also records its index.
                            If sralinp.Item(J).StressCheck(I) >= sralinp.Item(J).StressCheckMax Then
                                sralinp.Item(J).StressCheckMax = Math.Max(sralinp.Item(J).StressCheckMax, sralinp.Item(J).StressCheck(I))
                                sralinp.Item(J).StageIndexStart = I
                            End If
                            ' The bending stress peak is kept in PeakShearStress, and its stage in
                            ' ElementCount.
                            If sralinp.Item(J).BendingStress(I) >= sralinp.Item(J).PeakShearStress Then
                                sralinp.Item(J).PeakShearStress = Math.Max(sralinp.Item(J).PeakShearStress, sralinp.Item(J).BendingStress(I))
                                sralinp.Item(J).ElementCount = I
                            End If
                            If sralinp.Item(J).AxialStress(I) >= sralinp.Item(J).PeakAxialStress Then
                                sralinp.Item(J).PeakAxialStress = Math.Max(sralinp.Item(J).PeakAxialStress, sralinp.Item(J).AxialStress(I))
                                sralinp.Item(J).AxialStressIndex = I
                            End If
                        End If
                        If Not logFile Is Nothing Then
                            logFile.WriteMSG("Bolt #" & CStr(J) & " ends")
                        End If

                        If Not logFile Is Nothing Then
                            logFile.WriteMSG("StressCheck Bolt #" & CStr(I) & " global= " & CStr(sralinp(J).StressCheckMax))
                        End If
                        If Not logFile Is Nothing Then
                            logFile.WriteMSG("ActiveTension Bolt #" & CStr(I) & " global= " & CStr(sralinp(J).PeakShearStress))
                        End If

                    Next
                    pf.MaxDemand = Math.Max(pf.MaxDemand, sralinp(J).StressCheckMax)
                    If Not logFile Is Nothing Then
                        logFile.WriteMSG("ts.SoilReinforceStressCheckMax= " & CStr(pf.MaxDemand))
                    End If

                Next
            End If

        End Sub

        ''' <summary>
        ''' Copies each reinforcement's current peaks into its global fields, as the starting point
        ''' before SetGlobalEnvelope merges later stages.
        ''' </summary>
        Sub SetInitialGlobalEnvelopes(ByRef sralinp As List(Of SoilReinforcement))
            Dim J, sralinp_count As Integer
            J = 0
            sralinp_count = sralinp.Count - 1

            For J = 0 To sralinp_count
                sralinp(J).SetInitialGlobalEnvelope()
            Next
        End Sub
        Sub SetInitialGlobalEnvelope()
            Me.Factor = Me.StressCheckMax
            Me.GlobalShearStress = Me.PeakShearStress
            Me.GlobalAxialStress = Me.PeakAxialStress

            Me.AltRmax = Me.Rmax
            Me.GlobalRmin = Me.Rmin
        End Sub
        ''' <summary>
        ''' Merges pairwise by array index, taking each output item's own peak against the stage
        ''' item's peak. A shorter sr_itm_stage throws, the exception is caught, and the remaining
        ''' items are left unmerged.
        ''' </summary>
        Sub SetGlobalEnvelope(ByRef sraout_itm As SoilReinforcement(), ByRef sr_itm_stage As SoilReinforcement())
            Try
                Dim I, sraout_itm_UB As Integer
                sraout_itm_UB = sraout_itm.GetUpperBound(0)
                For I = 0 To sraout_itm_UB
                    sraout_itm(I).Factor = Math.Max(sraout_itm(I).StressCheckMax, sr_itm_stage(I).StressCheckMax)
                    sraout_itm(I).GlobalShearStress = Math.Max(sraout_itm(I).PeakShearStress, sr_itm_stage(I).PeakShearStress)
                    sraout_itm(I).GlobalAxialStress = Math.Max(sraout_itm(I).PeakAxialStress, sr_itm_stage(I).PeakAxialStress)

                    sraout_itm(I).AltRmax = Math.Max(sraout_itm(I).Rmax, sr_itm_stage(I).Rmax)
                    sraout_itm(I).GlobalRmin = Math.Max(sraout_itm(I).Rmin, sr_itm_stage(I).Rmin)

                Next

            Catch ex As Exception

            End Try

        End Sub
        Sub SetEndPoint()
            ' The end lies a distance Lfree + Lfix from the head along Angle in degrees. For
            ' example, a head at (0, 10), a length of 10 and 30° give an end at (−8.66, 5). A
            ' positive angle points down and toward negative x.
            EndPointX = HeadX - (Lfree + Lfix) * Math.Cos(Angle * Math.PI / 180)
            EndPointZ = HeadZ - (Lfree + Lfix) * Math.Sin(Angle * Math.PI / 180)
        End Sub

    End Class
End Module
