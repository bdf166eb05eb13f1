Partial Module PileAnalysisModule2
    Partial Public Class PileModel

        ''' <summary>
        ''' Resamples pnt.PYpileRES onto n evenly spaced 3D points running from the pile's first to
        ''' last X, Y and Z, shifted by the offsets. Each value is interpolated between the two
        ''' neighbouring source nodes by fractional array index, and the samples widen pnt's
        ''' envelope. The group readers pass n = 37. n must be at least 2, and PYpileRES needs at
        ''' least as many entries as X.
        ''' </summary>
        Friend Sub InterpolateStresspointfor3D(ByVal n As Integer, ByRef pnt As MOD_HelicalPileResults.StressPoint, Optional ByRef offsetX As Double = 0.0, Optional ByRef offsetY As Double = 0.0, Optional ByRef offsetZ As Double = 0.0)

            ' ReDim without Preserve discards any earlier 3D samples, so each call rebuilds them
            ' from scratch.
            ReDim pnt.X3D(n - 1)
            ReDim pnt.Y3D(n - 1)
            ReDim pnt.Z3D(n - 1)
            ReDim pnt.PYpileRES3D(n - 1)
            Dim lo = pnt.X(0) + offsetX
            Dim ln = pnt.X(pnt.X.GetUpperBound(0)) + offsetX
            Dim lp1 = pnt.Z(0) + offsetZ
            Dim lp2 = pnt.Z(pnt.Z.GetUpperBound(0)) + offsetZ
            Dim lq1 = pnt.Y(0) + offsetY
            Dim lq2 = pnt.Y(pnt.Y.GetUpperBound(0)) + offsetY
            For i = 0 To n - 1
                ' Coordinates run linearly between the shifted end points: i = 0 gives the first
                ' node plus its offset and i = n − 1 gives the last.
                pnt.X3D(i) = lo + (ln - lo) * (i) / (n - 1)
                pnt.Z3D(i) = lp1 + (lp2 - lp1) * (i) / (n - 1)
                pnt.Y3D(i) = lq1 + (lq2 - lq1) * (i) / (n - 1)
                ' j is the fractional source index. Example: n = 37 and upper bound 20 with i = 9
                ' gives j = 5.0 and JUP = jdown = 5. With i = 10, j = 5.556, JUP = 6, jdown = 5,
                ' pj = 0.556 and plj = 0.444.
                Dim j = i / (n - 1) * pnt.X.GetUpperBound(0)
                Dim JUP = CInt(System.Math.Ceiling(i / (n - 1) * pnt.X.GetUpperBound(0)))
                Dim jdown = CInt(System.Math.Floor(i / (n - 1) * pnt.X.GetUpperBound(0)))
                Dim plj = JUP - j
                Dim pj = j - jdown
                ' Without this line an exact node would get both weights 0; setting plj to 1
                ' copies that node's value.
                If JUP = jdown Then plj = 1
                pnt.PYpileRES3D(i).DX = pj * pnt.PYpileRES(JUP).DX + plj * pnt.PYpileRES(jdown).DX
                pnt.PYpileRES3D(i).DY = pj * pnt.PYpileRES(JUP).DY + plj * pnt.PYpileRES(jdown).DY
                pnt.PYpileRES3D(i).DZ = pj * pnt.PYpileRES(JUP).DZ + plj * pnt.PYpileRES(jdown).DZ
                pnt.PYpileRES3D(i).MBOT_XX = pj * pnt.PYpileRES(JUP).MBOT_XX + plj * pnt.PYpileRES(jdown).MBOT_XX
                pnt.PYpileRES3D(i).MTOP_XX = pj * pnt.PYpileRES(JUP).MTOP_XX + plj * pnt.PYpileRES(jdown).MTOP_XX
                pnt.PYpileRES3D(i).MBOT_YY = pj * pnt.PYpileRES(JUP).MBOT_YY + plj * pnt.PYpileRES(jdown).MBOT_YY
                pnt.PYpileRES3D(i).MTOP_YY = pj * pnt.PYpileRES(JUP).MTOP_YY + plj * pnt.PYpileRES(jdown).MTOP_YY
                pnt.PYpileRES3D(i).VBOT_XX = pj * pnt.PYpileRES(JUP).VBOT_XX + plj * pnt.PYpileRES(jdown).VBOT_XX
                pnt.PYpileRES3D(i).VTOP_XX = pj * pnt.PYpileRES(JUP).VTOP_XX + plj * pnt.PYpileRES(jdown).VTOP_XX
                pnt.PYpileRES3D(i).VBOT_YY = pj * pnt.PYpileRES(JUP).VBOT_YY + plj * pnt.PYpileRES(jdown).VBOT_YY
                pnt.PYpileRES3D(i).VTOP_YY = pj * pnt.PYpileRES(JUP).VTOP_YY + plj * pnt.PYpileRES(jdown).VTOP_YY
                pnt.PYpileRES3D(i).Paxial = pj * pnt.PYpileRES(JUP).Paxial + plj * pnt.PYpileRES(jdown).Paxial
                pnt.PYpileRES3D(i).PaxialBot = pj * pnt.PYpileRES(JUP).PaxialBot + plj * pnt.PYpileRES(jdown).PaxialBot
                'envelope
                pnt.Mxmax = Math.Max(pnt.Mxmax, Math.Abs(pnt.PYpileRES3D(i).MTOP_XX))
                pnt.Mymax = Math.Max(pnt.Mymax, Math.Abs(pnt.PYpileRES3D(i).MTOP_YY))
                pnt.Vxmax = Math.Max(pnt.Vxmax, Math.Abs(pnt.PYpileRES3D(i).VTOP_XX))
                pnt.Vymax = Math.Max(pnt.Vymax, Math.Abs(pnt.PYpileRES3D(i).VTOP_YY))
                ' Lateral DX and DY enter the envelope by absolute value, while DZ keeps its sign
                ' as separate max and min. No envelope field is reset, so the envelope spans every
                ' earlier call on the same pnt.
                pnt.Dxmax = Math.Max(pnt.Dxmax, Math.Abs(pnt.PYpileRES3D(i).DX))
                pnt.Dymax = Math.Max(pnt.Dymax, Math.Abs(pnt.PYpileRES3D(i).DY))
                pnt.DzMax = Math.Max(pnt.DzMax, pnt.PYpileRES3D(i).DZ)
                pnt.DzMin = Math.Min(pnt.DzMin, pnt.PYpileRES3D(i).DZ)
            Next i


        End Sub
        ''' <summary>
        ''' Copies moment and shear capacities from PYpileRES into n slots of PYpileRES3D using the
        ''' nearest source index, without interpolation.
        ''' </summary>
        Public Shared Sub InterpolateStresspointfor3Dcapacities(ByVal n As Integer, ByRef pnt As MOD_HelicalPileResults.StressPoint)
            ReDim pnt.X3D(n - 1)
            ReDim pnt.Y3D(n - 1)
            ReDim pnt.Z3D(n - 1)
            ReDim pnt.PYpileRES3D(n - 1)
            Dim lo = pnt.X(0)
            Dim ln = pnt.X(pnt.X.GetUpperBound(0))
            Dim lp1 = pnt.Z(0)
            Dim lp2 = pnt.Z(pnt.Z.GetUpperBound(0))
            For i = 0 To n - 1
                ' CInt rounds to the nearest integer, with halves going to the even one. Example:
                ' n = 37 and upper bound 10 with i = 9 gives 2.5, which becomes index 2. With i =
                ' 11 it gives 3.056, which becomes 3.
                Dim index = CInt(i * (pnt.PYpileRES.GetUpperBound(0)) / (n - 1))
                pnt.PYpileRES3D(i).McapXX = pnt.PYpileRES(index).McapXX
                pnt.PYpileRES3D(i).McapYY = pnt.PYpileRES(index).McapYY
                pnt.PYpileRES3D(i).VcapXX = pnt.PYpileRES(index).VcapXX
                pnt.PYpileRES3D(i).VcapYY = pnt.PYpileRES(index).VcapYY
            Next i


        End Sub
        ''' <summary>
        ''' Builds and solves a finite-element model of a single pile. The load-step count comes
        ''' from the analysis type, one beam element is made per pile segment, and loads or imposed
        ''' displacements are attached. After solving, results are parsed into pointst and, for
        ''' imposed-displacement runs, into springs per step. Returns 1 on success and 175 when no
        ''' node or element is found at MaxDepth or the analysis is not calculated.
        ''' </summary>
        Public Function Run3DFEMSinglePileAnalysis(ByRef pile As MOD_Helical.Helical_Pile, ByRef projInfo As ProjectInfoHelper.ProjectInfo2, ByRef pointst As MOD_HelicalPileResults.StressPoint, ByRef springs() As MOD_HelicalPileResults.LateralPilePushOverResult, ByRef dirIndex As Integer) As Object

            Dim nPrecision = 3
            Dim mynmeshPile As Integer
            ' mynmeshPile is the last load-step index: 0 for STATIC and DX's upper bound for both
            ' imposed-displacement types. The DYNAMIC and DYNAMICwithEarthquake cases are empty
            ' and keep 0.
            Select Case Me.PrimaryResults.AnalysisType
                Case MOD_HelicalPileResults.StressPoint.Analysistype.STATIC
                    mynmeshPile = 0
                Case MOD_HelicalPileResults.StressPoint.Analysistype.STATICImposedDisp
                    mynmeshPile = Me.PrimaryResults.DX.GetUpperBound(0)
                Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMIC
                Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMICwithEarthquake
                Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMICImposedDisp
                    mynmeshPile = Me.PrimaryResults.DX.GetUpperBound(0)
            End Select
            Dim PileFixityPYsin(mynmeshPile) As Boolean
            ' Holds one True flag per load step; the same array is passed to every element, to the
            ' pile and to the imposed displacements.
            PileFixityPYsin = Enumerable.Repeat(True, mynmeshPile + 1).ToArray
            Dim myEA = CountryLookup.Project3D.DesignSections(0).Walls(0).GroundWater.Height * CountryLookup.Project3D.GeneralInfo.v
            Dim np = New FeModelImporter(myEA, mynmeshPile)
            np.DSindex = "default"
            np.IgnoreSoil = True
            np.Project = CountryLookup.Project3D
            np._isTransient = True
            np.IsEnabled = True
            ' Material 1 is registered first, so any materials appended below start at ID 2.
            np.UniaxialMaterials.Add(New FEUniaxialMultiLinearElastic(1, {0.0, 100000.0}, {0.0, 100000.0}))
            ' Every stage uses the line-search algorithm with a relative substep tolerance of
            ' 1e-3.
            For i = 0 To np.StageProperties.Count - 1
                np.StageProperties(i).Algorithm = np.StageProperties(i).algorithm_linesearch
                np.StageProperties(i).FE_SubStepRelativeTolerance = 10 ^ -3
            Next
            'pile elem
            Dim myelements As New List(Of FEgenericBeam3D)
            Dim myFIBERSECTIONlist As New List(Of FEfibersection)
            Dim myGRAPHICSDB As New List(Of Graphics3DbeamSection)
            Dim Listofelems As List(Of FEbeamEuler3D)
            Dim ListofLanlysis As List(Of Lsection)
            ' For helical piles, ListOfPileElementsHelical supplies the elements, the graphics and
            ' the segment list ListofLanlysis. Other piles use pile.Li as segments, with one
            ' graphic per element. Listofelems, myGRAPHICSDB and ListofLanlysis are indexed
            ' together below, so their lengths must match.
            If pile.IsHelical Then
                Listofelems = np.ListOfPileElementsHelical(CountryLookup.HelicalAnchors(pile.Index), myGRAPHICSDB, pile, ListofLanlysis)
            Else
                ListofLanlysis = pile.Li
                Listofelems = np.ListOfPileElements(pile)
                For i = 0 To Listofelems.Count - 1
                    myGRAPHICSDB.Add(np.getPileGraphicOjbject(CountryLookup.Project3D.NonHelicalSections(pile.Li(i).NonHelicalIndex), Color.IndianRed))
                Next
            End If

            Dim NONLIndexdictionary As New Dictionary(Of Integer, Integer)
            If Me.PrimaryResults.NonLinearPile And Not pile.IsHelical Then

                ' Each nonlinear material takes the next 1-based slot: the dictionary stores Count
                ' + 1 before Add, and MatID is set to Count after Add, so both hold the same
                ' number. Example: with one material already present, the first one added gets 2.
                For i = 0 To Me._materials.Count - 1
                    NONLIndexdictionary(Me._materials(i).id) = np.UniaxialMaterials.Count + 1
                    np.UniaxialMaterials.Add(Me._materials(i).MatDEEPFEM)
                    np.UniaxialMaterials.Last.MatID = np.UniaxialMaterials.Count
                Next
                myFIBERSECTIONlist = ListOfPileNonLinearSections(pile, NONLIndexdictionary)
            End If

            ' Element ends come from the pile nodes at each segment's lower and upper length,
            ' rounded to nPrecision = 3 decimals. Loads, imposed displacements and the MaxDepth
            ' lookup use the same rounding, so their points line up with element coordinates.
            For i = 0 To Listofelems.Count - 1
                Dim mynode1 = pile.getNodeAtL(ListofLanlysis(i).LowerBound)
                Dim mynode2 = pile.getNodeAtL(ListofLanlysis(i).UpperBound)
                Dim label As String = lbl.Pile & i
                Dim OtherProperties As Integer = 0
                Dim xs = Math.Round(mynode1.x, nPrecision)
                Dim yw = Math.Round(mynode1.y, nPrecision)
                Dim zw = Math.Round(mynode1.z, nPrecision)
                Dim xf = Math.Round(mynode2.x, nPrecision)
                Dim yf = Math.Round(mynode2.y, nPrecision)
                Dim zf = Math.Round(mynode2.z, nPrecision)

                Dim myelem = New FEgenericBeam3D(label, OtherProperties, xs, yw, zw, xf, yf, zf, PileFixityPYsin, myGRAPHICSDB(i), False)
                If Me.PrimaryResults.NonLinearPile And Not pile.IsHelical Then
                    ' One fiber section is added per element. The element identifies it by its
                    ' 1-based position, which is FiberSections.Count right after Add.
                    np.FiberSections.Add(myFIBERSECTIONlist(i))
                    myelem.ModifyProperties(np.FiberSections.Count, 10 ^ -2, 10 ^ -8)
                Else
                    ' Elastic elements take E, G, A, Iy, Iz and J from the matching entry of
                    ' Listofelems.
                    myelem.ModifyProperties(Listofelems(i).E, Listofelems(i).G, Listofelems(i).A, Listofelems(i).Iy, Listofelems(i).Iz, Listofelems(i).J, 10 ^ -8, 10 ^ -8)
                End If
                myelements.Add(myelem)
            Next
            Dim mypile As FEpile3D = New FEpile3D(lbl.Pile, PileFixityPYsin, myelements)
            ' Segments are connected before the pile is added. The code below refers to it as
            ' np.Piles(0), so it must be the first pile in np.
            mypile.ConnectSegment()
            np.Piles.Add(mypile)

            If Me.PrimaryResults.HeadIsFixedForRotation Then pile.getNodeAtL(10 ^ -8)
            recordUniaxialMatsDeepFEM(np, np.Piles(np.Piles.Count - 1), pile, nPrecision, 10 ^ -8)
            Select Case Me.PrimaryResults.AnalysisType
                Case MOD_HelicalPileResults.StressPoint.Analysistype.STATIC
                    'impose point load
                    For i = 0 To Me.PointLoads.Count - 1
                        ' CoordZ is turned into a length along the pile as pile.Z − CoordZ. Each
                        ' load has a single step and zero moment about Z.
                        Dim lNode = pile.getNodeAtL(pile.Z - Me.PointLoads(i).CoordZ)
                        Dim myload = New FEpointload3D(Math.Round(lNode.x, nPrecision), Math.Round(lNode.y, nPrecision), Math.Round(lNode.z, nPrecision), {Me.PointLoads(i).ForceX}, {Me.PointLoads(i).ForceY}, {Me.PointLoads(i).ForceZ}, {Me.PointLoads(i).MomentXX}, {Me.PointLoads(i).MomentYY}, {0.0}, New Boolean(0) {True})
                        np.Piles(0).addpointload(myload)
                    Next i

                Case MOD_HelicalPileResults.StressPoint.Analysistype.STATICImposedDisp

                    ' The head node is taken at a length of 1e-8.
                    Dim lNode = pile.getNodeAtL(10 ^ -8)
                    Dim myimposeddisp As Double()
                    ReDim myimposeddisp(mynmeshPile)
                    ' Displacements are applied as increments scaled by projInfo.Span. Example: DX
                    ' = {0.01, 0.03, 0.06} with Span = 2 gives {0.02, 0.04, 0.06}. The array has
                    ' mynmeshPile + 1 entries, matching DX's length.
                    myimposeddisp(0) = Me.PrimaryResults.DX(0) * projInfo.Span
                    For d = 1 To Me.PrimaryResults.DX.Count - 1 'incremental loading
                        myimposeddisp(d) = (Me.PrimaryResults.DX(d) - Me.PrimaryResults.DX(d - 1)) * projInfo.Span
                    Next d
                    ' The direction argument is dirIndex + 1, so dirIndex 0 and 1 become
                    ' directions 1 and 2.
                    Dim mydisp = New FEpointImposedDisp3D(Math.Round(lNode.x, nPrecision), Math.Round(lNode.y, nPrecision), Math.Round(lNode.z, nPrecision), PileFixityPYsin, myimposeddisp, dirIndex + 1)
                    np.Piles(0).addImposedDisp(mydisp)

                Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMIC

                    ' Only stage 0 is made dynamic, with DYN_N steps of DYN_dt; point loads are
                    ' attached in the same way as in STATIC.
                    np.StageProperties(0).AnalysisType = FEM3D_Stage_properties.Analysistype_Dynamic
                    np.StageProperties(0).dynaDt = Me.PrimaryResults.DYN_dt
                    np.StageProperties(0).dynaN = Me.PrimaryResults.DYN_N
                    For i = 0 To Me.PointLoads.Count - 1
                        Dim lNode = pile.getNodeAtL(pile.Z - Me.PointLoads(i).CoordZ)
                        Dim myload = New FEpointload3D(Math.Round(lNode.x, nPrecision), Math.Round(lNode.y, nPrecision), Math.Round(lNode.z, nPrecision), {Me.PointLoads(i).ForceX}, {Me.PointLoads(i).ForceY}, {Me.PointLoads(i).ForceZ}, {Me.PointLoads(i).MomentXX}, {Me.PointLoads(i).MomentYY}, {0.0}, New Boolean(0) {True})
                        np.Piles(0).addpointload(myload)
                    Next i
                Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMICwithEarthquake

                Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMICImposedDisp
                    ' Here the displacement goes on this model's node near MaxDepth rather than
                    ' the pile head, always in direction 1. If no node is found the run ends with
                    ' 175 before anything is solved.
                    Dim lNodeIndex = NodeIndexAtDepth(Me.MaxDepth)
                    If lNodeIndex < 0 Then Return 175
                    Dim myimposeddisp As Double()
                    ReDim myimposeddisp(mynmeshPile)
                    myimposeddisp(0) = Me.PrimaryResults.DX(0) * projInfo.Span
                    For d = 1 To Me.PrimaryResults.DX.Count - 1 'incremental loading
                        myimposeddisp(d) = (Me.PrimaryResults.DX(d) - Me.PrimaryResults.DX(d - 1)) * projInfo.Span
                    Next d
                    Dim mydisp = New FEpointImposedDisp3D(Math.Round(Me.Nodes(lNodeIndex).x, nPrecision), Math.Round(Me.Nodes(lNodeIndex).y, nPrecision), Math.Round(Me.Nodes(lNodeIndex).z, nPrecision), PileFixityPYsin, myimposeddisp, 1)
                    np.Piles(0).addImposedDisp(mydisp)

            End Select

            'solve


            np.GenerateMesh()
            ' Meshing, construction, recording and analysis must run in this order. Results are
            ' read only if IsCalculated succeeds for the last step index.
            np.ConstructModel()
            np.RecordModel()
            np.RunAnalysis(False, False, False)
            If np.IsCalculated(mynmeshPile) Then
                np.readResults(mynmeshPile)
                ' pointst is first filled from the last step; the branches below then add per-step
                ' histories.
                ParsePilePropertiesToStressPoint(pointst, np.Piles(0), projInfo)
                ParsePYspringPropertiesToStressPoint(pointst, np.Piles(0), projInfo)
                Select Case Me.PrimaryResults.AnalysisType
                    Case MOD_HelicalPileResults.StressPoint.Analysistype.STATICImposedDisp
                        ' For each load step, springs(i) stores the head displacement, the head
                        ' shear and the largest moment over all segments, so springs needs
                        ' mynmeshPile + 1 entries. dirIndex 0 pairs DX with Q2 and moment 1, and
                        ' dirIndex 1 pairs DY with Q1 and moment 2. springs(i).M only grows from
                        ' whatever value the caller left in it.
                        If dirIndex = 0 Then
                            For i = 0 To mynmeshPile
                                np.readResults(i)
                                springs(i).DX = np.Piles(0).pileSegments(0).GetDX(10 ^ -8)
                                springs(i).Fx = np.Piles(0).pileSegments(0).GetQ2(10 ^ -8)
                                'get abs max
                                For Each x In np.Piles(0).pileSegments
                                    ' The larger of |min| and max is taken as the moment magnitude
                                    ' of one segment for this step.
                                    springs(i).M = Math.Max(springs(i).M, Math.Max(Math.Abs(x.GetM1min), (x.GetM1max)))
                                Next
                            Next i
                        ElseIf dirIndex = 1 Then
                            For i = 0 To mynmeshPile
                                np.readResults(i)
                                springs(i).DX = np.Piles(0).pileSegments(0).GetDY(10 ^ -8)
                                springs(i).Fx = np.Piles(0).pileSegments(0).GetQ1(10 ^ -8)
                                'get abs max
                                For Each x In np.Piles(0).pileSegments
                                    springs(i).M = Math.Max(springs(i).M, Math.Max(Math.Abs(x.GetM2min), (x.GetM2max)))
                                Next
                            Next i
                        End If

                    Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMIC
                        ' The history list gets DYN_N arrays sized like PYpileRES before any step
                        ' is read, so list index j matches dynamic step j.
                        pointst.PYpileRESDyn = New List(Of MOD_HelicalPileResults.PYpileResult())
                        For j = 0 To Me.PrimaryResults.DYN_N - 1
                            Dim PysS0(pointst.PYpileRES.GetUpperBound(0)) As MOD_HelicalPileResults.PYpileResult
                            pointst.PYpileRESDyn.Add(PysS0)
                        Next
                        For j = 0 To Me.PrimaryResults.DYN_N - 1
                            np.readResultsDyna(mynmeshPile, j)
                            ParsePilePropertiesToStressPointDyna(pointst, pointst.PYpileRESDyn(j), np.Piles(0), projInfo)
                            ParsePYspringPropertiesToStressPoint(pointst, np.Piles(0), projInfo)
                        Next

                    Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMICwithEarthquake
                    Case MOD_HelicalPileResults.StressPoint.Analysistype.DYNAMICImposedDisp

                        ' Finds the element containing the MaxDepth node using the same rounded
                        ' coordinates, and measures myd as the distance from that element's start
                        ' to the node. The same lookup returned 175 before solving if no node was
                        ' found.
                        Dim lNodeIndex = NodeIndexAtDepth(Me.MaxDepth)
                        Dim myelementAtD As FEgenericBeam3D = Nothing
                        Dim myd As Double
                        For Each x In np.Piles(0).pileSegments
                            If x.Line.isInLineSegment(Math.Round(Me.Nodes(lNodeIndex).x, nPrecision), Math.Round(Me.Nodes(lNodeIndex).y, nPrecision), Math.Round(Me.Nodes(lNodeIndex).z, nPrecision)) Then
                                myelementAtD = x
                                myd = Math.Sqrt((Math.Round(Me.Nodes(lNodeIndex).x, nPrecision) - x.xs) ^ (2) + (Math.Round(Me.Nodes(lNodeIndex).y, nPrecision) - x.ys) ^ (2) + (Math.Round(Me.Nodes(lNodeIndex).z, nPrecision) - x.zs) ^ (2))
                                Exit For
                            End If
                        Next
                        If IsNothing(myelementAtD) Then
                            Return 175
                        End If
                        For i = 0 To mynmeshPile
                            np.readResults(i)
                            springs(i).DX = myelementAtD.GetDX(myd)
                            ' Fx is the jump in shear across the node, taken 10^-3 past and 10^-3
                            ' before it along the element. Example: Q2 = 12 past the node and 5
                            ' before it gives Fx = 7.
                            springs(i).Fx = myelementAtD.GetQ2(myd + 10 ^ -nPrecision) - myelementAtD.GetQ2(myd - 10 ^ -nPrecision)
                        Next i

                End Select
            Else
                Return 175
            End If
            Return 1
        End Function
        ''' <summary>
        ''' Scans outward from Nodes(0) for the first node whose straight-line distance from it is
        ''' at least targetDepth, and returns the index just before that node. Example: distances 0,
        ''' 1, 2, 3 with targetDepth 1.5 make node 2 the first match, so 1 is returned. A
        ''' targetDepth beyond every node, or fewer than two nodes, returns −1.
        ''' </summary>
        Public Function NodeIndexAtDepth(ByRef targetDepth As Double) As Integer
            For i = 1 To Me.Nodes.Count - 1
                If Math.Sqrt((Me.Nodes(0).z - Me.Nodes(i).z) ^ 2 + (Me.Nodes(0).x - Me.Nodes(i).x) ^ 2 + (Me.Nodes(0).y - Me.Nodes(i).y) ^ 2) >= (targetDepth) Then
                    Return i - 1
                End If
            Next
            Return -1
        End Function

    End Class
End Module
