' Computes the lateral (Sx) and vertical (Sz) soil stress that buildings, footings, line loads and
' strip loads produce at a 3D point for a staged wall section. Calculate_SX3D_AtPoint adds the
' separate load terms. The footing term passes through three routines: Calc_SX3D_Footings_AtPoint
' gets a load factor for each active footing, Calc_SX3D_Footing_AtPoint filters footings by side,
' and Footing_Sx chooses a point-load formula, a rectangular-footing solution or numerical
' integration. Footing_Sz and Footing_Sz_AtCenter give the matching vertical stress, which is
' capped by or scaled from the average base pressure. Footing_Sx, Footing_Sz and
' Footing_Sz_AtCenter limit the stage index to the footing's stored stage arrays before they read
' pressures or shears.
Imports DeepExLink

Partial Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary> Calculates the lateral stress (Sx) at the specified point [x,y,z] in Global Coordinates</summary>
        ''' <param name="StageIndex">   The ordinal stage analyzed </param>
        ''' <param name="AdjElasticity"> All adjacent buildings</param>
        ''' <param name="Footings">     All footings within the list </param>
        ''' <param name="SectLines">    All line loads within the list</param>
        ''' <param name="SectStrips">   All strip loads within the list</param> 
        ''' <param name="X">            Global Coordinate X</param> 
        ''' <param name="Y">            Global Coordinate Y</param> 
        ''' <param name="Z">            Global Coordinate Z</param> 
        ''' <returns>Lateral Stress (Sx) at the specified coordinates.</returns>
        Public Shared Function Calculate_SX3D_AtPoint(ByRef StageIndex As Integer, ByRef AdjElasticity As List(Of BuildingModel.Building), ByRef Footings As List(Of FootingModule.Footing),
                                       ByRef SectLines As List(Of LineLoads.LineLoad), ByRef SectStrips As List(Of SurchargeCalculations.Surcharge),
                                       ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef Poisson As Double, ByRef TC As StageListHelpers.StageSettings,
                                       ByRef Solver As WallAnalysis.WallSolver, ByRef Section As SummaryTableBuilder.DesignSection, ByVal Side As Integer,
                                       ByRef Theta As Double, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef LoadCase As Integer,
                                       ByRef SoilCaseFootingIndex As Integer, ByRef CoordfromQ As Boolean, ByRef EBottomFixXS As Double,
                                       ByRef StripOption As Boolean, ByRef SectActivated As Boolean,
                                       ByRef Project3D As CountryLookup.ProjectModel,
                                       Optional ByVal h_add As Integer = 0) As Double

            'NOTE:      Only one layer is considered

            Dim FS As Double = CodeSet.Cases(BinaryResources.GetInt(1)).F_LV
            ' Each load term starts at zero, and each Try block below sets one term on its own, so
            ' a failure in one source does not stop the others from being summed.
            Dim Sx_Bd As Double = 0.0F      'Lateral earth pressure due to Load on Buildings    
            Dim Sx_FD As Double = 0.0F      'Lateral earth pressure due to Load on Footings
            Dim Sx_LL As Double = 0.0F      'Lateral earth pressure due to Line Load
            Dim Sx_SL As Double = 0.0F      'Lateral earth pressure due to Strip Load
            ' Nothing assigns the hydrostatic term after this line, yet it is still part of the
            ' final sum.
            Dim Sx_WaterHydrostatic As Double = 0.0
            ' FP is the F_LP value of the code case chosen by BinaryResources.GetInt(1). It is
            ' handed to the building routine, while the line-load and strip-load routines receive
            ' the whole case object.
            Dim FP As Double = CodeSet.Cases(BinaryResources.GetInt(1)).F_LP
            ' InVar carries the stage's mElasticLoads multiplier into the line-load routine.
            ' Footing_Sx reads TC.mElasticLoads directly for some of its point-load equations.
            Dim InVar As Double = TC.mElasticLoads
            ' strTemp goes ByRef through the footing sum into
            ' FootingLoadFactors.LoadFactor_Footing as its section string. It is not read again in
            ' this method.
            Dim strTemp As String

            'Influence of buildings
            '----------------------------
            Try
                ' Adjacent buildings are evaluated with the same point, stage, section, side and
                ' angle as the other sources, plus a flag built from BinaryResources.GetInt(1).
                Sx_Bd = BuildingModel.Calculate_SX_BuildingFootings_AtPoint(StageIndex, AdjElasticity, X, Y, Z, Poisson, TC, Solver, Section, Side, Theta, FP, BinaryResources.GetInt(1) <> 0, Project3D)
            Catch ex As Exception
                ' If any exception occurs, the building term falls back to the
                ' BinaryResources.GetDouble(8) value. The same fallback is used for each source
                ' below.
                Sx_Bd = BinaryResources.GetDouble(8)
            End Try

            Try
                ' The footing sum runs over every footing in the list. The load-case, soil-case
                ' and coordinate options passed here only change each footing's load factor.
                Sx_FD = CDbl(Calc_SX3D_Footings_AtPoint(StageIndex, Footings, TC, X, Y, Z, Side, Theta, Solver, Poisson, LoadCase, Section, CodeSet, SoilCaseFootingIndex, strTemp, CoordfromQ, EBottomFixXS, SectActivated, Project3D))
            Catch ex As Exception
                Sx_FD = BinaryResources.GetDouble(8)
            End Try

            'Stresses due to Line Loads
            Try
                ' Line loads receive the full code case and the elastic-load multiplier, not the
                ' FP factor used for buildings.
                Sx_LL = Calculate_SH_LineLoads_AtPoint(StageIndex, SectLines, X, Y, Z, Poisson, TC, Solver, Section, Side, CodeSet.Cases(BinaryResources.GetInt(1)), InVar, Project3D)
            Catch ex As Exception
                Sx_LL = BinaryResources.GetDouble(8)
            End Try

            'Stresses due to Strip Loads
            Try
                ' Strip loads are the only source that gets StripOption and the optional h_add,
                ' which defaults to 0.
                Sx_SL = Calculate_SH_StripLoads_AtPoint(StageIndex, SectStrips, X, Y, Z, Poisson, TC, Solver, Section, StripOption, CodeSet.Cases(BinaryResources.GetInt(1)), Project3D, h_add)
            Catch ex As Exception
                Sx_SL = BinaryResources.GetDouble(8)
            End Try

            ' The seepage term is fixed at the BinaryResources.GetDouble(8) value and does not
            ' depend on the point.
            Dim Sx_WaterSeepage As Double = BinaryResources.GetDouble(8)

            'Add all contributions
            Calculate_SX3D_AtPoint = Sx_Bd + Sx_FD + Sx_LL + Sx_SL + Sx_WaterSeepage + Sx_WaterHydrostatic

        End Function

        ''' <summary>Calculates the lateral stress (Sx) of a single footing at the specified 3D point [x,y,z]</summary>
        ''' <param name="StageIndex">               The ordinal stage analyzed</param>
        ''' <param name="Ftg">                      The footing</param>
        ''' <param name="X">                        Global Coordinate X</param>
        ''' <param name="Y">                        Global Coordinate Y</param>
        ''' <param name="Z">                        Global Coordinate Z</param>
        ''' <param name="Side">                     -1 considers only footings beyond X, otherwise side selector</param>
        ''' <param name="LoadFactor">               Load factor applied to the footing</param>
        Public Shared Function Calc_SX3D_Footing_AtPoint(ByRef StageIndex As Integer, ByRef Ftg As FootingModule.Footing, ByRef TC As StageListHelpers.StageSettings,
                                                         ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByVal Side As Integer,
                                                         ByRef Theta As Double, ByRef Solver As WallAnalysis.WallSolver, ByRef Poisson As Double, ByVal LoadFactor As Double,
                                                         ByRef SectActivated As Boolean, ByRef Section As SummaryTableBuilder.DesignSection, ByRef Project3D As CountryLookup.ProjectModel)

            ' Sx_FD stays zero when the footing is inactive at StageIndex or is filtered out by
            ' Side, so the caller adds nothing for it.
            Dim Sx_FD As Double = 0.0F
            ' val is turned into the integer Factor argument of Footing_Sx by CInt, which rounds
            ' to the nearest integer and rounds halves to the even neighbour.
            Dim val As Double = BinaryResources.GetDouble(9)
            Dim ActiveLoad As Boolean = True

            'Only process footing if active
            If Ftg.IsActive(StageIndex) = True Then
                ' Side -1 keeps only footings whose CenterX is greater than X. A Side equal to
                ' BinaryResources.GetInt(0) keeps only those with CenterX less than X. Any other
                ' Side keeps all footings. Example: with X = 4 and CenterX = 6, Side -1 keeps the
                ' footing and the other selector drops it.
                Select Case Side
                    Case -1
                        If X >= Ftg.CenterX Then
                            ActiveLoad = False
                        End If
                    Case BinaryResources.GetInt(0)
                        If X <= Ftg.CenterX Then
                            ActiveLoad = False
                        End If
                End Select

                If ActiveLoad = True Then
                    ' Footing_Sx writes its result into Sx_FD by reference; the load factor from
                    ' the caller is passed on unchanged.
                    Footing_Sx(Ftg, StageIndex, TC, X, Y, Z, Sx_FD, CInt(val), Solver, Poisson, Theta, LoadFactor, SectActivated, Section, Project3D)
                End If
            End If
            Calc_SX3D_Footing_AtPoint = Sx_FD
        End Function

        ''' <summary>Calculates the lateral stress (Sx) of all footings at the specified 3D point [x,y,z]</summary>
        ''' <param name="StageIndex">               The ordinal stage analyzed</param>
        ''' <param name="Footings">                 All footings within the list</param>
        ''' <param name="X">                        Global Coordinate X</param>
        ''' <param name="Y">                        Global Coordinate Y</param>
        ''' <param name="Z">                        Global Coordinate Z</param>
        Public Shared Function Calc_SX3D_Footings_AtPoint(ByRef StageIndex As Integer, ByRef Footings As List(Of FootingModule.Footing), ByRef TC As StageListHelpers.StageSettings,
                                                        ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByVal Side As Integer,
                                                        ByRef Theta As Double, ByRef Solver As WallAnalysis.WallSolver, ByRef Poisson As Double, ByVal LoadCase As Integer,
                                                        ByRef Section As SummaryTableBuilder.DesignSection, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet,
                                                        ByRef SoilCaseFootingIndex As Integer,
                                                        ByRef sectstring As String,
                                                        ByRef CoordfromQ As Boolean,
                                                        ByRef EBottomFixXS As Double,
                                                        ByRef SectActivated As Boolean,
                                                        ByRef Project3D As CountryLookup.ProjectModel)
            Dim Sx_Sum As Double = 0.0F
            Dim Sx_FD As Double = 0.0F
            ' One Try covers the whole loop. An exception from any footing ends the loop, and the
            ' sum of the footings already processed is returned.
            Try
                'Sum all footings
                '--------------------------------------------------------
                For c As Integer = BinaryResources.GetInt(1) To Footings.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    ' The term is reset for each footing, so a footing that is inactive at this
                    ' stage adds only the reset value.
                    Sx_FD = BinaryResources.GetDouble(8)

                    ' The default factor is replaced whenever the footing is active, which is the
                    ' only case in which it is used.
                    Dim TopPressureFactor As Double = BinaryResources.GetDouble(9)
                    If Footings(c).IsActive(StageIndex) = True Then
                        ' The footing center is moved into the solver's frame using the solver's X
                        ' and Y coordinates and the angle from Solver.RES.ntf converted by
                        ' GeometryHelpers.DEG. Only the X of the result is used, as the last
                        ' argument of the load-factor call.
                        Dim CenterCoord As SlabReinforcement.SlabPoint = Footings(c).ReturnTransformedCenterCoord(Solver.XCoordinate(), Solver.YCoordinate(), GeometryHelpers.DEG(Solver.RES.ntf), StageIndex)

                        ' The factor depends on the footing's position c in the list as well as on
                        ' the section, code set, soil case, load case and coordinate options.
                        ' Reordering the list can therefore change the results.
                        TopPressureFactor = FootingLoadFactors.LoadFactor_Footing(StageIndex, Footings(c), c, Section, TC, CodeSet, SoilCaseFootingIndex, sectstring, LoadCase, CoordfromQ, EBottomFixXS, CenterCoord.X)
                        Sx_FD = CDbl(Calc_SX3D_Footing_AtPoint(StageIndex, Footings(c), TC, X, Y, Z, Side, Theta, Solver, Poisson, TopPressureFactor, SectActivated, Section, Project3D))
                    End If
                    ' The total is the plain sum of the per-footing terms, which are already
                    ' clamped and scaled inside Footing_Sx.
                    Sx_Sum = Sx_Sum + Sx_FD
                Next
            Catch ex As Exception

            End Try
            Calc_SX3D_Footings_AtPoint = Sx_Sum
        End Function

        ''' <summary>Calculates "Sx" at or below a footing elevation. Distribution Options : Boussinesq, Mindlin or integration over the footing</summary> 
        ''' <param name="Ftg">                      The footing considered for earth pressure assessment</param>
        ''' <param name="StageIndex">               The ordinal stage to be considered</param>
        ''' <param name="X">                        Global Coordinate X</param>
        ''' <param name="Y">                        Global Coordinate Y</param>
        ''' <param name="Z">                        Global Coordinate Z</param>
        ''' <param name="Sx_FD">                    Resulting lateral stress</param>
        ''' <param name="Poisson">                  Poisson ratio</param>
        ''' <param name="Theta">                    Angle of the section in radians</param>
        ''' <param name="LoadFactor">               Load factor applied to the footing</param>
        Public Shared Sub Footing_Sx(ByRef Ftg As FootingModule.Footing, ByVal StageIndex As Integer, ByRef TC As StageListHelpers.StageSettings,
                                     ByVal X As Double, ByVal Y As Double, ByVal Z As Double, ByRef Sx_FD As Double,
                                     ByVal Factor As Integer, ByRef Solver As WallAnalysis.WallSolver,
                                     ByRef Poisson As Double, ByRef Theta As Double, ByVal LoadFactor As Double, ByRef SectActivated As Boolean,
                                     ByRef Section As SummaryTableBuilder.DesignSection, ByRef Project3D As CountryLookup.ProjectModel)
            ' Sx keeps this starting value for points above the footing base. Those points still
            ' reach the horizontal-shear block after SkipAllOtherCalculations.
            Dim Sx As Double = BinaryResources.GetDouble(8)
            Dim YValueAtFootingCenter As Double

            ' IA limits StageIndex to the last stage stored for the footing, so a later stage
            ' reuses that stage's pressures, shears and point-load flag.
            Dim IA As Integer = Math.Min(Ftg.IsActive.GetUpperBound(BinaryResources.GetInt(1)), StageIndex)

            If Z > Ftg.BaseElevation Then
                Sx = BinaryResources.GetDouble(8)
            Else
                ' This is the footing bottom center projected onto the section's local x axis. The
                ' buried-load branches use it to look up the ground surface above the footing.
                Dim FootingBottomCenterTruncatedToXaxis As Double = Ftg.GetProjectedXCoordinateToDSlocalXaxis(Solver)

                If Ftg.TreatAsPointLoad(IA) = True Then
                    ' ElasticityEquation 0 scales LoadFactor by TC.mElasticLoads and then chooses
                    ' between the surface and buried formulas. Equation 1 scales it and always
                    ' uses Boussinesq. Equations 3 and 4 use their own formulas and jump straight
                    ' to the final scaling. Any other value leaves LoadFactor unscaled and goes to
                    ' the surface or buried choice.
                    Select Case Ftg.ElasticityEquation
                        Case 0
                            LoadFactor = LoadFactor * TC.mElasticLoads
                        Case 1
                            LoadFactor = LoadFactor * TC.mElasticLoads
                            GoTo PointLoadBoussinesq
                        Case 3
                            'Base top of used surface
                            Dim ZTopSurface As Double = Solver.Top()
                            ' The reference top is the lower of the solver's top and the no-wall
                            ' ground surface at the solver's X coordinate.
                            ZTopSurface = Math.Min(SurfaceCalculations.Y_SurfaceNoWalls(Solver.XCoordinate(), TC), ZTopSurface)

                            ' Q_Pressure is the height from the stage's active wall bottom up to
                            ' that top. Example: a top at 10 and WallBottomActive at 4 give 6.
                            Dim Q_Pressure As Double = ZTopSurface - TC.WallBottomActive
                            ' The footing center is expressed relative to (X, Y) by turning Theta
                            ' through the ratio BinaryResources.GetDouble(90) /
                            ' BinaryResources.GetDouble(10). RotateFooting in the rectangular
                            ' branch uses the same scaling.
                            Dim FootingRotated As Vertex = Ftg.GetTransformedCoordinates(X, Y, Theta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10))

                            ' The else branch runs only when Theta equals the
                            ' BinaryResources.GetDouble(8) value, so both branches pass the same
                            ' angle. The section rotation reaches the formula only through
                            ' FootingRotated.
                            If Theta <> BinaryResources.GetDouble(8) Then
                                Sx = CDbl(Point_Load_Sx_3D_DB33(Ftg.Pressures(IA), FootingRotated.x, FootingRotated.y, Ftg.BaseElevation, X, Y, Z, Q_Pressure, BinaryResources.GetDouble(8)))
                            Else
                                Sx = CDbl(Point_Load_Sx_3D_DB33(Ftg.Pressures(IA), FootingRotated.x, FootingRotated.y, Ftg.BaseElevation, X, Y, Z, Q_Pressure, Theta))
                            End If
                            GoTo SkipAllOtherCalculations
                        Case 4
                            Dim ztop As Double = Solver.Top()
                            ztop = Math.Min(SurfaceCalculations.Y_SurfaceNoWalls(Solver.XCoordinate(), TC), ztop)
                            ' ztopAREM is the same height above the active wall bottom that case 3
                            ' computes, passed to the AREMA formula.
                            Dim ztopAREM As Double = ztop - TC.WallBottomActive

                            Dim FootingRotated As Vertex = Ftg.GetTransformedCoordinates(X, Y, Theta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10))

                            If Theta <> BinaryResources.GetDouble(8) Then
                                Sx = Point_Load_Sx_3D_AREMA(Ftg.Pressures(IA), FootingRotated.x, FootingRotated.y, Ftg.BaseElevation, X, Y, Z, ztopAREM, BinaryResources.GetDouble(8))
                            Else
                                Sx = Point_Load_Sx_3D_AREMA(Ftg.Pressures(IA), FootingRotated.x, FootingRotated.y, Ftg.BaseElevation, X, Y, Z, ztopAREM, Theta)
                            End If
                            GoTo SkipAllOtherCalculations
                    End Select

                    ' Buried footings go to the surface comparison below. Surface footings fall
                    ' through to the Boussinesq label.
                    If Ftg.IsSurface = False Then GoTo PointLoadBelowSurface
PointLoadBoussinesq:
                    ' The Boussinesq formula uses the footing center and base elevation as the
                    ' load point, and the stage pressure as the load.
                    Sx = Point_Load_Boussinesq_Sx_3D(Ftg.Pressures(IA), Ftg.CenterX, Ftg.CenterY, Ftg.BaseElevation, X, Y, Z, Poisson, Theta)
                    GoTo SkipAllOtherCalculations
' For a buried point load, the ground surface at the projected footing center decides the formula.
' A base above the surface gives nothing, a base at the surface uses Boussinesq, and a base below
' it uses Mindlin.
PointLoadBelowSurface:
                    'Surface level at the footing center
                    YValueAtFootingCenter = SurfaceCalculations.Y_SurfaceNoWalls(StageIndex, FootingBottomCenterTruncatedToXaxis, TC)

                    ' Exact floating-point comparisons are used here, so a base a tiny distance
                    ' from the surface takes the Mindlin or the skip path.
                    If Ftg.BaseElevation > YValueAtFootingCenter Then
                        Sx = BinaryResources.GetDouble(8)
                        GoTo SkipAllOtherCalculations
                    End If

                    If Ftg.BaseElevation = YValueAtFootingCenter Then
                        Sx = Point_Load_Boussinesq_Sx_3D(Ftg.Pressures(IA), Ftg.CenterX, Ftg.CenterY, Ftg.BaseElevation, X, Y, Z, Poisson, Theta)
                        GoTo SkipAllOtherCalculations
                    End If

                    If Ftg.BaseElevation < YValueAtFootingCenter Then
                        ' The surface elevation is passed as SurfaceZ. Example: a base at 8 under
                        ' a surface at 10 gives Mindlin a load depth of 2.
                        Sx = Point_Load_Mindlin_Sx_3D(Ftg.Pressures(IA), YValueAtFootingCenter, Ftg.CenterX, Ftg.CenterY, Ftg.BaseElevation, X, Y, Z, Poisson, Theta)
                        GoTo SkipAllOtherCalculations
                    End If

                End If

                If Ftg.TreatAsPointLoad(IA) = False Then
                    ' The path is chosen by the absolute cosine of the angle between the footing
                    ' orientation and the section angle, rounded to BinaryResources.GetInt(2)
                    ' decimals. Rounding lets orientations that are nearly aligned match the two
                    ' exact cases instead of falling to integration.
                    Select Case Math.Abs(Math.Round(Math.Cos(GeometryHelpers.ToRadians(Ftg.THETA) - Theta), BinaryResources.GetInt(2)))
                        Case BinaryResources.GetDouble(9)
                            ' For aligned footings the rectangular solution is queried directly at
                            ' (X, Y, Z). Any exception in it gives the
                            ' BinaryResources.GetDouble(8) value.
                            If Ftg.IsSurface = True Then
                                Try
                                    Sx = Ftg.qX_Footing_Rect_AtXYZ(IA, X, Y, Z)
                                Catch e2 As Exception
                                    Sx = BinaryResources.GetDouble(8)
                                End Try
                            Else
                                'Skip the footing when its base lies above the surface at the footing center
                                YValueAtFootingCenter = SurfaceCalculations.Y_SurfaceNoWalls(StageIndex, FootingBottomCenterTruncatedToXaxis, TC)
                                ' A buried footing whose base lies above the surface at its
                                ' projected center contributes nothing.
                                If Ftg.BaseElevation > YValueAtFootingCenter Then
                                    Sx = BinaryResources.GetDouble(8)
                                Else
                                    Try
                                        Sx = Ftg.qX_Footing_Rect_AtXYZ(IA, X, Y, Z)
                                    Catch e2 As Exception
                                        Sx = BinaryResources.GetDouble(8)
                                    End Try
                                End If
                            End If
                        ' For the other exact orientation, the rectangular solution is evaluated
                        ' on a rotated copy of the footing instead of the footing itself.
                        Case BinaryResources.GetDouble(8)
                            Dim RotateFooting As Double
                            RotateFooting = (Theta * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10))
                            Dim PTemp As New FootingModule.Footing(BinaryResources.GetInt(1) <> 0)
                            ' All changes below are made to PTemp, so the caller's footing keeps
                            ' its own center and THETA.
                            Ftg.Copy(PTemp, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0)
                            ' The footing center is stored in these arrays so that the array-based
                            ' transform in GeometryHelpers can be reused.
                            Dim XCoords(BinaryResources.GetInt(0) - 1) As Double
                            Dim YCoords(BinaryResources.GetInt(0) - 1) As Double
                            XCoords(BinaryResources.GetInt(1)) = Ftg.CenterX
                            YCoords(BinaryResources.GetInt(1)) = Ftg.CenterY
                            ' The center is transformed about (X, Y) by RotateFooting. The second
                            ' transform at XCoords2 differs only in its final flag, and its result
                            ' is used only for the surface lookup.
                            GeometryHelpers.TransformCoordinatesXref(XCoords, YCoords, X, Y, RotateFooting, BinaryResources.GetInt(0) <> 0)
                            PTemp.CenterX = XCoords(BinaryResources.GetInt(1))
                            PTemp.CenterY = YCoords(BinaryResources.GetInt(1))
                            ' The copy's orientation is advanced by the same rotation, so its
                            ' rectangle turns together with its center.
                            PTemp.THETA += RotateFooting

                            If Ftg.IsSurface = True Then
                                Try
                                    ' The rotated copy is queried at the
                                    ' BinaryResources.GetDouble(8) reference coordinates and the
                                    ' real depth Z.
                                    Sx = PTemp.qX_Footing_Rect_AtXYZ(IA, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Z)
                                Catch e2 As Exception
                                    Sx = BinaryResources.GetDouble(8)
                                End Try
                            Else
                                Dim XCoords2(BinaryResources.GetInt(0) - 1) As Double
                                Dim YCoords2(BinaryResources.GetInt(0) - 1) As Double
                                XCoords2(BinaryResources.GetInt(1)) = Ftg.CenterX
                                YCoords2(BinaryResources.GetInt(1)) = Ftg.CenterY
                                GeometryHelpers.TransformCoordinatesXref(XCoords2, YCoords2, X, Y, RotateFooting, BinaryResources.GetInt(1) <> 0)

                                'Skip the footing when its base lies above the surface at the footing center
                                YValueAtFootingCenter = SurfaceCalculations.Y_SurfaceNoWalls(StageIndex, XCoords2(BinaryResources.GetInt(1)), TC)
                                ' As with aligned footings, a buried base above the local surface
                                ' is skipped. Here the surface is taken at the transformed center.
                                If Ftg.BaseElevation > YValueAtFootingCenter Then
                                    Sx = BinaryResources.GetDouble(8)
                                Else
                                    Try
                                        Sx = PTemp.qX_Footing_Rect_AtXYZ(IA, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), Z)
                                    Catch e2 As Exception
                                        Sx = BinaryResources.GetDouble(8)
                                    End Try
                                End If
                            End If
                        Case Else
                            ' Any other orientation integrates the original footing's load at the
                            ' real point, with section activation and the project model passed
                            ' through.
                            Sx = IntegrateFootingLoad(Ftg, StageIndex, TC, Solver, X, Y, Z, Poisson, Theta, SectActivated, Project3D)
                    End Select
                End If
            End If

' Every distribution path meets here, including points above the base, so clamping, scaling and
' the shear term always run.
SkipAllOtherCalculations:
            ' The distribution result is bounded below by the BinaryResources.GetDouble(8) value
            ' before scaling.
            Sx = Math.Max(Sx, BinaryResources.GetDouble(8))
            ' Example: Sx = 5, Factor = 2 and LoadFactor = 1.5 give 15. For equations 0 and 1,
            ' LoadFactor already includes TC.mElasticLoads.
            Sx_FD = Sx * Factor * LoadFactor

            'Horizontal loads of the footing
            If Ftg.Piles.Count = 0 AndAlso (If(Ftg.ShearX(IA) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) Or If(Ftg.ShearY(IA) = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) Then
                Dim rad As Double = GeometryHelpers.ToRadians(Ftg.THETA)
                ' The X shear is projected by the cosine of the footing angle and the Y shear by
                ' its sine, each multiplied by LoadFactor but not by Factor.
                Dim FootingLoadX As Double = (Ftg.ShearX(IA) * LoadFactor * Math.Cos(rad))
                Dim FootingLoadY As Double = (Ftg.ShearY(IA) * LoadFactor * Math.Sin(rad))
                ' The horizontal load is applied at the higher of the general ground surface at X
                ' and the footing base.
                Dim Z_ArbitraryCoordinate As Double = SurfaceCalculations.Y_SurfaceGeneral(StageIndex, X, Section, CountryLookup.Project3D)
                Z_ArbitraryCoordinate = Math.Max(Z_ArbitraryCoordinate, Ftg.BaseElevation)
                Dim FootingSurfaceLoadAsLine As Double = Point_Load_Mindlin_Sx_3D_HorLoadXY(FootingLoadX, FootingLoadY, Z_ArbitraryCoordinate,
                                                                                            Ftg.CenterX, Ftg.CenterY, Ftg.BaseElevation,
                                                                                            X, Y, Z, Poisson, Theta)
                ' The absolute value is added, so the horizontal term can only increase the
                ' footing's lateral stress.
                Sx_FD = Sx_FD + Math.Abs(FootingSurfaceLoadAsLine)
            End If

        End Sub

        ''' <summary>Calculates "Sz" at or below a footing elevation. Distribution Options : Boussinesq, Mindlin or integration over the footing</summary> 
        ''' <param name="Ftg">                      The footing considered for earth pressure assessment</param>
        ''' <param name="StageIndex">               The ordinal stage to be considered</param>
        ''' <param name="X">                        Global Coordinate X</param>
        ''' <param name="Y">                        Global Coordinate Y</param>
        ''' <param name="Z">                        Global Coordinate Z</param>
        ''' <param name="Sz_FD">                    Resulting vertical stress</param>
        Public Shared Sub Footing_Sz(ByRef Ftg As FootingModule.Footing, ByRef StageIndex As Integer, ByRef TC As StageListHelpers.StageSettings,
                                     ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef Sz_FD As Double,
                                     ByRef Solver As WallAnalysis.WallSolver, ByRef Poisson As Double, ByRef Theta As Double, ByRef Project3D As CountryLookup.ProjectModel)
            ' PolyX receives the Y crossings that Inter_ClosedPath_MultiYatX finds where the
            ' vertical line at X meets the footprint.
            Dim PolyX() As Double = Nothing
            Dim Sz As Double = BinaryResources.GetDouble(8)
            Dim YValueAtFootingCenter As Double
            Dim VZ As Double
            ' The multiplier defaults to the BinaryResources.GetDouble(9) value. When the stage
            ' uses a soil code, it is replaced by that code case's F_LP.
            Dim linethick As Double = BinaryResources.GetDouble(9)
            Dim IA As Integer = Math.Min(Ftg.IsActive.GetUpperBound(BinaryResources.GetInt(1)), StageIndex)

            If TC.SoilCode_Use = True Then linethick = SoilCodeDefaults.Columns(TC.SoilCode_Index).Cases(TC.SoilCode_Case).F_LP

            If (If(Not (X <= Ftg.CenterX + Ftg.BaseWidthX / BinaryResources.GetDouble(11)), 1, 0) = BinaryResources.GetInt(1) And
                If(Not (X >= Ftg.CenterX - Ftg.BaseWidthX / BinaryResources.GetDouble(11)), 1, 0) = BinaryResources.GetInt(1)) AndAlso Z > Ftg.BaseElevation Then
                Sz = BinaryResources.GetDouble(8)
            Else
                'Data is introduced in polygon
                If Math.Round(Ftg.BaseElevation, BinaryResources.GetInt(3)) = Math.Round(Z, BinaryResources.GetInt(3)) Then
                    ' At the base level, compared after rounding both elevations to
                    ' BinaryResources.GetInt(3) digits, the stress comes from a footprint polygon
                    ' instead of a distribution formula.
                    Dim XCoords(BinaryResources.GetInt(15) - 1) As Double
                    Dim YCoords(BinaryResources.GetInt(15) - 1) As Double

                    ' The first corner is offset from the center by BaseWidthX and BaseWidthY each
                    ' divided by the BinaryResources.GetDouble(11) value. The next corner adds the
                    ' full BaseWidthX, and the last two reuse these X and Y values to close the
                    ' rectangle.
                    XCoords(BinaryResources.GetInt(1)) = Ftg.CenterX - Ftg.BaseWidthX / BinaryResources.GetDouble(11)
                    YCoords(BinaryResources.GetInt(1)) = Ftg.CenterY - Ftg.BaseWidthY / BinaryResources.GetDouble(11)

                    XCoords(BinaryResources.GetInt(0)) = XCoords(BinaryResources.GetInt(1)) + Ftg.BaseWidthX
                    YCoords(BinaryResources.GetInt(0)) = YCoords(BinaryResources.GetInt(1))

                    XCoords(BinaryResources.GetInt(3)) = XCoords(BinaryResources.GetInt(0))
                    YCoords(BinaryResources.GetInt(3)) = Ftg.CenterY + Ftg.BaseWidthY / BinaryResources.GetDouble(11)

                    XCoords(BinaryResources.GetInt(2)) = XCoords(BinaryResources.GetInt(1))
                    YCoords(BinaryResources.GetInt(2)) = YCoords(BinaryResources.GetInt(3))

                    'Rotate the footprint by the footing angle about its center
                    If Ftg.THETA <> BinaryResources.GetDouble(8) Then GeometryHelpers.Rotate_CoordinatesMult(XCoords, YCoords, Ftg.CenterX, Ftg.CenterY, Ftg.THETA * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
                    ' When the line at X crosses the footprint, the first and last crossings bound
                    ' the Y test. That test decides between the average base pressure and no
                    ' stress.
                    If GeometryHelpers.Inter_ClosedPath_MultiYatX(XCoords, YCoords, PolyX, X, If(Y = BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1)) = True Then
                        If (If(Not (Y <= Math.Max(PolyX(BinaryResources.GetInt(1)), PolyX(PolyX.GetUpperBound(BinaryResources.GetInt(1))))), 1, 0) = BinaryResources.GetInt(1) And
                            If(Not (Y >= Math.Min(PolyX(BinaryResources.GetInt(1)), PolyX(PolyX.GetUpperBound(BinaryResources.GetInt(1))))), 1, 0) = BinaryResources.GetInt(1)) Then
                            ' The average base pressure is the stage load over the base area.
                            ' Example: 120 on a 2 by 3 base gives 20.
                            Sz = Ftg.Pressures(IA) / (Ftg.BaseWidthX * Ftg.BaseWidthY)
                        Else
                            Sz = BinaryResources.GetDouble(8)
                        End If
                    Else
                        Sz = BinaryResources.GetDouble(8)
                    End If
                ElseIf Z > Ftg.BaseElevation Then
                    ' Points above the base level, away from the footprint test, get no vertical
                    ' stress.
                    Sz = BinaryResources.GetDouble(8)
                Else
                    ' Point loads follow the same surface, Boussinesq and Mindlin choice as
                    ' Footing_Sx. Here the surface is looked up with IA and the unprojected
                    ' CenterX.
                    If Ftg.TreatAsPointLoad(IA) = True Then
                        If Ftg.IsSurface = True Then
                            Sz = Point_Load_Boussinesq_Sz_3D(Ftg.Pressures(IA), Ftg.CenterX, Ftg.CenterY, Ftg.BaseElevation, X, Y, Z, Poisson, Theta)
                            GoTo SkipAllOtherCalculations
                        Else
                            YValueAtFootingCenter = SurfaceCalculations.Y_SurfaceNoWalls(IA, Ftg.CenterX, TC)
                            If Ftg.BaseElevation > YValueAtFootingCenter Then
                                Sz = BinaryResources.GetDouble(8)
                                GoTo SkipAllOtherCalculations
                            End If

                            If Ftg.BaseElevation = YValueAtFootingCenter Then
                                Sz = Point_Load_Boussinesq_Sz_3D(Ftg.Pressures(IA), Ftg.CenterX, Ftg.CenterY, Ftg.BaseElevation, X, Y, Z, Poisson, Theta)
                                GoTo SkipAllOtherCalculations
                            End If

                            If Ftg.BaseElevation < YValueAtFootingCenter Then
                                Sz = Point_Load_Mindlin_Sz_3D(Ftg.Pressures(IA), YValueAtFootingCenter, Ftg.CenterX, Ftg.CenterY, Ftg.BaseElevation, X, Y, Z, Poisson, Theta)
                                GoTo SkipAllOtherCalculations
                            End If
                        End If
                    End If

                    If Ftg.TreatAsPointLoad(IA) = False Then
                        ' Distributed footings integrate the vertical stress over the footing,
                        ' using the limited stage index IA.
                        Sz = IntegrateFootingLoad_SZ(Ftg, IA, TC, Solver, X, Y, Z, Poisson, Theta, Project3D)
                    End If
                End If
            End If
SkipAllOtherCalculations:
            ' VZ is the same average base pressure as the footprint case and acts as an upper
            ' bound for every path.
            VZ = Ftg.Pressures(IA) / (Ftg.BaseWidthX * Ftg.BaseWidthY)              'This procedure assumes the load is uniformly distributed
            ' Example: an integrated Sz of 25 against a VZ of 20 becomes 20, so the vertical
            ' stress never exceeds the average base pressure.
            Sz = Math.Min(Sz, VZ)
            ' The capped stress is scaled by the default multiplier or by the soil code's F_LP.
            Sz_FD = (Sz * linethick)
        End Sub

        ''' <summary>Calculates vertical stress (Sz) for a single footing at the center of the 3D body</summary>
        ''' <param name="Ftg">                      The footing considered for calculation</param>
        ''' <param name="StageIndex">               The ordinal stage to be considered</param>
        ''' <param name="Elevation">                Elevation where the stress is calculated</param>
        ''' <param name="UseBoussinesq">            Defines which of the two distribution formulas is used</param>
        Public Shared Function Footing_Sz_AtCenter(ByRef Ftg As FootingModule.Footing, ByRef StageIndex As Integer, ByRef Elevation As Double, ByRef UseBoussinesq As Boolean) As Double
            Dim Thdef As Double 'depth below the footing base
            Dim NI, QF, pza As Double
            Dim X, Y As Double
            Dim rr As Integer
            ' The same limit as in the other footing routines, with the arguments of Math.Min in
            ' the other order.
            Dim IA As Integer = Math.Min(StageIndex, Ftg.IsActive.GetUpperBound(BinaryResources.GetInt(1)))

            ' Thdef is the depth of the elevation below the footing base. Example: a base at 10
            ' and an elevation of 7 give 3.
            Thdef = (Ftg.BaseElevation - Elevation)

            ' When Thdef is below the BinaryResources.GetDouble(8) value, no branch assigns the
            ' result, so the function returns the Double default of 0.
            If Not (Thdef < BinaryResources.GetDouble(8)) Then
                If Thdef = BinaryResources.GetDouble(8) Then
                    ' Exactly at the base elevation, the result is the average base pressure with
                    ' no coefficient applied.
                    Footing_Sz_AtCenter = (Ftg.Pressures(IA) / (Ftg.BaseWidthX * Ftg.BaseWidthY))
                Else
                    ' rr is set once here. The Boussinesq branch leaves it unchanged, and the
                    ' other branch sets the same value again.
                    rr = BinaryResources.GetInt(0)
                    If UseBoussinesq = True Then
                        'Boussinesq calculations 
                        X = (Ftg.BaseWidthY / Ftg.BaseWidthX)
                        ' X and Y are reused as dimensionless ratios, not coordinates. Example:
                        ' widths BaseWidthX = 2 and BaseWidthY = 4 at Thdef = 3 give X = 2 and Y =
                        ' 1.5.
                        Y = (Thdef / Ftg.BaseWidthX)

                        ' NI is the center influence coefficient, built from the aspect ratio X
                        ' and the relative depth Y through algebraic and arctangent terms.
                        NI = BinaryResources.GetDouble(481) * (BinaryResources.GetDouble(11) * Y * X * (BinaryResources.GetDouble(9) + X ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(93) * Y ^ BinaryResources.GetDouble(11)) /
                            (Math.Sqrt(BinaryResources.GetDouble(9) + X ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(15) * Y ^ BinaryResources.GetDouble(11)) *
                            (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(15) * Y ^ BinaryResources.GetDouble(11)) *
                            (X ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(15) * Y ^ BinaryResources.GetDouble(11))) +
                            Math.Atan(X / (BinaryResources.GetDouble(11) * Y * Math.Sqrt(BinaryResources.GetDouble(9) + X ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(15) * Y ^ BinaryResources.GetDouble(11)))))
                    Else
                        Dim QM As Double = BinaryResources.GetDouble(8)
                        ' The second formula divides both widths by the depth instead. Example:
                        ' BaseWidthY = 4, BaseWidthX = 2 and Thdef = 3 give X = 4/3 and Y = 2/3.
                        X = (Ftg.BaseWidthY / Thdef)
                        Y = (Ftg.BaseWidthX / Thdef)
                        ' pza combines the two squared ratios with a constant term and is reused
                        ' in the square root, in the denominators and in the arctangent.
                        pza = Y ^ BinaryResources.GetDouble(11) + X ^ BinaryResources.GetDouble(11) + BinaryResources.GetDouble(9)
                        QF = (Y * X) ^ BinaryResources.GetDouble(11)
                        ' QM starts at the BinaryResources.GetDouble(8) value. Once QF reaches
                        ' pza, it changes to the BinaryResources.GetDouble(10) value, which is
                        ' then added to the arctangent term of NI.
                        If QF >= pza Then
                            QM = BinaryResources.GetDouble(10)
                            rr = BinaryResources.GetInt(0)
                        End If
                        NI = BinaryResources.GetDouble(482) * (BinaryResources.GetDouble(11) * Y * X * Math.Sqrt(pza) * (pza + BinaryResources.GetDouble(9)) / ((pza + QF) * pza) +
                            Math.Atan(BinaryResources.GetDouble(11) * Y * X * Math.Sqrt(pza) / (pza - rr * QF)) + QM)
                    End If
                    ' The coefficient scales the average base pressure. Example: NI = 0.3 with 120
                    ' on a 2 by 3 base gives 0.3 × 20 = 6.
                    Footing_Sz_AtCenter = (NI * Ftg.Pressures(IA) / (Ftg.BaseWidthX * Ftg.BaseWidthY))
                End If
            End If
        End Function

        ''' <summary>Calculates "Sx" below a point load using Boussinesq</summary> 
        ''' <param name="P">                        The point load</param>
        ''' <param name="LoadX">                    X coordinate of the load</param>
        ''' <param name="LoadY">                    Y coordinate of the load</param>
        ''' <param name="LoadZ">                    Z coordinate of the load</param>
        ''' <param name="X">                        Global Coordinate X</param>
        ''' <param name="Y">                        Global Coordinate Y</param>
        ''' <param name="Z">                        Global Coordinate Z</param>
        ''' <param name="Poisson">                  Poisson ratio</param>
        ''' <param name="Theta">                    Angle of the section in radians</param>
        Public Shared Function Point_Load_Boussinesq_Sx_3D(ByRef P As Double, ByRef LoadX As Double, ByRef LoadY As Double, ByRef LoadZ As Double,
                               ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByVal Poisson As Double, ByRef Theta As Double) As Double
            Dim DeltaX, DeltaY, SpaceZ, R, r1, Beta As Double
            Dim Psi2, Sxx, Syy As Double
            ' The default result is returned for points above the load, and also if an exception
            ' is caught.
            Dim PointLoadSeepageX As Double = BinaryResources.GetDouble(8)

            Try
                ' Absolute offsets make the result the same on either side of the load in X and in
                ' Y.
                DeltaX = Math.Abs(X - LoadX)
                DeltaY = Math.Abs(LoadY - Y)
                ' SpaceZ is the depth of the point below the load. A point above the load makes it
                ' negative and skips the formula.
                SpaceZ = LoadZ - Z

                'ignore points above point load elevation
                If SpaceZ < BinaryResources.GetDouble(8) Then GoTo SkipAccordingToElevation

                ' R is the horizontal distance from the load, and r1 is the straight-line distance
                ' that includes the depth.
                R = Math.Sqrt(DeltaX ^ BinaryResources.GetDouble(11) + DeltaY ^ BinaryResources.GetDouble(11))
                r1 = Math.Sqrt(R ^ BinaryResources.GetDouble(11) + SpaceZ ^ BinaryResources.GetDouble(11))
                ' Sxx and Syy are two stress components built from R, r1, SpaceZ and Poisson. Only
                ' the Syy term is multiplied by the Poisson factor as a whole.
                Sxx = -P * (BinaryResources.GetDouble(399) * R ^ BinaryResources.GetDouble(11) * SpaceZ / r1 ^ BinaryResources.GetDouble(60) +
                    (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) / (r1 * (r1 + SpaceZ))) / BinaryResources.GetDouble(397)
                Syy = -P * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) *
                    (SpaceZ / r1 ^ BinaryResources.GetDouble(43) - BinaryResources.GetDouble(9) / (r1 * (r1 + SpaceZ))) / BinaryResources.GetDouble(397)
                ' Beta is the horizontal direction from the load to the point, measured against
                ' the section angle Theta. When DeltaX is zero, Double division gives Infinity
                ' instead of throwing, and Atan returns its limiting angle.
                Beta = Math.Atan(DeltaY / DeltaX) - Theta
                Psi2 = -Beta + BinaryResources.GetDouble(12)
                ' The two components are combined through the cosines of Beta and Psi2, where Psi2
                ' is Beta mirrored and shifted by the BinaryResources.GetDouble(12) value.
                PointLoadSeepageX = Sxx * Math.Cos(Beta) + Syy * Math.Cos(Psi2)

            Catch exc As Exception
                'Do nothing
            End Try

SkipAccordingToElevation:
            Point_Load_Boussinesq_Sx_3D = PointLoadSeepageX
        End Function

        ''' <summary>Calculates "Sz" below a point load using Boussinesq</summary> 
        ''' <param name="P">                        The point load</param>
        ''' <param name="LoadX">                    X coordinate of the load</param>
        ''' <param name="LoadY">                    Y coordinate of the load</param>
        ''' <param name="LoadZ">                    Z coordinate of the load</param>
        ''' <param name="X">                        Global Coordinate X</param>
        ''' <param name="Y">                        Global Coordinate Y</param>
        ''' <param name="Z">                        Global Coordinate Z</param>
        Public Shared Function Point_Load_Boussinesq_Sz_3D(ByRef P As Double, ByRef LoadX As Double, ByRef LoadY As Double, ByRef LoadZ As Double, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef Poisson As Double, ByRef Theta As Double) As Double
            Dim DeltaX, DeltaY, DeltaZ As Double
            Dim R, R1, PZBouss As Double
            Dim PointLoadSeepageZ As Double = BinaryResources.GetDouble(8)

            ' This routine has no Try block, unlike the Sx version, so any exception reaches the
            ' caller.
            DeltaX = Math.Abs(X - LoadX)
            DeltaY = Math.Abs(LoadY - Y)
            DeltaZ = LoadZ - Z

            ' Points above the load return the default value.
            If DeltaZ < BinaryResources.GetDouble(8) Then GoTo SkipCalculationsAccordingToElevation
            R = Math.Sqrt(DeltaX ^ BinaryResources.GetDouble(11) + DeltaY ^ BinaryResources.GetDouble(11))
            R1 = Math.Sqrt(R ^ BinaryResources.GetDouble(11) + DeltaZ ^ BinaryResources.GetDouble(11))
            ' The guard on R1 skips the formula before R1 is used as a divisor.
            If R1 = BinaryResources.GetDouble(8) Then GoTo SkipCalculationsAccordingToElevation

            ' The vertical stress depends only on the load, the depth below the load and the
            ' distance R1 to the load.
            PZBouss = BinaryResources.GetDouble(43) * P * DeltaZ ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(397) * R1 ^ BinaryResources.GetDouble(60))
            PointLoadSeepageZ = PZBouss

SkipCalculationsAccordingToElevation:
            Point_Load_Boussinesq_Sz_3D = PointLoadSeepageZ
        End Function

        ''' <summary>Calculates "Sx" below a buried point load using Mindlin</summary> 
        ''' <param name="P">                        The point load</param>
        ''' <param name="SurfaceZ">                 Elevation of the ground surface</param>
        ''' <param name="LoadX">                    X coordinate of the load</param>
        ''' <param name="LoadY">                    Y coordinate of the load</param>
        ''' <param name="LoadZ">                    Z coordinate of the load</param>
        ''' <param name="X">                        Global Coordinate X</param>
        ''' <param name="Y">                        Global Coordinate Y</param>
        ''' <param name="Z">                        Global Coordinate Z</param>
        ''' <param name="Poisson">                  Poisson ratio</param>
        ''' <param name="Theta">                    Angle of the section in radians</param>
        ''' <returns>Sx at the indicated location</returns>
        Public Shared Function Point_Load_Mindlin_Sx_3D(ByRef P As Double, ByRef SurfaceZ As Double, ByRef LoadX As Double, ByRef LoadY As Double, ByRef LoadZ As Double,
                                                        ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByVal Poisson As Double, ByRef Theta As Double) As Double
            Dim DeltaX, DeltaY, ZPlus, ZMinus, LoadDepth, R2, R1, Syy As Double
            Dim PointLoadSeepageX As Double = BinaryResources.GetDouble(8)

            Try
                ' Absolute horizontal offsets make the result the same on either side of the load,
                ' as in the Boussinesq version.
                DeltaX = Math.Abs(X - LoadX)
                DeltaY = Math.Abs(LoadY - Y)
                ' LoadDepth is how far the load lies below the ground surface. Example: a surface
                ' at 10 and a load at 8 give 2.
                LoadDepth = SurfaceZ - LoadZ
                ' ZPlus adds the scaled load depth to the point's depth below the load. ZMinus
                ' removes that same amount again, so it equals LoadZ - Z. Example: a load at 8 and
                ' a point at 5 give ZMinus = 3.
                ZPlus = LoadZ - Z + BinaryResources.GetDouble(11) * LoadDepth
                ZMinus = ZPlus - BinaryResources.GetDouble(11) * LoadDepth

                ' A load above the surface, or a ZPlus below the threshold, returns the default
                ' value without evaluating the formula.
                If LoadDepth < BinaryResources.GetDouble(8) Then GoTo SkipAccordingToElevation
                If ZPlus < BinaryResources.GetDouble(8) Then GoTo SkipAccordingToElevation

                Dim R As Double = Math.Sqrt(DeltaX ^ BinaryResources.GetDouble(11) + DeltaY ^ BinaryResources.GetDouble(11))
                ' R2 is measured with ZPlus, which includes the load depth, while R1 uses ZMinus,
                ' the direct vertical offset from the load.
                R2 = Math.Sqrt(R ^ BinaryResources.GetDouble(11) + ZPlus ^ BinaryResources.GetDouble(11))
                R1 = Math.Sqrt(R ^ BinaryResources.GetDouble(11) + ZMinus ^ BinaryResources.GetDouble(11))
                ' From here on ZPlus holds the depth of the point below the surface, as used in the
                ' numerator terms below.
                ZPlus = ZPlus - LoadDepth

                ' Sxx takes its horizontal-offset terms from DeltaX. Syy below uses the same
                ' expression with DeltaY, so the two differ only in that offset.
                Dim Sxx As Double = -(P / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson))) *
                    ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) * (ZPlus - LoadDepth) / R1 ^ BinaryResources.GetDouble(43) -
                    BinaryResources.GetDouble(43) * DeltaX ^ BinaryResources.GetDouble(11) * (ZPlus - LoadDepth) / R1 ^ BinaryResources.GetDouble(60) +
                    (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * Poisson) * (BinaryResources.GetDouble(43) * (ZPlus - LoadDepth) - BinaryResources.GetDouble(15) * Poisson * (ZPlus + LoadDepth)) / R2 ^ BinaryResources.GetDouble(43) -
                    (BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * Poisson) * DeltaX ^ BinaryResources.GetDouble(11) * (ZPlus - LoadDepth) -
                    BinaryResources.GetDouble(92) * LoadDepth * (ZPlus + LoadDepth) * ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) * ZPlus - BinaryResources.GetDouble(11) * Poisson * LoadDepth)) / R2 ^ BinaryResources.GetDouble(60) -
                    BinaryResources.GetDouble(195) * LoadDepth * DeltaX ^ BinaryResources.GetDouble(11) * ZPlus * (ZPlus + LoadDepth) / R2 ^ BinaryResources.GetDouble(94) -
                    BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(9) - Poisson) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) / (R2 * (R2 + ZPlus + LoadDepth)) *
                    (BinaryResources.GetDouble(9) - DeltaX ^ BinaryResources.GetDouble(11) / (R2 * (R2 + ZPlus + LoadDepth)) - DeltaX ^ BinaryResources.GetDouble(11) / R2 ^ BinaryResources.GetDouble(11)))

                Syy = -(P / (BinaryResources.GetDouble(483) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson))) *
                    ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) * (ZPlus - LoadDepth) / R1 ^ BinaryResources.GetDouble(43) -
                    BinaryResources.GetDouble(43) * DeltaY ^ BinaryResources.GetDouble(11) * (ZPlus - LoadDepth) / R1 ^ BinaryResources.GetDouble(60) +
                    (BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * Poisson) * (BinaryResources.GetDouble(43) * (ZPlus - LoadDepth) - BinaryResources.GetDouble(15) * Poisson * (ZPlus + LoadDepth)) / R2 ^ BinaryResources.GetDouble(43) -
                    (BinaryResources.GetDouble(43) * (BinaryResources.GetDouble(43) - BinaryResources.GetDouble(15) * Poisson) * DeltaY ^ BinaryResources.GetDouble(11) * (ZPlus - LoadDepth) -
                    BinaryResources.GetDouble(92) * LoadDepth * (ZPlus + LoadDepth) * ((BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) * ZPlus - BinaryResources.GetDouble(11) * Poisson * LoadDepth)) / R2 ^ BinaryResources.GetDouble(60) -
                    BinaryResources.GetDouble(195) * LoadDepth * DeltaY ^ BinaryResources.GetDouble(11) * ZPlus * (ZPlus + LoadDepth) / R2 ^ BinaryResources.GetDouble(94) -
                    BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(9) - Poisson) * (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Poisson) / (R2 * (R2 + ZPlus + LoadDepth)) *
                    (BinaryResources.GetDouble(9) - DeltaY ^ BinaryResources.GetDouble(11) / (R2 * (R2 + ZPlus + LoadDepth)) - DeltaY ^ BinaryResources.GetDouble(11) / R2 ^ BinaryResources.GetDouble(11)))

                ' The components are combined with the section angle Theta alone. Unlike the
                ' Boussinesq routine, the direction from the load to the point does not enter.
                PointLoadSeepageX = Sxx * Math.Cos(Theta) + Syy * Math.Sin(Theta)
            Catch exc As Exception
                'Do nothing
            End Try

SkipAccordingToElevation:
            Point_Load_Mindlin_Sx_3D = PointLoadSeepageX
        End Function
    End Class
End Module
