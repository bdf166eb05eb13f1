Imports System.Math

Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Returns the vertical stress increase at a 3D point from one footing at a stage, scaled
        ''' by IncrementIfInside. Points above the base get 0. Points level with the base to two
        ''' decimals get the uniform contact pressure when they fall inside the rotated plan
        ''' rectangle. Points below the base use either a single Boussinesq point load or
        ''' IntegrateFootingLoad_SZ3D, chosen by TreatAsPointLoad for the stage. Every result is
        ''' capped at the stage load divided by Area().
        ''' </summary>
        Public Shared Function Footing_Sz3D(ByRef Footing As FootingModule.Footing, ByRef i_Stage As Integer, ByRef Location_x As Double, ByRef Location_y As Double, ByRef Location_z As Double, ByRef SoilEParam As Double, ByRef SoilPoissonRatio As Double, ByRef FoundationsProperties As CountryLookup.ProjectModel, ByRef IncrementIfInside As Double) As Double
            Dim Delta_sx As Double = 0R
            Dim Percent As Double = IncrementIfInside
            ' The stage index is clamped to the last index of IsActive, so later stages reuse the
            ' footing's last entry; an upper bound of 3 with i_Stage 5 gives 3.
            Dim ij As Integer = System.Math.Min(Footing.IsActive.GetUpperBound(0), i_Stage)
            ' This test checks only x, not y; together with the later branch for points above the
            ' base, every point higher than the base ends with 0.
            If Location_x <= Footing.CenterX + Footing.BaseWidthX / 2 And Location_x >= Footing.CenterX - Footing.BaseWidthX / 2 AndAlso Location_z > Footing.BaseElevation Then
                Delta_sx = 0R
            Else
                ' Rounding both values to two decimals lets a point within rounding of the base,
                ' such as 10.004 against 10.001, take the contact-pressure branch.
                If Round(Footing.BaseElevation, 2) = Round(Location_z, 2) Then
                    'Location_z lies on the foundation level
                    'check if located on the footing surface
                    Dim Footpk(14) As Double
                    Dim Footpx(14) As Double
                    ' Indices 0 to 3 hold the plan corners before rotation, in the order
                    ' (minX,minY), (maxX,minY), (maxX,maxY), (minX,maxY), with x in Footpk and y
                    ' in Footpx.
                    Footpk(0) = Footing.CenterX - Footing.BaseWidthX / 2
                    Footpx(0) = Footing.CenterY - Footing.BaseWidthY / 2
                    Footpk(1) = Footpk(0) + Footing.BaseWidthX
                    Footpx(1) = Footpx(0)
                    Footpk(2) = Footpk(1)
                    Footpx(2) = Footing.CenterY + Footing.BaseWidthY / 2
                    Footpk(3) = Footpk(0)
                    Footpx(3) = Footpx(2)
                    ' The corners are rotated about the footing centre by THETA, converted from
                    ' degrees to radians.
                    If Footing.THETA <> 0 Then Call GeometryHelpers.Rotate_CoordinatesMult(Footpk, Footpx, Footing.CenterX, Footing.CenterY, Footing.THETA * Pi / 180)
                    Dim tbe() As Double = Nothing
                    ' tbe receives the y values where the closed outline crosses Location_x. The
                    ' point is inside when its y lies between the first and last of them, and no
                    ' crossing gives 0.
                    If GeometryHelpers.Inter_ClosedPath_MultiYatX(Footpk, Footpx, tbe, Location_x, Location_y <> 0.0R) Then
                        If Location_y <= Max(tbe(0), tbe(tbe.GetUpperBound(0))) And Location_y >= Min(tbe(0), tbe(tbe.GetUpperBound(0))) Then
                            ' Contact pressure is the stage load spread over the full plan area; a
                            ' load of 200 on a 2 by 2.5 base gives 40.
                            Delta_sx = Footing.Pressures(ij) / (Footing.BaseWidthX * Footing.BaseWidthY)
                        Else
                            Delta_sx = 0R
                        End If
                    Else
                        Delta_sx = 0R
                    End If
                ElseIf Location_z > Footing.BaseElevation Then
                    Delta_sx = 0R
                ElseIf Footing.TreatAsPointLoad(ij) Then
                    ' Point-load treatment puts the whole stage load at the footing centre and
                    ' base elevation.
                    Delta_sx = Point_Load_Boussinesq_Sz_3D(Footing.Pressures(ij), Footing.CenterX, Footing.CenterY, Footing.BaseElevation, Location_x, Location_y, Location_z, SoilEParam, SoilPoissonRatio)
                ElseIf Not Footing.TreatAsPointLoad(ij) Then
                    Delta_sx = IntegrateFootingLoad_SZ3D(Footing, ij, Location_x, Location_y, Location_z, SoilEParam, SoilPoissonRatio, FoundationsProperties)
                End If
            End If
            ' The cap applies to every branch, so even the integrated result cannot exceed the
            ' stage load divided by Area().
            Delta_sx = Min(Delta_sx, Footing.Pressures(ij) / Footing.Area())
            ' IncrementIfInside scales the capped value last; 0.5 halves it.
            Return Delta_sx * Percent
        End Function

        ''' <summary>
        ''' Adds the lateral stress from a horizontal point load to the stage's surcharge arrays for
        ''' every wall node. The wall side is decided first, from where the load lies relative to
        ''' the wall line. Each node at or below HorLoadGroundLevelTrough then gets a Mindlin value
        ''' for PressureAu and, when different, for PressureAv. The sign is clipped to that side
        ''' unless CalculateLineLoad is set. Values at nodes whose springs on that side are inactive
        ''' are zeroed before being added to SurchargeK and SurchargeL.
        ''' </summary>
        Public Shared Sub Calculate_HorPointLoad_Sx_Wall(ByRef FootingHorLoadX As Double, ByRef FootingHorLoadY As Double, ByRef HorLoadGroundLevelTrough As Double, ByRef HorLoadGroundLevelTopX As Double, ByRef HorLoadGroundLevelTopY As Double, ByRef EParam As Double, ByVal i_Stage As Integer, ByRef Stage As StageListHelpers.StageSettings, ByRef SurfacePoints As WallAnalysis.WallSolver, ByRef CalculateLineLoad As Boolean, ByRef FramesProperties As SummaryTableBuilder.DesignSection, ByVal modfac As Double)
            'this routine calculates the effects of a footing at a surface location with random x.y given loads P,Ph which is used in the calculation of horizontal surcharge loads on all beam elements  regardless if active or not
            '   but must be /1-nu^2 multiplied to account for incorporated installed walls/footings
            Dim F_Delta_x1(SurfacePoints.NodeCount()) As Double
            Dim F_Delta_x2(SurfacePoints.NodeCount()) As Double
            Dim BoundaryCondition As Double
            ' BoundaryCondition holds one of these two values and is later compared against them
            ' exactly.
            Const left As Double = -1, right As Double = 1 ' the sides, as in MOD_FloodLoads: -1 left, +1 right
            Dim i As Integer
            Dim Delta_sx As Double
            Dim Delta_sx2 As Double
            ' The wall inclination in radians; 10 degrees gives about 0.1745.
            Dim e As Double = FramesProperties.AngleFromY * Pi / 180  'inclined wall angle from vertical
            'check start if start levels are below ground surface
            Dim tpx As Double
            Dim tpy As Double
            Dim mpx As Double
            Dim mpy As Double
            Dim px As Double
            Dim py As Double
            ' Projects the load's top point onto a line through the wall reference point at angle
            ' e plus pi/2, returning the result in tpx and tpy.
            Call GeometryHelpers.FindProjectionPointToLine(SurfacePoints.RES.y, SurfacePoints.RES.x, e + Pi / 2, HorLoadGroundLevelTopX, HorLoadGroundLevelTopY, tpx, tpy)
            mpx = tpx
            mpy = tpy
            px = HorLoadGroundLevelTopX
            py = HorLoadGroundLevelTopY
            ' For an inclined wall, both the projected point and the load point are rotated by -e
            ' about the wall point, so that a plain x comparison decides the side.
            If FramesProperties.AngleFromY <> 0 Then
                Call GeometryHelpers.Rotate_Coordinates(mpx, mpy, SurfacePoints.RES.x, SurfacePoints.RES.y, -e)
                Call GeometryHelpers.Rotate_Coordinates(px, py, SurfacePoints.RES.x, SurfacePoints.RES.y, -e)
            End If
            'x values decrease going right
            If px <= mpx Then
                'wall is on the right of theMX
                BoundaryCondition = right
            Else
                BoundaryCondition = left
            End If


            ' Both arrays are filled for every node from 0 to NodeCount, and nodes above the
            ' trough level keep 0.
            For i = 0 To SurfacePoints.NodeCount()
                'maxima
                Delta_sx = 0R
                Delta_sx2 = 0R
                'calculate Surface surcharge sx on the trough side only if the gonde level is below the top wall so that the soil which is removed cannot hold the surcharge
                If SurfacePoints.RES.EL(i) <= HorLoadGroundLevelTrough Then

                    'consider point load only if the point is located at the point excavation side EXCAVATION SIDE 
                    'GET HOR LOAD SCALED DOWN TO CALCULATION DEPTH
                    Delta_sx = Point_Load_Mindlin_Sx_3D_HorLoadXY(FootingHorLoadX, FootingHorLoadY, HorLoadGroundLevelTrough, HorLoadGroundLevelTopX, HorLoadGroundLevelTopY, EParam, SurfacePoints.RES.x, SurfacePoints.RES.y, SurfacePoints.RES.EL(i), SurfacePoints.PressureAu(i), e)
                    ' The second profile starts as a copy and is recomputed only when the node's
                    ' two pressure values differ.
                    Delta_sx2 = Delta_sx
                    If SurfacePoints.PressureAu(i) <> SurfacePoints.PressureAv(i) Then
                        Delta_sx2 = Point_Load_Mindlin_Sx_3D_HorLoadXY(FootingHorLoadX, FootingHorLoadY, HorLoadGroundLevelTrough, HorLoadGroundLevelTopX, HorLoadGroundLevelTopY, EParam, SurfacePoints.RES.x, SurfacePoints.RES.y, SurfacePoints.RES.EL(i), SurfacePoints.PressureAv(i), e)
                    End If
                    ' Without the line-load flag, only stresses acting toward the chosen side
                    ' survive. On the right, negatives become 0, so -3.2 gives 0; on the left,
                    ' positives become 0.
                    If CalculateLineLoad = False Then
                        If BoundaryCondition = right Then
                            Delta_sx = Max(Delta_sx, 0.0)
                            Delta_sx2 = Max(Delta_sx2, 0.0)
                        Else
                            Delta_sx = Min(Delta_sx, 0.0)
                            Delta_sx2 = Min(Delta_sx2, 0.0)
                        End If
                    End If
                End If
                F_Delta_x1(i) = Delta_sx
                F_Delta_x2(i) = Delta_sx2
            Next i

            ' The first entry of the first profile and the last entry of the second are zeroed
            ' whatever the load.
            F_Delta_x1(0) = 0.0R
            F_Delta_x2(SurfacePoints.NodeCount()) = 0.0R
            For i = 0 To SurfacePoints.NodeCount()
                If BoundaryCondition = right Then
                    ' For a load on the right the active springs are tested, and for the left the
                    ' passive ones; a spring inactive at this stage removes that node's value.
                    If SurfacePoints.ActiveSpringsA(i).IsActive(i_Stage) = False Then F_Delta_x1(i) = 0R
                    If SurfacePoints.ActiveSpringsB(i).IsActive(i_Stage) = False Then F_Delta_x2(i) = 0R
                End If
                If BoundaryCondition = left Then
                    If SurfacePoints.PassiveSpringsA(i).IsActive(i_Stage) = False Then F_Delta_x1(i) = 0R
                    If SurfacePoints.PassiveSpringsB(i).IsActive(i_Stage) = False Then F_Delta_x2(i) = 0R
                End If

                If F_Delta_x1(i).ToString = ErrorToString() Then F_Delta_x1(i) = 0R
                If F_Delta_x2(i).ToString = ErrorToString() Then F_Delta_x2(i) = 0R
                ' += adds to what is already stored for the stage, so several loads processed in
                ' turn accumulate in SurchargeK and SurchargeL.
                SurfacePoints.SurchargeK(i, i_Stage) += F_Delta_x1(i)
                SurfacePoints.SurchargeL(i, i_Stage) += F_Delta_x2(i)
            Next i
        End Sub
        ''' <summary>
        ''' Returns the horizontal stress at (x, y, z) from a footing split into a grid of equal
        ''' cells. Each cell carries its share of the stage load as a point load at the cell centre,
        ''' and the cells are summed with Boussinesq. For footings not at the surface, the ground
        ''' level at the footing centre decides how cells contribute. The sum is returned only when
        ''' its text differs from ErrorToString; otherwise the function falls through to its default
        ''' of 0.
        ''' </summary>
        Public Shared Function IntegrateFootingLoad(ByRef Footing As FootingModule.Footing, ByRef i_Stage As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.RetainingWall, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef EParam As Double, ByRef PoissonRatio As Double, ByRef CalculateLineLoad As Boolean, ByRef FoundationsProperties As CountryLookup.ProjectModel) As Double
            ' The cell count per direction is the larger of BaseWidthX/DepthX and Eccentricity2,
            ' rounded by CInt and kept at least 1; a 3 wide footing with DepthX 0.5 gives 6 cells
            ' of 0.5.
            Dim nFootNx As Integer = CInt(Max(Footing.BaseWidthX / Footing.DepthX, Footing.Eccentricity2))  'the smaller the dx the longer and the more accurate the calculations
            nFootNx = Max(nFootNx, 1)
            Dim nFootNy As Integer = CInt(Max(Footing.BaseWidthY / Footing.DepthY, Footing.Eccentricity2))  'the smaller the dx the longer and the more accurate the calculations
            nFootNy = Max(nFootNy, 1)
            Dim i As Integer
            Dim j As Integer
            Dim tDelta_sx As Double
            Dim tY_Surface As Double
            Dim dx As Double = Footing.BaseWidthX / nFootNx
            Dim dy As Double = Footing.BaseWidthY / nFootNy
            Dim Darea As Double = dx * dy
            Dim ij As Double
            ' The stage index is clamped to the last IsActive index, kept as Double, and converted
            ' back with CInt when indexing Pressures.
            ij = Min(CDbl(Footing.IsActive.GetUpperBound(0)), i_Stage)
            Dim Ps As Double
            ' Each cell load is the stage load times the cell's area fraction; with 6 by 4 cells,
            ' every cell carries 1/24 of the load.
            Ps = Footing.Pressures(CInt(ij)) * Darea / (Footing.BaseWidthX * Footing.BaseWidthY)
            Dim minix As Double
            Dim miniy As Double
            Dim DeltaSXArray(nFootNx - 1, nFootNy - 1) As Double
            For i = 0 To nFootNx - 1
                For j = 0 To nFootNy - 1
                    ' Cell centres: with CenterX 5, width 3 and dx 0.5, cell 0 sits at 3.75 and
                    ' cell 5 at 6.25.
                    minix = Footing.CenterX - Footing.BaseWidthX / 2 + dx * i + 0.5 * dx
                    miniy = Footing.CenterY - Footing.BaseWidthY / 2 + dy * j + 0.5 * dy
                    If Footing.THETA * Pi / 180 + PoissonRatio <> 0 Then
                        Call GeometryHelpers.Rotate_Coordinates(minix, miniy, Footing.CenterX, Footing.CenterY, Footing.THETA * Pi / 180 + PoissonRatio)
                    End If
                    If Footing.IsSurface Then
                        tDelta_sx += Point_Load_Boussinesq_Sx_3D(Ps, minix, miniy, Footing.BaseElevation, x, y, z, EParam, PoissonRatio)
                    Else
                        ' The surface level is taken at the footing centre, so every cell of the
                        ' footing uses the same comparison.
                        tY_Surface = SurfaceCalculations.Y_Surface(CInt(i_Stage), Footing.CenterX, Stage, Wall, FoundationsProperties, False)
                        If Footing.BaseElevation > tY_Surface Then
                            tDelta_sx = 0.0
                        ElseIf Footing.BaseElevation = tY_Surface Then
                            tDelta_sx += Point_Load_Boussinesq_Sx_3D(Ps, minix, miniy, Footing.BaseElevation, x, y, z, EParam,
                                PoissonRatio)
                        ElseIf Footing.BaseElevation < tY_Surface Then
                            ' Below the surface, each cell's value is kept in DeltaSXArray as well
                            ' as added to the sum.
                            DeltaSXArray(i, j) = Point_Load_Boussinesq_Sx_3D(Ps, minix, miniy, Footing.BaseElevation, x, y, z, EParam,
                                PoissonRatio)
                            'must be calculated considering a uniformly distributed load
                            tDelta_sx += DeltaSXArray(i, j)
                        End If
                    End If

                Next j
            Next i
            If tDelta_sx.ToString <> ErrorToString Then Return tDelta_sx
        End Function
        ''' <summary>
        ''' Returns the vertical stress at (x, y, z) from a footing. A point exactly at the base
        ''' elevation gets the uniform contact pressure when it is inside the rotated plan
        ''' rectangle, and 0 otherwise. Other points sum per-cell point loads: Boussinesq for
        ''' surface footings or a base level with the ground, and Mindlin for a base below it. The
        ''' stage index is used directly, so it must be a valid index of Pressures.
        ''' </summary>
        Public Shared Function IntegrateFootingLoad_SZ(ByRef Footing As FootingModule.Footing, ByRef i_Stage As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef Wall As WallAnalysis.RetainingWall, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef EParam As Double, ByRef PoissonRatio As Double, ByRef FoundationsProperties As CountryLookup.ProjectModel) As Double
            Dim nFootNx As Integer = CInt(Max(Footing.BaseWidthX / Footing.DepthX, Footing.Eccentricity2))  'the smaller the dx the longer and the more accurate the calculations
            nFootNx = Max(nFootNx, 1)
            Dim nFootNy As Integer = CInt(Max(Footing.BaseWidthY / Footing.DepthY, Footing.Eccentricity2))  'the smaller the dx the longer and the more accurate the calculations
            nFootNy = Max(nFootNy, 1)
            Dim i As Integer
            Dim j As Integer
            Dim tDelta_sx As Double
            Dim tY_Surface As Double
            Dim dx As Double = Footing.BaseWidthX / nFootNx
            Dim dy As Double = Footing.BaseWidthY / nFootNy
            Dim Darea As Double = dx * dy
            Dim Ps As Double
            Ps = Footing.Pressures(CInt(i_Stage)) * Darea / (Footing.BaseWidthX * Footing.BaseWidthY)
            Dim minix As Double
            Dim miniy As Double
            Dim tpk() As Double
            Dim tpx() As Double
            Dim tbe() As Double
            ' Exact equality here, unlike the two-decimal rounding in Footing_Sz3D, so a point a
            ' tiny amount off the base goes to the grid integration.
            If z = Footing.BaseElevation Then
                'check calculations with theoritical method presented by Fadum Poulos
                ReDim tpk(14)
                ReDim tpx(14)
                tpk(0) = Footing.CenterX - Footing.BaseWidthX / 2
                tpx(0) = Footing.CenterY - Footing.BaseWidthY / 2
                tpk(1) = tpk(0) + Footing.BaseWidthX
                tpx(1) = tpx(0)
                tpk(2) = tpk(1)
                tpx(2) = Footing.CenterY + Footing.BaseWidthY / 2
                tpk(3) = tpk(0)
                tpx(3) = tpx(2)
                If Footing.THETA <> 0 Then Call GeometryHelpers.Rotate_CoordinatesMult(tpk, tpx, Footing.CenterX, Footing.CenterY, Footing.THETA * Pi / 180)
                If GeometryHelpers.Inter_ClosedPath_MultiYatX(tpk, tpx, tbe, x, y <> 0.0) Then
                    If y <= Max(tbe(0), tbe(tbe.GetUpperBound(0))) And y >= Min(tbe(0), tbe(tbe.GetUpperBound(0))) Then
                        tDelta_sx = Footing.Pressures(CInt(i_Stage)) / (Footing.BaseWidthX * Footing.BaseWidthY)
                    Else
                        tDelta_sx = 0R
                    End If
                Else
                    tDelta_sx = 0R
                End If
            Else
                For i = 0 To nFootNx - 1
                    For j = 0 To nFootNy - 1
                        minix = Footing.CenterX - Footing.BaseWidthX / 2 + dx * i + 0.5 * dx
                        miniy = Footing.CenterY - Footing.BaseWidthY / 2 + dy * j + 0.5 * dy
                        If Footing.THETA * Pi / 180 + PoissonRatio <> 0 Then
                            Call GeometryHelpers.Rotate_Coordinates(minix, miniy, Footing.CenterX, Footing.CenterY,
                                Footing.THETA * Pi / 180 + PoissonRatio)
                        End If
                        If Footing.IsSurface Then
                            tDelta_sx += Point_Load_Boussinesq_Sz_3D(Ps, minix, miniy, Footing.BaseElevation, x, y, z, EParam,
                                PoissonRatio)
                        Else
                            tY_Surface = SurfaceCalculations.Y_Surface(CInt(i_Stage), Footing.CenterX, Stage, Wall, FoundationsProperties, False)
                            If Footing.BaseElevation > tY_Surface Then
                                tDelta_sx = 0.0
                            ElseIf Footing.BaseElevation = tY_Surface Then
                                tDelta_sx += Point_Load_Boussinesq_Sz_3D(Ps, minix, miniy, Footing.BaseElevation, x, y, z,
                                EParam, PoissonRatio)
                            ElseIf Footing.BaseElevation < tY_Surface Then
                                ' Mindlin is given the ground level tY_Surface, so the cell load
                                ' acts at depth below the surface rather than on it.
                                tDelta_sx += Point_Load_Mindlin_Sz_3D(Ps, tY_Surface, minix, miniy, Footing.BaseElevation, x, y, z,
                                EParam, PoissonRatio)
                            End If
                        End If
                    Next j
                Next i
            End If

            If tDelta_sx.ToString <> ErrorToString Then Return tDelta_sx
        End Function
        ''' <summary>
        ''' The vertical-stress counterpart used by Footing_Sz3D. It has the same base-level check
        ''' and grid as IntegrateFootingLoad_SZ, but every cell uses Boussinesq, with no
        ''' ground-surface comparison and no stage or wall data.
        ''' </summary>
        Public Shared Function IntegrateFootingLoad_SZ3D(ByRef Footing As FootingModule.Footing, ByRef i_Stage As Double, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef EParam As Double, ByRef PoissonRatio As Double, ByRef FoundationsProperties As CountryLookup.ProjectModel) As Double
            Dim nFootNx As Integer = CInt(Max(Footing.BaseWidthX / Footing.DepthX, Footing.Eccentricity2))  'the smaller the dx the longer and the more accurate the calculations
            nFootNx = Max(nFootNx, 1)
            Dim nFootNy As Integer = CInt(Max(Footing.BaseWidthY / Footing.DepthY, Footing.Eccentricity2))  'the smaller the dx the longer and the more accurate the calculations
            nFootNy = Max(nFootNy, 1)
            Dim i As Integer
            Dim j As Integer
            Dim tDelta_sx As Double
            Dim dx As Double = Footing.BaseWidthX / nFootNx
            Dim dy As Double = Footing.BaseWidthY / nFootNy
            Dim Darea As Double = dx * dy
            Dim Ps As Double
            Ps = Footing.Pressures(CInt(i_Stage)) * Darea / (Footing.BaseWidthX * Footing.BaseWidthY)
            Dim minix As Double
            Dim miniy As Double
            Dim tpk() As Double
            Dim tpx() As Double
            Dim tbe() As Double
            If z = Footing.BaseElevation Then
                'check calculations with theoritical method presented by Fadum Poulos
                ReDim tpk(14)
                ReDim tpx(14)
                tpk(0) = Footing.CenterX - Footing.BaseWidthX / 2
                tpx(0) = Footing.CenterY - Footing.BaseWidthY / 2
                tpk(1) = tpk(0) + Footing.BaseWidthX
                tpx(1) = tpx(0)
                tpk(2) = tpk(1)
                tpx(2) = Footing.CenterY + Footing.BaseWidthY / 2
                tpk(3) = tpk(0)
                tpx(3) = tpx(2)
                If Footing.THETA <> 0 Then Call GeometryHelpers.Rotate_CoordinatesMult(tpk, tpx, Footing.CenterX, Footing.CenterY, Footing.THETA * Pi / 180)
                If GeometryHelpers.Inter_ClosedPath_MultiYatX(tpk, tpx, tbe, x, y <> 0.0) Then
                    If y <= Max(tbe(0), tbe(tbe.GetUpperBound(0))) And y >= Min(tbe(0), tbe(tbe.GetUpperBound(0))) Then
                        tDelta_sx = Footing.Pressures(CInt(i_Stage)) / (Footing.BaseWidthX * Footing.BaseWidthY)
                    Else
                        tDelta_sx = 0R
                    End If
                Else
                    tDelta_sx = 0R
                End If
            Else
                For i = 0 To nFootNx - 1
                    For j = 0 To nFootNy - 1
                        minix = Footing.CenterX - Footing.BaseWidthX / 2 + dx * i + 0.5 * dx
                        miniy = Footing.CenterY - Footing.BaseWidthY / 2 + dy * j + 0.5 * dy
                        If Footing.THETA * Pi / 180 + PoissonRatio <> 0 Then
                            Call GeometryHelpers.Rotate_Coordinates(minix, miniy, Footing.CenterX, Footing.CenterY,
                                Footing.THETA * Pi / 180 + PoissonRatio)
                        End If
                        tDelta_sx += Point_Load_Boussinesq_Sz_3D(Ps, minix, miniy, Footing.BaseElevation, x, y, z,
                        EParam, PoissonRatio)
                    Next j
                Next i
            End If

            If tDelta_sx.ToString <> ErrorToString Then Return tDelta_sx
        End Function

        ''' <summary>
        ''' Sums the vertical stress at a plan point from every footing active at i_Stage, calling
        ''' Footing_Sz for each and adding the value left in dDeltaSz. In three position zones
        ''' relative to the wall, footings are skipped when their base elevation is above
        ''' StageProperties.Top() minus Length(). Any exception ends the loop and returns the
        ''' partial sum, and a Nothing list gives 0.
        ''' </summary>
        Public Shared Function Calculate_SZ_Footings_AtPoint(ByRef i_Stage As Integer, ByRef Footings As System.Collections.Generic.List(Of FootingModule.Footing), ByRef Location_x As Double, ByRef Location_y As Double, ByRef EParam As Double, ByRef PoissonRatio As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef StageProperties As WallAnalysis.WallSolver, ByRef FramesProperties As SummaryTableBuilder.DesignSection, ByRef FoundationsProperties As CountryLookup.ProjectModel) As Double
            Dim i As Integer
            Dim dDeltaSz, Delta_sx As Double

            If Not Footings Is Nothing Then
                Try
                    Dim rpX1, rpX2 As Double
                    For i = 0 To Footings.Count - 1
                        If Footings(i).IsActive(i_Stage) Then
                            ' rpX1 shifts the wall x by the footing's y offset times the sine of
                            ' the wall angle, and rpX2 is the wall x plus its width times the
                            ' cosine; at angle 0 they are XCoordinate and XCoordinate plus
                            ' Width().
                            rpX1 = StageProperties.XCoordinate() + (Footings(i).CenterY - StageProperties.YCoordinate()) * Sin(FramesProperties.AngleFromY * Pi / 180)
                            rpX2 = StageProperties.XCoordinate() + StageProperties.Width() * Cos(FramesProperties.AngleFromY * Pi / 180)

                            'check if on or at the right of the wall
                            If Footings(i).CenterX >= rpX1 And Footings(i).CenterX <= rpX2 Then
                                ' Footing centred between rpX1 and rpX2: it is skipped when its
                                ' base is higher than Top() minus Length(). For Top 10 and Length
                                ' 6, a base at 5 is kept and one at 7 is skipped.
                                If Not Footings(i).BaseElevation > StageProperties.Top() - StageProperties.Length() Then
                                    'footing is above the wall base
                                Else
                                    GoTo nextfooting
                                End If
                            End If
                            'check if at the base
                            If Footings(i).CenterX <= rpX1 And Location_x >= StageProperties.XCoordinate() + StageProperties.Width() Then
                                If Not Footings(i).BaseElevation > StageProperties.Top() - StageProperties.Length() Then
                                    'footing is above the wall base
                                Else
                                    GoTo nextfooting
                                End If
                            End If
                            ' Footing on or past rpX2 while the point lies at or before the wall
                            ' x: the same toe-elevation test applies.
                            If Footings(i).CenterX >= rpX2 And Location_x <= StageProperties.XCoordinate() Then
                                If Not Footings(i).BaseElevation > StageProperties.Top() - StageProperties.Length() Then
                                    'footing is above the wall base
                                    'ok calculate
                                Else
                                    GoTo nextfooting
                                End If
                            End If
                            Call Footing_Sz(Footings(i), i_Stage, Stage, Location_x, Location_y, EParam, dDeltaSz, StageProperties, PoissonRatio, 0.0, FoundationsProperties)

                            Delta_sx += dDeltaSz
                        End If
nextfooting:
                    Next i
                Catch ex As Exception

                End Try
            End If
            Return Delta_sx
        End Function
        ''' <summary>
        ''' Pulls the building footing, footing, line-load and surcharge lists and the stage from
        ''' the two property objects, and forwards them with modfac taken from
        ''' StageProperties.RES.ntf.
        ''' </summary>
        Public Shared Function Calculate_SZ3D_AtPointQuick(ByRef i_Stage As Integer, ByRef Location_x As Double, ByRef Location_y As Double, ByRef EParam As Double, ByRef PoissonRatio As Double, ByRef FramesProperties As SummaryTableBuilder.DesignSection, ByRef SoilProperties As SoilCodeDefaults.SoilCodeSet, ByRef iNcludeEffectOfSurcharge As Boolean, ByRef UseZ As Boolean, ByRef FoundationsProperties As CountryLookup.ProjectModel, ByRef StageProperties As WallAnalysis.WallSolver) As Double
            Dim modfac As Double = StageProperties.RES.ntf
            Return Calculate_SZ3D_AtPoint(i_Stage, FoundationsProperties.FoundationElements, FoundationsProperties.Footings, FramesProperties.LineLoads, FramesProperties.Surcharges, Location_x, Location_y, EParam, PoissonRatio, FramesProperties.Stages(i_Stage), StageProperties, FramesProperties, SoilProperties, iNcludeEffectOfSurcharge, UseZ, FoundationsProperties, modfac)

        End Function
        ''' <summary>
        ''' Totals the vertical stress at a point from building footings, isolated footings, line
        ''' loads and strip loads, in that order. Each source is computed inside its own Try, so an
        ''' exception from one counts as 0 without stopping the others.
        ''' </summary>
        Public Shared Function Calculate_SZ3D_AtPoint(ByRef i_Stage As Integer, ByRef BuildingFootings As System.Collections.Generic.List(Of BuildingModel.Building), ByRef Footings As System.Collections.Generic.List(Of FootingModule.Footing), ByRef lineLoadItems As System.Collections.Generic.List(Of LineLoads.LineLoad), ByRef stripLoad As System.Collections.Generic.List(Of SurchargeCalculations.Surcharge), ByRef Location_x As Double, ByRef Location_y As Double, ByRef EParam As Double, ByRef PoissonRatio As Double, ByRef Stage As StageListHelpers.StageSettings, ByRef StageProperties As WallAnalysis.WallSolver, ByRef FramesProperties As SummaryTableBuilder.DesignSection, ByRef SoilProperties As SoilCodeDefaults.SoilCodeSet, ByRef iNcludeEffectOfSurcharge As Boolean, ByRef UseZ As Boolean, ByRef FoundationsProperties As CountryLookup.ProjectModel, ByRef modfac As Double, Optional ByVal IncludeVLPsInterAction As Boolean = False, Optional ByVal iNcludeEffectofBuildingFootings As Double = 1.0) As Double
            Dim iF_LV = SoilProperties.Cases(0).F_LV
            Dim iF_LP = SoilProperties.Cases(0).F_LP
            Dim DeltaSYDaohu As Double
            Try
                DeltaSYDaohu = BuildingModel.Calculate_SZ_BuildingFootings_AtPoint(i_Stage, BuildingFootings, Location_x, Location_y, EParam, PoissonRatio, Stage, StageProperties, FramesProperties, SoilProperties, FoundationsProperties)
            Catch ex As Exception
                DeltaSYDaohu = 0R
            End Try
            iNcludeEffectOfSurcharge += DeltaSYDaohu
            Dim DeltaSYIsolated As Double
            Try
                DeltaSYIsolated = Calculate_SZ_Footings_AtPoint(i_Stage, Footings, Location_x, Location_y, EParam, PoissonRatio, Stage, StageProperties, FramesProperties, FoundationsProperties)
            Catch ex As Exception
                DeltaSYIsolated = 0R
            End Try
            iNcludeEffectOfSurcharge += DeltaSYIsolated

            Dim dl As Double
            Try
                dl = Calculate_SZ_LineLoads_AtPoint(i_Stage, lineLoadItems, Location_x, Location_y, EParam, PoissonRatio, Stage, FramesProperties, iNcludeEffectOfSurcharge, SoilProperties.Cases(0))
            Catch ex As Exception
                dl = 0R
            End Try

            Dim dl2 As Double
            Try
                dl2 = Calculate_SZ_StripLoads_AtPoint(i_Stage, stripLoad, Location_x, Location_y, EParam, PoissonRatio, Stage, StageProperties, FramesProperties, iNcludeEffectOfSurcharge, False, SoilProperties.Cases(0), FoundationsProperties)
            Catch ex As Exception
                dl2 = 0R
            End Try

            If dl2 > 0 Then
                dl2 = dl2
            End If

            ' With contributions of 12.0, 3.5, 0.8 and 0, the total is 16.3.
            Dim sdelta As Double = DeltaSYDaohu + DeltaSYIsolated + dl + dl2

            Try
                Dim xmax As Double = StageProperties.XCoordinate()
                Dim xmin As Double = StageProperties.YCoordinate()
                Dim xsup = Stage.LeftSurface(0)
                Dim xfrom = Stage.GetRightXLimit()
            Catch ex As Exception
            End Try

            Dim dbl As Double

            sdelta += dbl

            Return sdelta


        End Function
        ''' <summary>
        ''' Forwards to Calculate_SX3D_AtPoint with the lists taken from iFoundationProperties and
        ''' FramesProperties and the stage entry for i_Stage.
        ''' </summary>
        Public Shared Function Calculate_SX3D_AtPointQuick(ByRef i_Stage As Integer, ByRef Location_x As Double, ByRef Location_y As Double, ByRef EParam As Double, ByRef PoissonRatio As Double, ByRef FramesProperties As SummaryTableBuilder.DesignSection, ByVal side As Integer, ByRef minSX As Double, ByRef SoilProperties As SoilCodeDefaults.SoilCodeSet, ByRef id As Integer, ByRef parts As Integer, ByRef Adddistributed As Boolean, ByRef ratio As Double, ByRef FunIsCalledFromDistributionToExtractWall As Boolean, ByRef IncludeEffectOfSurcharge As Boolean, ByRef iFoundationProperties As CountryLookup.ProjectModel, ByRef StageProperties As WallAnalysis.WallSolver) As Double
            Return Calculate_SX3D_AtPoint(i_Stage, iFoundationProperties.FoundationElements, iFoundationProperties.Footings, FramesProperties.LineLoads, FramesProperties.Surcharges, Location_x, Location_y, EParam, PoissonRatio, FramesProperties.Stages(i_Stage), StageProperties, FramesProperties, side, minSX, SoilProperties, id, parts, Adddistributed, ratio, FunIsCalledFromDistributionToExtractWall, IncludeEffectOfSurcharge, iFoundationProperties, side)

        End Function

    End Class

End Module
