Imports System.Math
Imports DeepExLink

Partial Friend Module SoilSpringSetup
    Partial Public Class MseCalculator

#Region "Functions"

        ''' <summary>
        ''' For stage s, computes the stress the footing adds at each wall node and adds it into
        ''' ProfileData.SurchargeK and SurchargeL. There are two paths. The per-node path evaluates
        ''' Footing_Sx once per node at a single reference point. The averaged path
        ''' (FOOTING.AverageLoad) evaluates it at NOPANEL points along a span and averages them.
        ''' Both paths then run the shared loop that masks inactive springs, resets NaN and
        ''' accumulates.
        ''' </summary>
        Public Shared Sub Calculate_Footing_Sx_Wall(ByRef FOOTING As FootingModule.Footing, ByVal s As Integer, ByRef SOIL As StageListHelpers.StageSettings, ByRef ProfileData As WallAnalysis.WallSolver, ByRef ISBOTTOMFOOTING As Boolean, ByRef WALL As SummaryTableBuilder.DesignSection, ByVal compatibilityPercentage As Double, ByRef SOIL_EXCAVATION As WallAnalysis.RetainingWall, ByRef LOGGER As FileUtilities.LogFile, ByRef SLAB As CountryLookup.ProjectModel)
#If UNITAMPEREDIFETTI = 0 Then

            ' SxU is filled from PressureAu results and SxD from PressureAv results, or from a
            ' copy of SxU. Both arrays are sized from NodeCount plus a resource offset and are
            ' used from the GetInt(1) index up to NodeCount.
            Dim SxU(0 To ProfileData.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            Dim SxD(0 To ProfileData.NodeCount() + BinaryResources.GetInt(0) - 1) As Double
            ' Set to one of two resource values depending on which side of ProfileData.RES.X the
            ' footing lies. It later chooses the spring set that masks results and the clamp
            ' direction, and it reaches Footing_Sx truncated by CInt as an Integer multiplier.
            Dim stresszbottom As Double

            ' Footing_Sx applies the inverse ratio, GetDouble(90)/GetDouble(10), before calling
            ' GetTransformedCoordinates. That call therefore gets the angle in the same units as
            ' the direct WALL.AngleFromY call in the angled branch below.
            Dim alfa_bottom_footing As Double = (WALL.AngleFromY * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90)
            Dim vert_sett As Double
            Dim wallBottomDeflectionYcomponent As Double
            Dim wallBottomDeflectionXaxis As Double
            ' Defaults to the RES point's Y. Only the angled branch below replaces it with a
            ' ForcePoints Y, so the unangled and averaged paths evaluate at RES.Y.
            Dim wallBottomDeflectionYaxis As Double = ProfileData.RES.Y
            ' Passed by reference into every Footing_Sx call. Footing_Sx never assigns it but
            ' forwards it to IntegrateFootingLoad. A True value after all calls triggers the
            ' closing log message.
            Dim isBottomBearingLoad As Boolean
            Dim sst As String

            ' Clamps the stage index to the last stage defined for the footing. If IsActive's
            ' upper bound is 3 and s is 5, ii is 3, so later stages reuse the last defined load.
            ' Footing_Sx and Footing_Sz derive LoadIndex the same way.
            Dim ii As Integer = Min(FOOTING.IsActive.GetUpperBound(BinaryResources.GetInt(1)), s)
            ' Per-node path. The averaged path is the Else of the second AverageLoad test below,
            ' so exactly one of the two runs for a given footing and stage.
            If FOOTING.AverageLoad(ii) = False Then

                ' The angle test against the GetDouble(8) value separates two cases. The plain
                ' case compares FOOTING.CenterX directly; the angled case first re-expresses the
                ' footing relative to the wall.
                If WALL.AngleFromY = BinaryResources.GetDouble(8) Then
                    ' A footing at or left of RES.X takes RES.X as reference X; otherwise the
                    ' ForcePoints(GetInt(0)) X is used. Only X is chosen here, so Y stays RES.Y.
                    If FOOTING.CenterX <= ProfileData.RES.X Then
                        stresszbottom = BinaryResources.GetDouble(9)
                        wallBottomDeflectionXaxis = ProfileData.RES.X
                    Else
                        stresszbottom = BinaryResources.GetDouble(3)
                        wallBottomDeflectionXaxis = SOIL_EXCAVATION.ForcePoints(BinaryResources.GetInt(0)).X
                    End If
                Else
                    Dim FOOTING_VERTEX As New Vertex
                    ' Transforms the footing about the first wall's origin by AngleFromY, so the
                    ' side test is made in the wall's frame. The reference point then comes wholly
                    ' from a ForcePoints entry, both X and Y.
                    FOOTING_VERTEX = FOOTING.GetTransformedCoordinates(WALL.Walls(BinaryResources.GetInt(1)).MyWall.X, WALL.Walls(BinaryResources.GetInt(1)).MyWall.Y, WALL.AngleFromY)
                    If FOOTING_VERTEX.X <= ProfileData.RES.X Then
                        stresszbottom = BinaryResources.GetDouble(9)
                        wallBottomDeflectionXaxis = SOIL_EXCAVATION.ForcePoints(BinaryResources.GetInt(1)).X
                        wallBottomDeflectionYaxis = SOIL_EXCAVATION.ForcePoints(BinaryResources.GetInt(1)).Y
                    Else
                        stresszbottom = BinaryResources.GetDouble(3)
                        wallBottomDeflectionXaxis = SOIL_EXCAVATION.ForcePoints(BinaryResources.GetInt(0)).X
                        wallBottomDeflectionYaxis = SOIL_EXCAVATION.ForcePoints(BinaryResources.GetInt(0)).Y
                    End If
                End If

                ' Each node uses the same reference X and Y but its own elevation RES.EL(IJ). The
                ' node is evaluated first with PressureAu, then with PressureAv when the two
                ' differ.
                For IJ As Integer = BinaryResources.GetInt(1) To ProfileData.NodeCount()

                    vert_sett = BinaryResources.GetDouble(8)

                    ' A failure inside Footing_Sx resets only this node's value and the loop
                    ' continues. The averaged path has no such guard, so exceptions raised there
                    ' leave the method.
                    Try
                        Footing_Sx(FOOTING, s, SOIL, wallBottomDeflectionXaxis, wallBottomDeflectionYaxis, ProfileData.RES.EL(IJ), vert_sett, CInt(stresszbottom), SOIL_EXCAVATION, ProfileData.PressureAu(IJ), alfa_bottom_footing, compatibilityPercentage, isBottomBearingLoad, WALL, SLAB, ProfileData)
                    Catch ex As Exception
                        vert_sett = BinaryResources.GetDouble(8)
                    End Try
                    ' For footings not flagged as bottom, each result is pushed to one side of the
                    ' GetDouble(8) value: Max for one stresszbottom value, Min for the other.
                    If (ISBOTTOMFOOTING = False) Then
                        If stresszbottom = BinaryResources.GetDouble(9) Then vert_sett = Max(vert_sett, BinaryResources.GetDouble(8))
                        If stresszbottom = BinaryResources.GetDouble(3) Then vert_sett = Min(vert_sett, BinaryResources.GetDouble(8))
                    End If

                    ' When the footing's stage load is below the GetDouble(8) value, a result
                    ' above it is cut back to it. Because And does not short-circuit, both
                    ' comparisons always run.
                    If FOOTING.Pressures(ii) < BinaryResources.GetDouble(8) And vert_sett > BinaryResources.GetDouble(8) Then vert_sett = BinaryResources.GetDouble(8)
                    ' When the two pressure entries are equal, SxD copies the PressureAu result
                    ' and no second Footing_Sx call is made. Otherwise the PressureAv evaluation
                    ' repeats the same exception guard and clamps.
                    If ProfileData.PressureAu(IJ) <> ProfileData.PressureAv(IJ) Then

                        wallBottomDeflectionYcomponent = BinaryResources.GetDouble(8)

                        Try
                            Footing_Sx(FOOTING, s, SOIL, wallBottomDeflectionXaxis, wallBottomDeflectionYaxis, ProfileData.RES.EL(IJ), wallBottomDeflectionYcomponent, CInt(stresszbottom), SOIL_EXCAVATION, ProfileData.PressureAv(IJ), alfa_bottom_footing, compatibilityPercentage, isBottomBearingLoad, WALL, SLAB, ProfileData)
                        Catch ex As Exception
                            wallBottomDeflectionYcomponent = BinaryResources.GetDouble(8)
                        End Try

                        If (ISBOTTOMFOOTING = False) Then
                            If stresszbottom = BinaryResources.GetDouble(9) Then wallBottomDeflectionYcomponent = Max(wallBottomDeflectionYcomponent, BinaryResources.GetDouble(8))
                            If stresszbottom = BinaryResources.GetDouble(3) Then wallBottomDeflectionYcomponent = Min(wallBottomDeflectionYcomponent, BinaryResources.GetDouble(8))
                        End If

                        If FOOTING.Pressures(ii) < BinaryResources.GetDouble(8) And wallBottomDeflectionYcomponent > BinaryResources.GetDouble(8) Then wallBottomDeflectionYcomponent = BinaryResources.GetDouble(8)
                    Else
                        wallBottomDeflectionYcomponent = vert_sett
                    End If


                    SxU(IJ) = vert_sett
                    SxD(IJ) = wallBottomDeflectionYcomponent
                Next IJ
                ' After the loop, SxU at the first node and SxD at the last node are overwritten
                ' with the GetDouble(8) value, whatever the loop computed there.
                SxU(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8) : SxD(ProfileData.NodeCount()) = BinaryResources.GetDouble(8)
            End If

            ' Averaged path: the load is sampled at NOPANEL points spread along a line through the
            ' reference point. The per-node mean is stored, so SxU and SxD come out identical for
            ' every node.
            If FOOTING.AverageLoad(ii) = False Then
            Else
                'only one value of stress is considered (average)

                If FOOTING.CenterX <= ProfileData.RES.X Then
                    stresszbottom = BinaryResources.GetDouble(9)
                    wallBottomDeflectionXaxis = ProfileData.RES.X
                Else
                    stresszbottom = BinaryResources.GetDouble(3)
                    wallBottomDeflectionXaxis = SOIL_EXCAVATION.ForcePoints(BinaryResources.GetInt(0)).X
                End If

                Dim Largezza As Double
                Dim elven() As Double
                Dim xvec() As Object
                Dim VRes() As Double
                Dim Span As Double
                Dim NOPANEL As Integer
                Dim i As Integer
                Span = ProfileData.Spacing
                ' Span starts at ProfileData.Spacing and grows to the largest Spacing among
                ' supports active in stage s. Any exception while scanning Supports2 is swallowed
                ' and keeps the Span reached so far. NOPANEL is only borrowed as the loop bound
                ' here.
                Try
                    NOPANEL = WALL.Supports2.Count - BinaryResources.GetInt(0)
                    For i = BinaryResources.GetInt(1) To NOPANEL
                        If WALL.Supports2(i).IsActive(s) Then
                            Span = Max(Span, WALL.Supports2(i).Spacing)
                        End If
                    Next
                Catch ex As Exception
                End Try
                If LOGGER IsNot Nothing Then LOGGER.WriteMSG("Span= " & CStr(Span))

                ' The panel count is Span over FOOTING.Depth2 plus a resource offset, rounded by
                ' CInt, then raised to at least Eccentricity2. If the first step gives 3 and
                ' Eccentricity2 is 5, 5 panels are used. A zero Depth2 makes CInt throw an
                ' OverflowException.
                NOPANEL = CInt(Span / FOOTING.Depth2 + BinaryResources.GetDouble(9))

                NOPANEL = CInt(Max(NOPANEL, FOOTING.Eccentricity2))

                ReDim elven(0 To NOPANEL + BinaryResources.GetInt(0) - 1)
                ' xvec is declared As Object, so each X is boxed and converted back with CDbl at
                ' each Footing_Sx call.
                ReDim xvec(0 To NOPANEL + BinaryResources.GetInt(0) - 1)
                ReDim VRes(0 To NOPANEL + BinaryResources.GetInt(0) - 1)

                'INITIALIZE COORDINATES

                Largezza = Span / NOPANEL
                ' Points step Largezza = Span / NOPANEL along alfa_bottom_footing shifted by the
                ' GetDouble(12) resource angle. The steps start from an offset of Span divided by
                ' GetDouble(11) before the reference point. With Span 6 and NOPANEL 4, consecutive
                ' points are 1.5 apart.
                For i = BinaryResources.GetInt(1) To NOPANEL
                    elven(i) = wallBottomDeflectionYaxis + (-Span / BinaryResources.GetDouble(11) + Largezza * i) * Sin(alfa_bottom_footing + BinaryResources.GetDouble(12))
                    xvec(i) = wallBottomDeflectionXaxis + (-Span / BinaryResources.GetDouble(11) + Largezza * i) * Cos(alfa_bottom_footing + BinaryResources.GetDouble(12))
                Next i
                Dim k, l As Integer

                Dim sumSwall As Double
                Dim sumStot As Double

                ' For each node l, the PressureAu results at all NOPANEL points are summed into
                ' sumSwall. The sum is divided by NOPANEL plus a resource offset to give SxU(l).
                For l = BinaryResources.GetInt(1) To ProfileData.NodeCount()
                    sumSwall = BinaryResources.GetDouble(8)
                    sumStot = BinaryResources.GetDouble(8)

                    For k = BinaryResources.GetInt(1) To NOPANEL

                        Footing_Sx(FOOTING, s, SOIL, CDbl(xvec(k)), elven(k), ProfileData.RES.EL(l), VRes(k), CInt(stresszbottom), SOIL_EXCAVATION, ProfileData.PressureAu(l), alfa_bottom_footing, compatibilityPercentage, isBottomBearingLoad, WALL, SLAB, ProfileData)

                        ' Non-bottom footings get the same clamp as the per-node path. Bottom
                        ' footings get the opposite one, Min where the other uses Max, so each
                        ' flag keeps a fixed side per stresszbottom value.
                        If (ISBOTTOMFOOTING = False) Then
                            If stresszbottom = BinaryResources.GetDouble(9) Then VRes(k) = Max(VRes(k), BinaryResources.GetDouble(8))
                            If stresszbottom = BinaryResources.GetDouble(3) Then VRes(k) = Min(VRes(k), BinaryResources.GetDouble(8))
                        End If

                        If ISBOTTOMFOOTING = True Then
                            'Max and min of this load
                            If stresszbottom = BinaryResources.GetDouble(9) Then VRes(k) = Min(VRes(k), BinaryResources.GetDouble(8))
                            If stresszbottom = BinaryResources.GetDouble(3) Then VRes(k) = Max(VRes(k), BinaryResources.GetDouble(8))
                        End If

                        sumSwall += VRes(k)
                    Next k
                    SxU(l) = sumSwall / (NOPANEL + BinaryResources.GetInt(0))
                    ' When PressureAv differs, the PressureAu average is discarded and SxU(l)
                    ' becomes the PressureAv average, reusing VRes slot by slot. SxD(l) then
                    ' copies SxU(l), so both arrays always match in this path.
                    If ProfileData.PressureAu(l) <> ProfileData.PressureAv(l) Then
                        SxU(l) = BinaryResources.GetDouble(8)
                        sumStot = BinaryResources.GetDouble(8)
                        For k = BinaryResources.GetInt(1) To NOPANEL
                            Footing_Sx(FOOTING, s, SOIL, CDbl(xvec(k)), elven(k), ProfileData.RES.EL(l), VRes(k), CInt(stresszbottom), SOIL_EXCAVATION, ProfileData.PressureAv(l), alfa_bottom_footing, compatibilityPercentage, isBottomBearingLoad, WALL, SLAB, ProfileData)

                            If (ISBOTTOMFOOTING = False) Then
                                If stresszbottom = BinaryResources.GetDouble(9) Then VRes(k) = Max(VRes(k), BinaryResources.GetDouble(8))
                                If stresszbottom = BinaryResources.GetDouble(3) Then VRes(k) = Min(VRes(k), BinaryResources.GetDouble(8))
                            End If

                            If ISBOTTOMFOOTING = True Then
                                'Max and min of this load
                                If stresszbottom = BinaryResources.GetDouble(9) Then VRes(k) = Min(VRes(k), BinaryResources.GetDouble(8))
                                If stresszbottom = BinaryResources.GetDouble(3) Then VRes(k) = Max(VRes(k), BinaryResources.GetDouble(8))
                            End If

                            sumStot += VRes(k)
                        Next k
                        SxU(l) = sumStot / (NOPANEL + BinaryResources.GetInt(0))
                    End If

                    SxD(l) = SxU(l)

                Next l

                ' Unlike the per-node path, the last node is reset in both arrays and the first
                ' node is left as computed.
                SxU(ProfileData.NodeCount()) = BinaryResources.GetDouble(8) : SxD(ProfileData.NodeCount()) = BinaryResources.GetDouble(8)

            End If

            '-----------
            'FINAL ON LOADCASE COMBINATION
            '----------
            For j As Integer = BinaryResources.GetInt(1) To ProfileData.NodeCount()
                ' Masks results by spring activity in stage s. One stresszbottom value consults
                ' ActiveSpringsA/B, the other PassiveSpringsA/B. The A set gates SxU and the B set
                ' gates SxD. A stresszbottom matching neither value leaves both unmasked.
                If stresszbottom = BinaryResources.GetDouble(9) Then
                    If ProfileData.ActiveSpringsA(j).IsActive(s) = False Then
                        SxU(j) = BinaryResources.GetDouble(8)
                    End If
                    If ProfileData.ActiveSpringsB(j).IsActive(s) = False Then
                        SxD(j) = BinaryResources.GetDouble(8)
                    End If
                End If

                If stresszbottom = BinaryResources.GetDouble(3) Then
                    If ProfileData.PassiveSpringsA(j).IsActive(s) = False Then
                        SxU(j) = BinaryResources.GetDouble(8)
                    End If
                    If ProfileData.PassiveSpringsB(j).IsActive(s) = False Then
                        SxD(j) = BinaryResources.GetDouble(8)
                    End If
                End If

                ' NaN results are detected by their string form and reset to the GetDouble(8)
                ' value before they are summed. Infinite values are not caught by this test.
                sst = SxU(j).ToString
                If sst = "NaN" Then
                    SxU(j) = BinaryResources.GetDouble(8)
                End If
                sst = SxD(j).ToString
                If sst = "NaN" Then
                    SxD(j) = BinaryResources.GetDouble(8)
                End If
                'SUM
                ProfileData.SurchargeK(j, s) += SxU(j)
                ' Uses +=, so contributions accumulate. Calling again for the same footing and
                ' stage adds the same amounts a second time.
                ProfileData.SurchargeL(j, s) += SxD(j)
            Next

            ' Written once per call, after all nodes, and only if some Footing_Sx call left
            ' isBottomBearingLoad True and a logger was supplied.
            If isBottomBearingLoad = True Then
                sst = "//FOOTING: " + FOOTING.Name + "//"
                sst += "//INTERNAL BFLC (R0 Results): 'In the Vertical Direction there is compatibility of displacement, i.e. the increment of horizontal stress equals the entity of vertical settlement of the wall based on elastic equation' "
                sst += "-> Therefore the horizontal pressure applied by the footing to the excavated wall at the bottom is evaluated as s: "
                sst += "-> BFLC (R0 Results) (+) for: point <-> MIN BEARING HEAD LOAD curve"
                sst += "-> BFLC (R0 Results) (-) for: point <-> MAX BEARING HEAD LOAD curve //"
                If LOGGER IsNot Nothing Then LOGGER.WriteMSG(sst)
            End If
#End If

        End Sub


        ''' <summary>
        ''' Returns through vert_sett the footing-induced stress at the given point for the stage
        ''' picked by s. The stress is scaled by stresszbottom and compatibilityPercentage, and a
        ''' shear term is added for pile-free footings. Every computing branch reaches the FINO
        ''' label, which floors the stress before scaling. Point loads, distributed rectangles and
        ''' the rotated-copy case each choose their own formula.
        ''' </summary>
        Public Shared Sub Footing_Sx(ByRef FOOTING As FootingModule.Footing, ByVal s As Integer, ByRef SOIL As StageListHelpers.StageSettings, ByVal XProfilefooting As Double, ByVal YProfilefooting As Double, ByVal ZElevationToCalculateAt As Double, ByRef vert_sett As Double, ByVal stresszbottom As Integer, ByRef SOIL_EXCAVATION As WallAnalysis.RetainingWall,
                                ByRef QM As Double, ByRef alfa_bottom_footing As Double, ByVal compatibilityPercentage As Double, ByRef ISBOTTOMFOOTING As Boolean, ByRef WALL As SummaryTableBuilder.DesignSection, ByRef SLAB As CountryLookup.ProjectModel, Optional ByVal ProfileData As WallAnalysis.WallSolver = Nothing)
            Dim sigmaVnf As Double = BinaryResources.GetDouble(8)
            Dim Y_surface_local As Double

            'get index of footing load
            Dim LoadIndex As Integer = Min(FOOTING.IsActive.GetUpperBound(BinaryResources.GetInt(1)), s)

            ' A point above the footing base keeps the initial sigmaVnf. The shear term after FINO
            ' can still add to vert_sett.
            If ZElevationToCalculateAt > FOOTING.BaseElevation Then
                sigmaVnf = BinaryResources.GetDouble(8)
            Else
                Dim footX As Double
                ' footX is the footing's position projected onto the design section's local X
                ' axis. It comes from ProfileData when supplied, otherwise from the first wall's
                ' settings, and is used only for surface elevation lookups.
                If ProfileData IsNot Nothing Then
                    footX = FOOTING.GetProjectedXCoordinateToDSlocalXaxis(ProfileData)
                Else
                    footX = FOOTING.GetProjectedXCoordinateToDSlocalXaxis(WALL.Walls(BinaryResources.GetInt(1)).Settings)
                End If

                If FOOTING.TreatAsPointLoad(LoadIndex) = True Then

                    ' Cases 1, 3 and 4 jump straight to FINO. Case 0 and any unlisted value fall
                    ' through to the surface/embedded choice below. Only cases 0 and 1 multiply
                    ' compatibilityPercentage by SOIL.mElasticLoads, and that scaling persists
                    ' into the final product.
                    Select Case FOOTING.ElasticityEquation
                        Case 0
                            compatibilityPercentage *= SOIL.mElasticLoads

                        Case 1
                            compatibilityPercentage *= SOIL.mElasticLoads
                            sigmaVnf = Point_Load_Boussinesq_Sx_3D(FOOTING.Pressures(LoadIndex), FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, QM, alfa_bottom_footing)
                            GoTo FINO

                        ' Cases 3 and 4 share a setup. The effective wall height is the lower of
                        ' WallTopActive and the higher of the left surface's last point and the
                        ' right surface's first point. WallBottomActive is then subtracted. The
                        ' profile point is transformed with the angle converted back from
                        ' alfa_bottom_footing.
                        Case 3
                            Dim TOTAL_WALL_HEIGHT As Double = SOIL.WallTopActive
                            TOTAL_WALL_HEIGHT = Min(Max(SOIL.LeftSurface(SOIL.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, SOIL.RightSurface(BinaryResources.GetInt(1)).Y), TOTAL_WALL_HEIGHT)

                            Dim TOTAL_HEIGHT_WALL_PRESSURE As Double = TOTAL_WALL_HEIGHT - SOIL.WallBottomActive

                            Dim Qf As Vertex = FOOTING.GetTransformedCoordinates(XProfilefooting, YProfilefooting, (alfa_bottom_footing * BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(10))

                            If (alfa_bottom_footing <> BinaryResources.GetDouble(8)) Then
                                sigmaVnf = CDbl(Point_Load_Sx_3D_DB33(FOOTING.Pressures(LoadIndex), Qf.X, Qf.Y, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, TOTAL_HEIGHT_WALL_PRESSURE, BinaryResources.GetDouble(8)))
                            Else
                                sigmaVnf = CDbl(Point_Load_Sx_3D_DB33(FOOTING.Pressures(LoadIndex), Qf.X, Qf.Y, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, TOTAL_HEIGHT_WALL_PRESSURE, alfa_bottom_footing))
                            End If
                            GoTo FINO

                        Case 4
                            Dim TOTAL_WALL_HEIGHT As Double = SOIL.WallTopActive
                            TOTAL_WALL_HEIGHT = Min(Max(SOIL.LeftSurface(SOIL.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y, SOIL.RightSurface(BinaryResources.GetInt(1)).Y), TOTAL_WALL_HEIGHT)
                            Dim TOTAL_HEIGHT_WALL_PRESSURE As Double = TOTAL_WALL_HEIGHT - SOIL.WallBottomActive

                            Dim Qf As Vertex = FOOTING.GetTransformedCoordinates(XProfilefooting, YProfilefooting, (alfa_bottom_footing * BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(10))

                            If (alfa_bottom_footing <> BinaryResources.GetDouble(8)) Then
                                sigmaVnf = Point_Load_Sx_3D_AREMA(FOOTING.Pressures(LoadIndex), Qf.X, Qf.Y, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, TOTAL_HEIGHT_WALL_PRESSURE, BinaryResources.GetDouble(8))
                            Else
                                sigmaVnf = Point_Load_Sx_3D_AREMA(FOOTING.Pressures(LoadIndex), Qf.X, Qf.Y, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, TOTAL_HEIGHT_WALL_PRESSURE, alfa_bottom_footing)
                            End If
                            GoTo FINO
                    End Select

                    ' A surface footing uses Boussinesq at its center. An embedded footing
                    ' compares its base with the ground surface at footX. A base above the surface
                    ' resets sigmaVnf, a base on it uses Boussinesq, and a base below it uses
                    ' Mindlin with the surface elevation as reference.
                    If FOOTING.IsSurface = True Then
                        sigmaVnf = Point_Load_Boussinesq_Sx_3D(FOOTING.Pressures(LoadIndex), FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, QM, alfa_bottom_footing)
                        GoTo FINO
                    Else
                        Y_surface_local = SurfaceCalculations.Y_Surface(s, footX, SOIL, SOIL_EXCAVATION, SLAB, BinaryResources.GetInt(1) <> 0)
                        If FOOTING.BaseElevation > Y_surface_local Then
                            'end calculation
                            sigmaVnf = BinaryResources.GetDouble(8)
                            GoTo FINO
                        ElseIf FOOTING.BaseElevation = Y_surface_local Then
                            'calculate as a point load
                            sigmaVnf = Point_Load_Boussinesq_Sx_3D(FOOTING.Pressures(LoadIndex), FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, QM, alfa_bottom_footing)
                            GoTo FINO
                        ElseIf FOOTING.BaseElevation < Y_surface_local Then
                            'apply the Mindlin solution
                            sigmaVnf = Point_Load_Mindlin_Sx_3D(FOOTING.Pressures(LoadIndex), Y_surface_local, FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, QM, alfa_bottom_footing)
                            GoTo FINO
                        End If
                    End If
                End If

                ' For distributed footings, the rounded absolute cosine between THETA in radians
                ' and alfa_bottom_footing picks the method. A match with GetDouble(9) evaluates
                ' the rectangle at the profile point; a match with GetDouble(8) evaluates a
                ' rotated copy. Any other value falls back to IntegrateFootingLoad.
                If FOOTING.TreatAsPointLoad(LoadIndex) = False Then
                    'Not point load => normal calculation

                    If (Math.Abs((Math.Round(Cos(GeometryHelpers.ToRadians(FOOTING.THETA) - alfa_bottom_footing), BinaryResources.GetInt(2))))) = BinaryResources.GetDouble(9) Then
                        ' An embedded footing is evaluated only when its base is not above the
                        ' ground surface at footX. Any exception from qX_Footing_Rect_AtXYZ yields
                        ' the GetDouble(8) value instead of propagating.
                        If FOOTING.IsSurface = True Then
                            Try
                                sigmaVnf = FOOTING.qX_Footing_Rect_AtXYZ(LoadIndex, XProfilefooting, YProfilefooting, ZElevationToCalculateAt)
                            Catch ex As Exception
                                sigmaVnf = BinaryResources.GetDouble(8)
                            End Try
                        Else
                            Y_surface_local = SurfaceCalculations.Y_Surface(s, footX, SOIL, SOIL_EXCAVATION, SLAB, BinaryResources.GetInt(1) <> 0)
                            If FOOTING.BaseElevation > Y_surface_local Then
                                'end calculation
                                sigmaVnf = BinaryResources.GetDouble(8)
                            Else

                                Try
                                    sigmaVnf = FOOTING.qX_Footing_Rect_AtXYZ(LoadIndex, XProfilefooting, YProfilefooting, ZElevationToCalculateAt)
                                Catch ex As Exception
                                    sigmaVnf = BinaryResources.GetDouble(8)
                                End Try
                            End If
                        End If
                    ElseIf (Math.Abs((Math.Round(Cos(GeometryHelpers.ToRadians(FOOTING.THETA) - alfa_bottom_footing), BinaryResources.GetInt(2))))) = BinaryResources.GetDouble(8) Then
                        'transforms into a strip load along the rotated direction
                        Dim VERTVECTOR As Double = (alfa_bottom_footing * BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(10)
                        ' The copy takes the footing's data, then its center is re-expressed in a
                        ' frame placed at the profile point and rotated by VERTVECTOR. Its THETA
                        ' grows by the same angle, and it is evaluated at fixed resource
                        ' coordinates. FOOTING itself is left unchanged.
                        Dim rotatedFooting As New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
                        FOOTING.Copy(rotatedFooting, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                        Dim LocX() As Double
                        Dim LocY() As Double
                        ReDim LocX(0 To BinaryResources.GetInt(0) - 1)
                        ReDim LocY(0 To BinaryResources.GetInt(0) - 1)
                        LocX(BinaryResources.GetInt(1)) = FOOTING.CenterX
                        LocY(BinaryResources.GetInt(1)) = FOOTING.CenterY
                        GeometryHelpers.TransformCoordinatesXref(LocX, LocY, XProfilefooting, YProfilefooting, VERTVECTOR, BinaryResources.GetInt(0) <> 0)
                        'new coordinates of the footing
                        rotatedFooting.CenterX = LocX(BinaryResources.GetInt(1))
                        rotatedFooting.CenterY = LocY(BinaryResources.GetInt(1))
                        rotatedFooting.THETA += VERTVECTOR
                        If FOOTING.IsSurface = True Then
                            Try
                                sigmaVnf = rotatedFooting.qX_Footing_Rect_AtXYZ(LoadIndex, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), ZElevationToCalculateAt)
                            Catch ex As Exception
                                sigmaVnf = BinaryResources.GetDouble(8)
                            End Try
                        Else
                            Dim LocX2() As Double
                            Dim LocY2() As Double
                            ReDim LocX2(0 To BinaryResources.GetInt(0) - 1)
                            ReDim LocY2(0 To BinaryResources.GetInt(0) - 1)
                            LocX2(BinaryResources.GetInt(1)) = FOOTING.CenterX
                            LocY2(BinaryResources.GetInt(1)) = FOOTING.CenterY
                            ' A second transform of the original center, with the other flag
                            ' value, supplies only the X for the surface elevation lookup.
                            ' rotatedFooting is still the object evaluated.
                            GeometryHelpers.TransformCoordinatesXref(LocX2, LocY2, XProfilefooting, YProfilefooting, VERTVECTOR, BinaryResources.GetInt(1) <> 0)
                            Y_surface_local = SurfaceCalculations.Y_Surface(s, LocX2(BinaryResources.GetInt(1)), SOIL, SOIL_EXCAVATION, SLAB, BinaryResources.GetInt(1) <> 0)
                            If FOOTING.BaseElevation > Y_surface_local Then
                                'end calculation
                                sigmaVnf = BinaryResources.GetDouble(8)
                            Else
                                Try
                                    sigmaVnf = rotatedFooting.qX_Footing_Rect_AtXYZ(LoadIndex, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), ZElevationToCalculateAt)
                                Catch ex As Exception
                                    sigmaVnf = BinaryResources.GetDouble(8)
                                End Try
                            End If
                        End If
                    Else
                        ' Covers every other orientation. ISBOTTOMFOOTING is handed on by
                        ' reference, which is how the caller's isBottomBearingLoad can change.
                        ' Exceptions here are not caught.
                        sigmaVnf = IntegrateFootingLoad(FOOTING, s, SOIL, SOIL_EXCAVATION, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, QM, alfa_bottom_footing, ISBOTTOMFOOTING, SLAB)
                    End If
                End If
            End If

FINO:
            ' Floors sigmaVnf at the GetDouble(8) value, then scales it. For example, sigmaVnf 12
            ' with compatibilityPercentage 0.5 gives vert_sett = 6 × stresszbottom.
            ' compatibilityPercentage may already include the mElasticLoads factor.
            sigmaVnf = Max(sigmaVnf, BinaryResources.GetDouble(8))

            vert_sett = sigmaVnf * stresszbottom * compatibilityPercentage

            ' Applies only to footings without piles whose ShearX or ShearY passes the comparison
            ' with the GetDouble(8) value. Shear components are projected with the cosine and sine
            ' of THETA and scaled by compatibilityPercentage. zProfile is the surface elevation at
            ' the profile X, raised to the footing base if lower.
            If FOOTING.Piles.Count = 0 AndAlso (If(FOOTING.ShearX(LoadIndex) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(FOOTING.ShearY(LoadIndex) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then
                Dim Vnx, Vny As Double
                Dim thetaRad As Double = GeometryHelpers.ToRadians(FOOTING.THETA)
                Vnx = FOOTING.ShearX(LoadIndex) * compatibilityPercentage * Cos(thetaRad)
                Vny = FOOTING.ShearY(LoadIndex) * compatibilityPercentage * Sin(thetaRad)
                Dim zProfile As Double = SurfaceCalculations.Y_SurfaceGeneral(s, XProfilefooting, WALL, SLAB)
                zProfile = Max(zProfile, FOOTING.BaseElevation)
                Dim SzBuzzLoad As Double = Point_Load_Mindlin_Sx_3D_HorLoadXY(Vnx, Vny, zProfile, FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, ZElevationToCalculateAt, QM, alfa_bottom_footing)
                ' Added as a magnitude, so this term is independent of the stresszbottom
                ' multiplier applied above.
                vert_sett = vert_sett + Abs(SzBuzzLoad)
            End If

        End Sub

        ''' <summary>
        ''' Computes through vert_sett the stress at (XProfilefooting, YProfilefooting, Z) from the
        ''' footing's load in the stage picked by s, multiplied by gamma. At the base elevation it
        ''' applies the uniform contact pressure inside the footing outline. Below the base it uses
        ''' point-load formulas or IntegrateFootingLoad_SZ. All branches meet at FINO, which caps
        ''' the value at the contact pressure.
        ''' </summary>
        Public Shared Sub Footing_Sz(ByRef FOOTING As FootingModule.Footing, ByRef s As Integer, ByRef SOIL As StageListHelpers.StageSettings, ByRef XProfilefooting As Double, ByRef YProfilefooting As Double, ByRef Z As Double, ByRef vert_sett As Double, ByRef SOIL_EXCAVATION As WallAnalysis.RetainingWall,
                                ByRef QM As Double, ByRef loadAngle As Double, ByRef SLAB As CountryLookup.ProjectModel)
#If UNITAMPEREDIFETTI = 0 Then


            Dim Qf_local() As Double
            Dim XqfFooting As Double()
            Dim qqfFooting As Double()
            Dim sigmaVnf As Double = BinaryResources.GetDouble(8)
            Dim Y_surface_local As Double
            Dim gamma As Double = BinaryResources.GetDouble(9)

            Dim LoadIndex As Integer = Min(FOOTING.IsActive.GetUpperBound(BinaryResources.GetInt(1)), s)

            ' gamma starts from the GetDouble(9) resource value. When SoilCode_Use is on, it is
            ' replaced by the F_LP factor of the selected soil code column and case.
            If SOIL.SoilCode_Use = True Then gamma = SoilCodeDefaults.Columns(SOIL.SoilCode_Index).Cases(SOIL.SoilCode_Case).F_LP

            If (If(Not (XProfilefooting <= FOOTING.CenterX + FOOTING.BaseWidthX / BinaryResources.GetDouble(11)), 1, 0) = BinaryResources.GetInt(1) And If(Not (XProfilefooting >= FOOTING.CenterX - FOOTING.BaseWidthX / BinaryResources.GetDouble(11)), 1, 0) = BinaryResources.GetInt(1)) AndAlso Z > FOOTING.BaseElevation Then
                sigmaVnf = BinaryResources.GetDouble(8)
            Else
                ' Elevations are compared after rounding to GetInt(3) decimals, so a point within
                ' that tolerance of the base is treated as lying on the contact plane.
                If Round(FOOTING.BaseElevation, BinaryResources.GetInt(3)) = Round(Z, BinaryResources.GetInt(3)) Then

                    ' The four corners are filled in order around a rectangle centered on
                    ' CenterX/CenterY with sides BaseWidthX and BaseWidthY. That order is what the
                    ' closed-path intersection below expects.
                    ReDim XqfFooting(0 To BinaryResources.GetInt(15) - 1)
                    ReDim qqfFooting(0 To BinaryResources.GetInt(15) - 1)
                    XqfFooting(BinaryResources.GetInt(1)) = FOOTING.CenterX - FOOTING.BaseWidthX / BinaryResources.GetDouble(11) : qqfFooting(BinaryResources.GetInt(1)) = FOOTING.CenterY - FOOTING.BaseWidthY / BinaryResources.GetDouble(11)
                    XqfFooting(BinaryResources.GetInt(0)) = XqfFooting(BinaryResources.GetInt(1)) + FOOTING.BaseWidthX : qqfFooting(BinaryResources.GetInt(0)) = qqfFooting(BinaryResources.GetInt(1))
                    XqfFooting(BinaryResources.GetInt(3)) = XqfFooting(BinaryResources.GetInt(0)) : qqfFooting(BinaryResources.GetInt(3)) = FOOTING.CenterY + FOOTING.BaseWidthY / BinaryResources.GetDouble(11)
                    XqfFooting(BinaryResources.GetInt(2)) = XqfFooting(BinaryResources.GetInt(1)) : qqfFooting(BinaryResources.GetInt(2)) = qqfFooting(BinaryResources.GetInt(3))

                    If FOOTING.THETA <> BinaryResources.GetDouble(8) Then 'rotate the footing corners around the footing center
                        ' THETA is converted with the same GetDouble(10)/GetDouble(90) ratio used
                        ' for alfa_bottom_footing, and the corners rotate about the footing
                        ' center.
                        GeometryHelpers.Rotate_CoordinatesMult(XqfFooting, qqfFooting, FOOTING.CenterX, FOOTING.CenterY, (FOOTING.THETA * BinaryResources.GetDouble(10)) / BinaryResources.GetDouble(90))
                    End If
                    ' Intersects the outline with the vertical line at XProfilefooting, and
                    ' Qf_local receives the crossing Y values. The first and last crossings bound
                    ' the test on YProfilefooting. If no crossing is found, the result is the
                    ' GetDouble(8) value.
                    If GeometryHelpers.Inter_ClosedPath_MultiYatX(XqfFooting, qqfFooting, Qf_local, XProfilefooting, If(YProfilefooting = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) = True Then
                        If If(Not (YProfilefooting <= Max(Qf_local(BinaryResources.GetInt(1)), Qf_local(Qf_local.GetUpperBound(BinaryResources.GetInt(1))))), 1, 0) = BinaryResources.GetInt(1) And If(Not (YProfilefooting >= Min(Qf_local(BinaryResources.GetInt(1)), Qf_local(Qf_local.GetUpperBound(BinaryResources.GetInt(1))))), 1, 0) = BinaryResources.GetInt(1) Then
                            ' Uniform contact pressure equals load over base area; a load of 200
                            ' on a 2 by 2 base gives 50.
                            sigmaVnf = FOOTING.Pressures(LoadIndex) / (FOOTING.BaseWidthX * FOOTING.BaseWidthY)
                        Else
                            sigmaVnf = BinaryResources.GetDouble(8)
                        End If
                    Else
                        sigmaVnf = BinaryResources.GetDouble(8)
                    End If
                Else
                    If Z > FOOTING.BaseElevation Then
                        'end calculation
                        sigmaVnf = BinaryResources.GetDouble(8)
                    Else
                        ' Point loads follow the same three-way rule as Footing_Sx, using the
                        ' surface at the footing center. A base above the surface resets sigmaVnf,
                        ' a base on it uses Boussinesq, and a base below uses Mindlin.
                        If FOOTING.TreatAsPointLoad(LoadIndex) = True Then
                            Select Case FOOTING.IsSurface
                                Case True
                                    sigmaVnf = Point_Load_Boussinesq_Sz_3D(FOOTING.Pressures(LoadIndex), FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, Z, QM, loadAngle)
                                    GoTo FINO
                                Case False
                                    Y_surface_local = SurfaceCalculations.Y_Surface(LoadIndex, FOOTING.CenterX, SOIL, SOIL_EXCAVATION, SLAB, BinaryResources.GetInt(1) <> 0)
                                    If FOOTING.BaseElevation > Y_surface_local Then
                                        'end calculation
                                        sigmaVnf = BinaryResources.GetDouble(8)
                                        GoTo FINO
                                    ElseIf FOOTING.BaseElevation = Y_surface_local Then
                                        'calculate as a point load
                                        sigmaVnf = Point_Load_Boussinesq_Sz_3D(FOOTING.Pressures(LoadIndex), FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, Z, QM, loadAngle)
                                        GoTo FINO
                                    ElseIf FOOTING.BaseElevation < Y_surface_local Then
                                        'apply the Mindlin solution
                                        sigmaVnf = Point_Load_Mindlin_Sz_3D(FOOTING.Pressures(LoadIndex), Y_surface_local, FOOTING.CenterX, FOOTING.CenterY, FOOTING.BaseElevation, XProfilefooting, YProfilefooting, Z, QM, loadAngle)
                                        GoTo FINO
                                    End If

                            End Select
                        End If

                        ' Distributed footings are integrated by IntegrateFootingLoad_SZ for the
                        ' clamped LoadIndex.
                        If FOOTING.TreatAsPointLoad(LoadIndex) = False Then
                            'Not point load => normal calculation
                            sigmaVnf = IntegrateFootingLoad_SZ(FOOTING, LoadIndex, SOIL, SOIL_EXCAVATION, XProfilefooting, YProfilefooting, Z, QM, loadAngle, SLAB)
                        End If

                    End If

                End If
            End If

FINO:
            ' Caps the result at the average contact pressure, so no branch exceeds load over base
            ' area before the gamma factor. A zero base area makes the cap infinite, or NaN when
            ' the load is also zero.
            sigmaVnf = Min(sigmaVnf, FOOTING.Pressures(LoadIndex) / (FOOTING.BaseWidthX * FOOTING.BaseWidthY))
            vert_sett = sigmaVnf * gamma
#End If

        End Sub

#End Region

    End Class
End Module
