' Prepares wall and pile analysis data for each construction stage and ties the per-stage
' calculations together. It resizes the per-node soil spring arrays, lays out the node elevations
' along a wall, snaps nodes to stage surfaces and layer boundaries, and finds node indices for the
' ground surfaces or for any elevation. For footings with side walls, each solver result gets its
' own boring copy before its elevations are set up. The combined stage routine calls water
' pressures, vertical stresses, spring activation and SV_Springs in that fixed order. The water
' routine resets some stage fields, then runs the solver chosen by the stage's water mode.
Partial Module MOD_DeepCalculator
    ''' <summary>
    ''' Resizes every per-node array of S to upper bound n, giving n+1 entries, and keeps the values
    ''' already stored at shared indices. New slots get default values (0 or False). An array that
    ''' is still Nothing is created at that size. Any new per-node array added to SoilData2 needs
    ''' its own line here, or indexed loops over n will go out of range on it.
    ''' </summary>
    Public Sub Redim_SoilSpringStages(ByRef S As SoilMath.SoilData2, ByRef n As Integer)
        ReDim Preserve S.SoilType(n)
        ReDim Preserve S.InitialUndrained(n)
        ReDim Preserve S.SoilIndex(n)
        ReDim Preserve S.LayerIndex(n)
        ReDim Preserve S.k(n)
        ReDim Preserve S.Ko(n)
        ReDim Preserve S.e50(n)
        ReDim Preserve S.Fr(n)
        ReDim Preserve S.c(n)
        ReDim Preserve S.Kx(n)
        ReDim Preserve S.gT(n)
        ReDim Preserve S.gD(n)
        ReDim Preserve S.Kur(n)
        ReDim Preserve S.b(n)
        ReDim Preserve S.bA(n)
        ReDim Preserve S.bP(n)
        ReDim Preserve S.IsActive(n)
        ReDim Preserve S.IsSubmerged(n)
        ReDim Preserve S.R(n)
        ReDim Preserve S.Rmin(n)
        ReDim Preserve S.R0(n)
        ReDim Preserve S.Rmax(n)
        ReDim Preserve S.Sa(n)
        ReDim Preserve S.SaNoFriction(n)
        ReDim Preserve S.So(n)
        ReDim Preserve S.Sp(n)
        ReDim Preserve S.Sv(n)
        ReDim Preserve S.Sht(n)
        ReDim Preserve S.tf(n)
        ReDim Preserve S.tfDES(n)
        ReDim Preserve S.tfTension(n)
        ReDim Preserve S.tfTensionDES(n)
        ReDim Preserve S.x(n)
        ReDim Preserve S.x0(n)
        ReDim Preserve S.xMin(n)
        ReDim Preserve S.xMax(n)
        ReDim Preserve S.OCR(n)
        ReDim Preserve S.Bond(n)
        ReDim Preserve S.Tshear_A(n)
        ReDim Preserve S.Tshear_P(n)
    End Sub
    Partial Public Class DeepCalculatorSimple
        Public Shared OptionIgnoreParatieCommentsB As Boolean = True
        ''' <summary>
        ''' Runs only when the footing uses side walls. The side walls are generated for the
        ''' section's stage count, then each solver result of each footing link is passed, with a
        ''' freshly built Boring filled from the section's boring, to
        ''' SoilSpringSetup.MseCalculator.SetUpSideWallElevations.
        ''' </summary>
        Public Shared Sub SetSideWallResultsForFooting(ByRef DS As SummaryTableBuilder.DesignSection, ByRef F As FootingModule.Footing, ByRef P3 As CountryLookup.ProjectModel)
            Dim myStages As Integer = DS.GetNumberOfStages()
            If F.UseSideWalls = True Then
                F.GenerateSideWalls(myStages)


                For Each mys As FootingModule.FootingLink In F.FootingLinks
                    For Each mys2 As WallAnalysis.WallSolver In mys.Res
                        ' A new Boring is made for every solver, so each call works on its own
                        ' instance rather than sharing one across loop passes.
                        Dim myb As New BoringHelpers.Boring(False)
                        P3.Borings(DS.BoringIndex).CopyTo(myb, False, False)

                        SoilSpringSetup.MseCalculator.SetUpSideWallElevations(myb, DS, mys2.RES)
                    Next
                Next
            End If
        End Sub
        ''' <summary>
        ''' Builds node elevations EL(0..nd) in three passes. First an even grid from Top down to
        ''' Top-L. Then the last left-surface point of each stage snaps its nearest node. Finally
        ''' the borehole layer boundaries snap their nearest nodes. The later passes overwrite nodes
        ''' in place, so a layer line can replace a node that an earlier stage surface had set.
        ''' </summary>
        Public Shared Sub SetUpSideWallElevations(ByRef MyB As BoringHelpers.Boring, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyWres As MOD_WallResults.WallBeamResults)
            Dim myStages As Integer = DS.GetNumberOfStages()
            '
            Dim ELsurface As Double
            Dim i As Integer
            Dim n As Integer = myWres.nd
            Dim j2 As Integer
            '
            Dim ELtop As Double = myWres.Top
            Dim ELbottom As Double = myWres.Top - myWres.L
            '
            '1. Set up the "min distance exists version"
            '
            For i = 0 To myWres.nd
                ' VB "/" is floating division, so i/n does not truncate. With Top=10, L=5 and
                ' nd=5, the nodes are 10, 9, 8, 7, 6, 5.
                myWres.EL(i) = ELtop - (ELtop - ELbottom) * i / n
            Next
            '
            'add the surface elevations
            '
            Dim j As Integer
            Dim iWall As Integer = 0
            Dim myStage As Integer
            Dim iX As Integer
            Dim DistanceAbove As Double
            Dim DistanceBelow As Double
            For myStage = 0 To DS.Stages.Count - 1
                ' The last point of the stage's left surface polyline is taken as that stage's
                ' ground elevation.
                iWall = DS.Stages(myStage).LeftSurface.GetUpperBound(0)
                ELsurface = DS.Stages(myStage).LeftSurface(iWall).Y
                For j = 1 To n
                    ' The test uses strict inequalities, so a surface lying exactly on a node, or
                    ' above or below the wall, leaves the grid unchanged. With nodes 10, 9, 8, 7
                    ' and a surface at 7.3, j=3 matches: above is 0.7 and below is 0.3, so EL(3)
                    ' becomes 7.3.
                    If ELsurface < myWres.EL(j - 1) And ELsurface > myWres.EL(j) Then
                        'add this elevations
                        DistanceAbove = Math.Abs(myWres.EL(j - 1) - ELsurface)
                        DistanceBelow = Math.Abs(ELsurface - myWres.EL(j))
                        ' The upper node is moved only when it is strictly nearer and is not node
                        ' 0, so the wall top never moves in this pass. Ties go to the lower node
                        ' on the next test.
                        If DistanceAbove < DistanceBelow And j - 1 > 0 AndAlso j - 1 > 0 Then
                            myWres.EL(j - 1) = ELsurface
                        End If
                        If DistanceAbove >= DistanceBelow Then
                            myWres.EL(j) = ELsurface
                        End If
                    End If
                    ' The scan stops once a node equals the surface, whether it was just snapped
                    ' or already matched. Each stage then snaps at most one node.
                    If myWres.EL(j) = ELsurface Then
                        Exit For
                    End If
                Next j
            Next myStage
            '
            'add the layer lines
            '
            myStage = 0
            For j2 = 0 To n - 1
                ' myStage starts at 0 here and serves as the
                ' layer cursor: only layer myStage+1 is tested in each interval, and a match moves
                ' the cursor to the next layer, capped at Nlayers. The single downward pass needs
                ' layer elevations in descending order.
                If MyB.Nlayers > 1 AndAlso (myStage < MyB.Nlayers And j2 + 1 < n) Then
                    ' The boundary must lie in the half-open interval (EL(j2+1), EL(j2)]. Because
                    ' j2+1 < n above, the bottom interval is never tested, so the bottom node
                    ' EL(n) is not moved here.
                    If MyB.Layers(myStage + 1).EL <= myWres.EL(j2) And MyB.Layers(myStage + 1).EL > myWres.EL(j2 + 1) Then
                        DistanceAbove = Math.Abs(myWres.EL(j2) - MyB.Layers(myStage + 1).EL)
                        DistanceBelow = Math.Abs(MyB.Layers(myStage + 1).EL - myWres.EL(j2 + 1))
                        ' Ties go to the upper node, unlike the surface pass where ties go to the
                        ' lower one. With nodes 8 and 7 and a boundary at 7.5, EL(j2) becomes 7.5.
                        If DistanceAbove <= DistanceBelow Then
                            myWres.EL(j2) = MyB.Layers(myStage + 1).EL
                        End If
                        If DistanceAbove > DistanceBelow Then
                            myWres.EL(j2 + 1) = MyB.Layers(myStage + 1).EL
                        End If
                        ' The cursor moves only on a match, so at most one boundary is snapped per
                        ' interval. A boundary that shares an interval with the previous one is
                        ' tested later only against lower intervals, where it cannot match.
                        myStage += 1
                        If myStage > MyB.Nlayers Then myStage = MyB.Nlayers
                    End If
                End If
            Next j2

        End Sub
        ''' <summary>
        ''' Returns the index of the first node, from the top, at or below the lower of the two
        ''' ground surfaces at the wall faces x and x+W. It returns NodeCount when that surface lies
        ''' below the bottom node. With nodes 10, 9, …, 0 and surfaces 10 and 6.5, the lower surface
        ''' is 6.5 and the result is 4, since EL(4)=6.
        ''' </summary>
        Public Shared Function Find_iExc(ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings) As Integer
            Dim iExc As Integer
            Dim i As Integer
            Dim iwall As Integer
            iwall = MyST.LeftSurface.GetUpperBound(0)
            Dim ELsurface1, ELsurface2 As Double
            iExc = 0
            ELsurface1 = ModMain.Y_Surface(MyW.RES.x, MyST)
            ELsurface2 = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, MyST)
            ' Both branches end up using the lower surface: ELsurface2 when it is at or below
            ' ELsurface1, otherwise ELsurface1. If the surfaces are equal, the first branch
            ' returns.
            If ELsurface1 >= ELsurface2 Then
                If ELsurface2 < MyW.RES.EL(MyW.NodeCount) Then
                    iExc = MyW.NodeCount
                    Return iExc
                Else
                    For i = 0 To MyW.NodeCount
                        If MyW.RES.EL(i) <= ELsurface2 Then
                            iExc = i
                            Return iExc
                        End If
                    Next i
                End If
            End If
            If ELsurface1 < ELsurface2 Then
                If ELsurface1 < MyW.RES.EL(MyW.NodeCount) Then
                    iExc = MyW.NodeCount
                Else
                    For i = 0 To MyW.NodeCount
                        If MyW.RES.EL(i) <= ELsurface1 Then
                            iExc = i
                            Exit For
                        End If
                    Next i
                End If
            End If
            Return iExc
        End Function
        ''' <summary>
        ''' Mirrors Find_iExc but uses the higher of the two face surfaces, with ties taking
        ''' ELsurface1. With nodes 10, 9, …, 0 and surfaces 10 and 6.5 it returns 0. Unlike
        ''' Find_iExc, it is an instance member.
        ''' </summary>
        Public Function Find_iSur(ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings) As Integer
            Dim iSur As Integer
            Dim i As Integer
            Dim iwall As Integer
            iwall = MyST.LeftSurface.GetUpperBound(0)
            Dim ELsurface1, ELsur2ace2 As Double
            iSur = 0
            ELsurface1 = ModMain.Y_Surface(MyW.RES.x, MyST)
            ELsur2ace2 = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, MyST)

            If ELsurface1 >= ELsur2ace2 Then
                If ELsurface1 < MyW.RES.EL(MyW.NodeCount) Then
                    iSur = MyW.NodeCount
                    Return iSur
                Else
                    For i = 0 To MyW.NodeCount
                        If MyW.RES.EL(i) <= ELsurface1 Then
                            iSur = i
                            Return iSur
                        End If
                    Next i
                End If
            End If
            If ELsurface1 < ELsur2ace2 Then
                If ELsur2ace2 < MyW.RES.EL(MyW.NodeCount) Then
                    iSur = MyW.NodeCount
                Else
                    For i = 0 To MyW.NodeCount
                        If MyW.RES.EL(i) <= ELsur2ace2 Then
                            iSur = i
                            Exit For
                        End If
                    Next i
                End If
            End If
            Return iSur
        End Function
        ''' <summary>
        ''' Returns the node nearest to ELtemp in the descending RES.EL array, with ties going to
        ''' the upper node. It returns -1 when RES.EL is Nothing or ELtemp lies outside the node
        ''' range. With nodes 10, 9, 8 and ELtemp 8.4, interval i=1 matches: above is 0.6 and below
        ''' is 0.4, so the result is 2.
        ''' </summary>
        Public Shared Function Find_iAtEL(ByRef MyW As WallAnalysis.WallSolver, ByVal ELtemp As Double) As Integer
            Dim iAge As Integer = -1
            Dim i As Integer
            Dim Dbelow, dabove As Double
            If MyW.RES.EL IsNot Nothing Then
                Dim iMax As Integer = MyW.RES.EL.GetUpperBound(0)
                ' Both interval ends are inclusive, so a value exactly on a node is found here. A
                ' value exactly on EL(i) returns i, because dabove is 0.
                For i = 0 To iMax - 1
                    If ELtemp <= MyW.RES.EL(i) And ELtemp >= MyW.RES.EL(i + 1) Then
                        'I is above
                        dabove = MyW.RES.EL(i) - ELtemp
                        Dbelow = ELtemp - MyW.RES.EL(i + 1)
                        If dabove <= Dbelow Then
                            iAge = i
                        Else
                            iAge = i + 1
                        End If
                        Return iAge
                    End If
                Next i
                ' This point is reached only when no interval matched. It accepts the bottom node
                ' when the values agree to 5 decimals, which also covers a single-node array,
                ' where the loop does not run.
                If Math.Round(ELtemp, 5) = Math.Round(MyW.RES.EL(iMax), 5) Then
                    iAge = iMax
                End If
            End If
            Return iAge
        End Function
        ''' <summary>
        ''' Same nearest-node search on a plain descending array. There is no Nothing check here, so
        ''' EL must exist and hold at least one element, or GetUpperBound or EL(iMax) throws.
        ''' </summary>
        Public Shared Function Find_iAtEL(ByRef EL() As Double, ByVal ELtemp As Double) As Integer
            Dim iAge As Integer = -1
            Dim i As Integer
            Dim Dbelow, dabove As Double
            Dim iMax As Integer = EL.GetUpperBound(0)
            For i = 0 To iMax - 1
                If ELtemp <= EL(i) And ELtemp >= EL(i + 1) Then
                    'I is above
                    dabove = EL(i) - ELtemp
                    Dbelow = ELtemp - EL(i + 1)
                    If dabove <= Dbelow Then
                        iAge = i
                    Else
                        iAge = i + 1
                    End If
                    Return iAge
                End If
            Next i
            If Math.Round(ELtemp, 5) = Math.Round(EL(iMax), 5) Then
                iAge = iMax
            End If
            Return iAge
        End Function

        ''' <summary>
        ''' Calculate Vertical stresses, Water pressures and active springs
        ''' </summary>
        ''' <param name="MyN">index</param>
        ''' <param name="MyW">wall results</param>
        ''' <param name="DS">design section</param>
        ''' <param name="MyST">stage</param>
        ''' <param name="MyGWT">water table</param>
        ''' <param name="MyB">boring</param>
        ''' <param name="MySoils">soil list</param>
        ''' <param name="tempUserCode">default experimental soil code</param>
        ''' <param name="UseCustomLineMode">true if custom surfaces and layers are used</param>
        ''' <param name="Windex">only used for soil structure interaction or 3D calculations</param>
        ''' <param name="MyI">project info file</param>
        ''' <param name="MyScratch">result memo class</param>
        ''' <param name="P3">3D projects</param>
        Public Shared Sub CalculateLEM_WaterPressuresAndVerticalStresses(ByRef MyN As Integer,
                                                                        ByRef MyW As WallAnalysis.WallSolver,
                                                                            ByRef DS As SummaryTableBuilder.DesignSection,
                                                                            ByRef MyST As StageListHelpers.StageSettings,
                                                                            ByRef MyGWT As FlowBoundaryHelpers.FlowSettings,
                                                                            ByRef MyB As BoringHelpers.Boring,
                                                                            ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                                            ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                                            ByRef UseCustomLineMode As Boolean,
                                                                            ByRef Windex As Integer,
                                                                            ByRef MyI As ProjectInfoHelper.ProjectInfo2,
                                                                            ByRef MyScratch As FileUtilities.LogFile,
                                                                            ByRef P3 As CountryLookup.ProjectModel)

            ' Water pressures run first, then vertical stresses, then Activate_Springs and
            ' SV_Springs. The water routine receives MyST.WaterData as its water settings, while
            ' MyGWT goes only to the vertical-stress call.
            Calculate_WaterPressures(MyN, MyW, MyST, MyST.WaterData, MyB, MyI, MySoils, tempUserCode, DS, UseCustomLineMode, True, MyScratch, P3)
            Calculate_VerticalStresses_Soil(MyN, MyW, MyB, MyST, MyGWT, MySoils, DS.ProjectInfo, DS, UseCustomLineMode, tempUserCode, True, MyST.MyXML, P3, -1)
            Activate_Springs(MyN, MyW, MyST, DS)
            SV_Springs(MyN, MyW)
        End Sub
        ''' <summary>
        ''' Summary of all used water distribution models
        ''' </summary>
        Public Shared Sub Calculate_WaterPressures(ByVal n As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef MyST As StageListHelpers.StageSettings, _
                                                   ByRef MyGWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyBR As BoringHelpers.Boring, _
                                                   ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MySoils As List(Of EarthPressure.SoilLayer2), _
                                                   ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, _
                                                   ByRef DS As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByVal PlaceWaterPressuresFlowNet As Boolean, _
                                                    ByRef MyScratch As FileUtilities.LogFile, ByRef P3 As CountryLookup.ProjectModel)


            Dim MyMsg As String
            ' Copies the project extents into the section's ground profile and resets the stage
            ' fields below on every call, whatever the mode. It then dispatches on WaterData.Mode.
            ' Modes with no Case branch, 3 among them, do nothing beyond these resets. MyScratch
            ' is optional, but MyST.MyXML is written in every handled mode.
            With DS.GroundProfile
                MyST.WaterElevationCenter = 0
                Dim UnitMode As Integer = DS.Geometry.UnitSystem
                .Xmax = MyI.Right
                .Xmin = MyI.Left
                .Ymax = MyI.Top
                .Ymin = MyI.Bottom
                '
                MyST.ReferenceLeft = -1
                MyST.UseStrengthReduction = False
                'check for custom waterlines
                Dim UseLining As Boolean = MyST.WaterData.UseLining
                '
                Select Case MyST.WaterData.Mode
                    Case 1 'hydrostatic
                        If MyScratch IsNot Nothing Then
                            MyMsg = vbNewLine & vbTab & "3.1.A Hydrostatic water pressures"
                            MyScratch.WriteMSG(MyMsg)
                        End If
                        MyST.MyXML.Add_SimpleText("Hydrostatic water pressures are assumed for stage: " & MyST.Name)
                        Water_Hydrostatic(n, MyW, MyST, MyGWT, DS, MyScratch)
                    Case 2 'simplified flow net
                        If MyScratch IsNot Nothing Then
                            MyMsg = vbNewLine & vbTab & "3.1.B Simplified flow net water pressures"
                            MyScratch.WriteMSG(MyMsg)
                        End If
                        MyST.MyXML.Add_SimpleText("Water pressures are calculated with 1D flow method for stage: " & MyST.Name)
                        Dim myR As Double
                        Dim dhw1, dhw2 As Double
                        Dim MyBoring, MyBoring_rm As BoringHelpers.Boring
                        ' This reads DS.UseCustomLineMode; the UseCustomLineMode argument is not
                        ' used to choose the branch.
                        If DS.UseCustomLineMode = True Then
                            MyR = Math.Round(MyW.RES.x, 3)
                            dhw1 = ModMain.Y_SurfaceGeneral(n, MyR, DS)
                            MyR = MyW.RES.x + MyW.RES.W
                            dhw2 = ModMain.Y_SurfaceGeneral(n, MyR, DS)
                            Dim x2 As Double
                            ' x2 is the face with the higher surface, with ties going to the left
                            ' face. If the surface is 10 at x and 6 at x+W, x2 equals x and both
                            ' borings are built at the same position.
                            If dhw1 >= dhw2 Then
                                x2 = Math.Round(MyW.RES.x, 3)
                            Else
                                x2 = MyW.RES.x + MyW.RES.W
                            End If
                            '
                            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(0, MyW.RES.x, DS, MyBoring, MySoils, P3)
                            DS.SurfaceLines(0).GenerateEquivalentBoringAtX(0, x2, DS, MyBoring_rm, MySoils, P3)
                            '
                            If DS.SoilZones.Count > 0 Then
                                ' Each boring is adjusted for soil zones at its own position, so
                                ' the second boring reflects x2 rather than always the right face.
                                SoilModel.SoilZone.AdjustBoringForZones(MyBoring, n, MyW.RES.x, MySoils, DS.SoilZones)
                                SoilModel.SoilZone.AdjustBoringForZones(MyBoring_rm, n, x2, MySoils, DS.SoilZones)
                            End If
                            '
                            Water_SimpleFlow(n, MyW, MyST, MyGWT, MyBoring, MySoils, DS.ProjectInfo, DS.Water, MyScratch, MyBoring_rm)
                        Else
                            ' Without custom lines, both borings start as copies of MyBR. Zones
                            ' are then applied at the left face x and the right face x+W, not at
                            ' x2 as in the branch above.
                            MyBR.CopyTo(MyBoring, False, False)
                            MyBR.CopyTo(MyBoring_rm, False, False)
                            If DS.SoilZones.Count > 0 Then
                                SoilModel.SoilZone.AdjustBoringForZones(MyBoring, n, MyW.RES.x, MySoils, DS.SoilZones)
                                Dim N1b As Double = MyW.RES.x + MyW.RES.W
                                SoilModel.SoilZone.AdjustBoringForZones(MyBoring_rm, n, N1b, MySoils, DS.SoilZones)
                            End If
                            Water_SimpleFlow(n, MyW, MyST, MyGWT, MyBoring, MySoils, DS.ProjectInfo, DS.Water, MyScratch, MyBoring_rm)
                        End If

                    ' This mode only records messages here; no pressures are calculated in this
                    ' routine.
                    Case 4 'user defined pressures
                        MyST.MyXML.Add_SimpleText("User defined water pressures are assumed for stage: " & MyST.Name)
                        If MyScratch IsNot Nothing Then
                            MyMsg = vbNewLine & vbTab & "3.1.D User defined water pressures"
                            MyScratch.WriteMSG(MyMsg)
                        End If
                    Case 5 'balanced water
                        MyST.MyXML.Add_SimpleText("Balanced water pressure (at bottom of wall) analysis for stage: " & MyST.Name)
                        If MyScratch IsNot Nothing Then
                            MyMsg = vbNewLine & vbTab & "3.1.E balanced water pressures"
                            MyScratch.WriteMSG(MyMsg)
                        End If
                        ' Runs the balanced water method that ignores wall thickness. Mode 6 below
                        ' calls the variant that accounts for it.
                        Water_Balanced1D(n, MyW, MyST, MyGWT, DS, MyScratch)
                    Case 6 'balanced water with wall thickness
                        MyST.MyXML.Add_SimpleText("Balanced water pressure with wall thickness (at bottom of wall) analysis for stage: " & MyST.Name)
                        If MyScratch IsNot Nothing Then
                            MyMsg = vbNewLine & vbTab & "3.1.E balanced water pressures with wall thickness"
                            MyScratch.WriteMSG(MyMsg)
                        End If
                        Water_Balanced1D_WithWallThickness(n, MyW, MyST, MyGWT, DS, MyScratch)
                End Select

            End With
        End Sub


    End Class
End Module
