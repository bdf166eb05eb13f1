Imports System.Math

Partial Module SoilSpringSetup

    Partial Public Class MseCalculator

        ''' <summary>
        ''' Sends each footing in the list, in index order, to Calculate_FootingStressesOnWallBase,
        ''' along with its list index as i_footing. That index is later passed on to the footing
        ''' load factor lookup. The list is not changed here.
        ''' </summary>
        Public Shared Sub Calculate_FootingStressesOnWall(ByRef FootingsList As List(Of FootingModule.Footing), ByRef CIData As WallAnalysis.WallSolver, ByRef WallClass As StageListHelpers.StageSettings, ByRef PlaneIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef CIDataIndex As Integer, ByRef combo_Name As String, ByRef counter As Integer, ByRef k_ConcreteSpringsArePresent As Boolean, ByRef GWTElevation As Double, ByRef WallIndex As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef WallInfo As WallAnalysis.RetainingWall, ByRef IsVertical As Boolean, ByRef Logger As FileUtilities.LogFile, ByRef ActiveStage As CountryLookup.ProjectModel, ByVal ApplyHorizontalLoads As Boolean)

            ' An empty list gives -1, so no footing is processed.
            Dim startIndex As Integer = FootingsList.Count - 1
            If startIndex >= 0 Then
                Dim i As Integer

                ' Under either UseRT_Wall setting, every footing goes through the same base
                ' routine with the same arguments.
                If WallInfo.UseRT_Wall = False Then
                    For i = 0 To startIndex
                        Calculate_FootingStressesOnWallBase(FootingsList(i), CIData, WallClass, PlaneIndex, designSection, CodeSet, CIDataIndex, combo_Name, counter, k_ConcreteSpringsArePresent, GWTElevation, i, WallIndex, SoilLayers, WallInfo, IsVertical, Logger, ActiveStage, ApplyHorizontalLoads)
                    Next
                Else
                    For i = 0 To startIndex
                        Calculate_FootingStressesOnWallBase(FootingsList(i), CIData, WallClass, PlaneIndex, designSection, CodeSet, CIDataIndex, combo_Name, counter, k_ConcreteSpringsArePresent, GWTElevation, i, WallIndex, SoilLayers, WallInfo, IsVertical, Logger, ActiveStage, ApplyHorizontalLoads)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Walks the footing list exactly like Calculate_FootingStressesOnWall. Horizontal shear is
        ''' applied only if the caller passes ApplyHorizontalLoads as True.
        ''' </summary>
        Public Shared Sub Calculate_FootingStressesOnWallOnlyHorizontal(ByRef FootingsList As List(Of FootingModule.Footing), ByRef CIData As WallAnalysis.WallSolver, ByRef WallClass As StageListHelpers.StageSettings, ByRef PlaneIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef CIDataIndex As Integer, ByRef combo_Name As String, ByRef counter As Integer, ByRef k_ConcreteSpringsArePresent As Boolean, ByRef GWTElevation As Double, ByRef WallIndex As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef WallInfo As WallAnalysis.RetainingWall, ByRef IsVertical As Boolean, ByRef Logger As FileUtilities.LogFile, ByRef ActiveStage As CountryLookup.ProjectModel, ByVal ApplyHorizontalLoads As Boolean)

            ' An empty footing list gives -1 and skips the loop.
            Dim startIndex As Integer = FootingsList.Count - 1
            If startIndex >= 0 Then
                Dim i As Integer

                If WallInfo.UseRT_Wall = False Then
                    For i = 0 To startIndex
                        Calculate_FootingStressesOnWallBase(FootingsList(i), CIData, WallClass, PlaneIndex, designSection, CodeSet, CIDataIndex, combo_Name, counter, k_ConcreteSpringsArePresent, GWTElevation, i, WallIndex, SoilLayers, WallInfo, IsVertical, Logger, ActiveStage, ApplyHorizontalLoads)
                    Next
                Else
                    For i = 0 To startIndex
                        Calculate_FootingStressesOnWallBase(FootingsList(i), CIData, WallClass, PlaneIndex, designSection, CodeSet, CIDataIndex, combo_Name, counter, k_ConcreteSpringsArePresent, GWTElevation, i, WallIndex, SoilLayers, WallInfo, IsVertical, Logger, ActiveStage, ApplyHorizontalLoads)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Filters a single footing before any stress is computed. Only footings with no piles that
        ''' IsWithinZone finds near the first wall of the section go on to
        ''' Calculate_FootingStressesOnWallNoPiles. Footings with piles are left out here entirely.
        ''' </summary>
        Public Shared Sub Calculate_FootingStressesOnWallBase(ByRef Footing As FootingModule.Footing, ByRef CIData As WallAnalysis.WallSolver, ByRef WallClass As StageListHelpers.StageSettings, ByRef PlaneIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef CIDataIndex As Integer, ByRef combo_Name As String, ByRef counter As Integer, ByRef k_ConcreteSpringsArePresent As Boolean, ByRef GWTElevation As Double, ByRef i_footing As Integer, ByRef WallIndex As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef WallInfo As WallAnalysis.RetainingWall, ByRef IsVertical As Boolean, ByRef Logger As FileUtilities.LogFile, ByRef ActiveStage As CountryLookup.ProjectModel, ByVal ApplyHorizontalLoads As Boolean)

            ' The angle limit passed to IsWithinZone for both sides is 96, or 60 when the
            ' project's UnitSystem is above 1.
            Dim maxAngle As Double = 96.0R
            If designSection.ProjectInfo.UnitSystem > 1 Then
                maxAngle = 60.0R
            End If

            If Footing.Piles.Count = 0 Then
                ' The zone test uses the first wall's X and Y and the section angle.
                ' designSection.Walls must hold at least one wall.
                If Footing.IsWithinZone(designSection.Walls(0).MyWall.X, designSection.Walls(0).MyWall.Y, designSection.AngleFromY, maxAngle, maxAngle) Then

                    ' if footing in zone

                    Calculate_FootingStressesOnWallNoPiles(Footing, CIData, WallClass, PlaneIndex, designSection, CodeSet, CIDataIndex, combo_Name, counter, k_ConcreteSpringsArePresent, GWTElevation, i_footing, WallIndex, SoilLayers, WallInfo, IsVertical, Logger, ActiveStage, ApplyHorizontalLoads)

                End If
            End If

        End Sub

        ''' <summary>
        ''' Adds one active footing's effect to the wall solver's surcharge arrays. It rotates the
        ''' footing centre into the section frame and gets the footing load factor. It then
        ''' dispatches on designSection.FootingCount to one of the distribution methods below.
        ''' Optionally it also adds the footing's horizontal shear.
        ''' </summary>
        Public Shared Sub Calculate_FootingStressesOnWallNoPiles(ByRef Footing As FootingModule.Footing, ByRef CIData As WallAnalysis.WallSolver, ByRef WallClass As StageListHelpers.StageSettings, ByRef PlaneIndex As Integer, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef CodeSet As SoilCodeDefaults.SoilCodeSet, ByRef CIDataIndex As Integer, ByRef combo_Name As String, ByRef counter As Integer, ByRef k_ConcreteSpringsArePresent As Boolean, ByRef GWTElevation As Double, ByRef i_footing As Integer, ByRef WallIndex As Integer, ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), ByRef WallInfo As WallAnalysis.RetainingWall, ByRef IsVertical As Boolean, ByRef Logger As FileUtilities.LogFile, ByRef ActiveStage As CountryLookup.ProjectModel, Optional ByVal ApplyHorizontalLoads As Boolean = False)

            ' Clamps the plane so footings with fewer IsActive entries use their last one. For
            ' example, PlaneIndex 5 with IsActive(0..2) reads entry 2.
            Dim plindex As Integer = Min(Footing.IsActive.GetUpperBound(0), PlaneIndex)

            ' A footing that is inactive on this plane contributes nothing.
            If Footing.IsActive(plindex) = True Then ' (Check if footing is active")

                Dim FHP As Double
                Dim CoordX As Double = Footing.CenterX
                Dim CoordY As Double = Footing.CenterY
                ' the following is done in order to rotate coords
                Dim Angle As Double = GeometryHelpers.ToRadians(designSection.AngleFromY)

                ' Rotates the centre by minus the section angle about the first wall point. CoordX
                ' then runs along the section and is used for the wall lookup, the load factor and
                ' the surface elevation. CoordY is used by the horizontal load.
                GeometryHelpers.Rotate_Coordinates(CoordX, CoordY, designSection.Walls(0).MyWall.X, designSection.Walls(0).MyWall.Y, -Angle)

                If IsVertical = True Then
                    ' For vertical walls, the footing is skipped with a log message when this wall
                    ' is not among the walls that ListOfWallsAtX reports at CoordX on this plane.
                    If designSection.ListOfWallsAtX(CoordX, PlaneIndex).Contains(WallIndex) = False Then

                        Logger?.WriteMSG("Footing " & Footing.Name & " at the wall plane of x = " & Math.Round(CoordX, 3) & " has same elevation with footing " & WallIndex)
                        Exit Sub
                    End If
                End If

                FHP = 1.35
                ' The value 1.35 is always replaced by the result of LoadFactor_Footing. That
                ' result is the multiplier (FHP) passed to every distribution method.
                FHP = FootingLoadFactors.LoadFactor_Footing(PlaneIndex, Footing, i_footing, designSection, WallClass, CodeSet, CIDataIndex, combo_Name, counter, k_ConcreteSpringsArePresent, GWTElevation, CoordX)

                Logger?.WriteMSG("combo_Name: " & combo_Name)

                Logger?.WriteMSG("FHP: " & FHP)

                ' FootingCount selects the distribution method. Values 1 and 2 send footings to
                ' the two-way methods with no friction-angle override. Value 3 sends them to the
                ' same methods with the override enabled. Values not listed add no vertical
                ' contribution, but the shear step still runs.
                Select Case designSection.FootingCount
                    Case 0, 8, 9, 10, 11
                        Calculate_Footing_Sx_Wall(Footing, PlaneIndex, WallClass, CIData, False, designSection, FHP, WallInfo, Logger, ActiveStage)
                    Case 1, 2, 7 ' CALCULATE SOIL REACTIONS ON WALL ON THE BASIS OF TWO WAY DISTRIBUTION
                        ' Footings flagged as point loads on this plane use the per-node stress
                        ' profile. Other footings are spread over a widened area.
                        If Footing.TreatAsPointLoad(plindex) = True Then
                            Calculate_Footing_Sx_Wall_TwoWayDistribution(Footing, PlaneIndex, WallClass, designSection, FHP, CIData, 0, WallInfo, ActiveStage)

                        Else
                            Calculate_Footing_Sx_Wall_TwoWayDistributionFULLAREA(Footing, PlaneIndex, WallClass, designSection, FHP, CIData, False, WallInfo, ActiveStage)
                        End If
                    Case 3 ' CALCULATE SOIL REACTIONS ON WALL ON THE BASIS OF TWO WAY DISTRIBUTION
                        If Footing.TreatAsPointLoad(plindex) = True Then
                            Calculate_Footing_Sx_Wall_TwoWayDistribution(Footing, PlaneIndex, WallClass, designSection, FHP, CIData, 3, WallInfo, ActiveStage)

                        Else
                            Calculate_Footing_Sx_Wall_TwoWayDistributionFULLAREA(Footing, PlaneIndex, WallClass, designSection, FHP, CIData, True, WallInfo, ActiveStage)
                        End If
                    Case 4
                        Calculate_Footing_Sx_Wall_FromSVxKa(Footing, PlaneIndex, WallClass, designSection, FHP, CIData, True, WallInfo, ActiveStage)

                    Case 5
                        ' Method 5 passes the soil layers, the wall index and the code set to the
                        ' footing's own CIRIA_METHOD.
                        Footing.CIRIA_METHOD(CIData, PlaneIndex, WallClass, designSection, WallIndex, SoilLayers, FHP, CodeSet, WallInfo, ActiveStage)
                    Case 6
                        ' Method 6 builds a Y window centred on the wall result point. Its
                        ' half-width is half the largest of CIData.Spacing, the spacing of every
                        ' support at this wall, and the footing's two base widths.
                        Dim Y_Min As Double = CIData.RES.y
                        Dim Y_Max As Double = CIData.RES.y
                        Dim SupportsList As New List(Of Integer)
                        SupportsList = designSection.ListOfSupportsAtWall(WallIndex, PlaneIndex, True, False)
                        Dim MaxSpacing As Double = CIData.Spacing

                        If SupportsList.Count >= 0 Then
                            For jj As Integer = 0 To SupportsList.Count - 1
                                MaxSpacing = Max(MaxSpacing, designSection.Supports2(SupportsList(jj)).Spacing)
                            Next
                        End If

                        ' The copy is moved into the wall frame and its angle is reduced by the
                        ' section angle. The caller's footing is left unrotated.
                        Dim LFT As New FootingModule.Footing(False)
                        Footing.Copy(LFT, True, False)

                        If designSection.AngleFromY <> 0 Then
                            Dim coords As DeepExLink.Vertex = LFT.GetTransformedCoordinates(CIData.RES.x, CIData.RES.y, designSection.AngleFromY)
                            LFT.CenterX = coords.x
                            LFT.CenterY = coords.y
                            LFT.THETA += -designSection.AngleFromY
                        End If

                        MaxSpacing = Max(MaxSpacing, Max(Footing.BaseWidthY, Footing.BaseWidthX))
                        ' For example, with CIData.Spacing 2.0, one support at 3.0 and a 4.0 by
                        ' 2.5 footing, the half-width is 2.0. The window is therefore RES.y - 2.0
                        ' to RES.y + 2.0.
                        Y_Min += -MaxSpacing / 2
                        Y_Max += MaxSpacing / 2

                        ' CalculateFootingLoad receives the rotated copy, the Y window and FHP.
                        EarthPressureModule.EarthPressureCalculator.CalculateFootingLoad(LFT, PlaneIndex, counter, WallClass, CIData, designSection, CodeSet, CIDataIndex, k_ConcreteSpringsArePresent, GWTElevation, FHP, Y_Min, Y_Max, WallInfo, ActiveStage)
                End Select

                ' END OF BASIC CALCULATION

                If ApplyHorizontalLoads = True AndAlso ((Footing.ShearX(plindex) <> 0) Or (Footing.ShearY(plindex) <> 0)) Then

                    ' Horizontal shear is only added when requested and when either shear
                    ' component on this plane is non-zero.
                    Dim theta As Double = GeometryHelpers.ToRadians(Footing.THETA)
                    ' The shear is combined using the footing's own angle. At 0 degrees
                    ' LocalHorUpX is ShearX and LocalHorUpY is ShearY; at 90 degrees the two are
                    ' exchanged.
                    Dim LocalHorUpX As Double = Footing.ShearX(plindex) * Cos(theta) + Footing.ShearY(plindex) * Sin(theta)
                    Dim LocalHorUpY As Double = Footing.ShearX(plindex) * Sin(theta) + Footing.ShearY(plindex) * Cos(theta)
                    ' The ground surface elevation at the rotated CoordX is passed with the base
                    ' elevation to Calculate_HorPointLoad_Sx_Wall.
                    Dim Yelev As Double = SurfaceCalculations.Y_SurfaceGeneral(PlaneIndex, CoordX, designSection, ActiveStage)

                    Calculate_HorPointLoad_Sx_Wall(LocalHorUpX, LocalHorUpY, Yelev, CoordX, CoordY, Footing.BaseElevation, PlaneIndex, WallClass, CIData, False, designSection, FHP)
                End If

            End If

        End Sub

        ''' <summary>
        ''' Builds a vertical stress profile from one footing at each spring level below its base.
        ''' It then adds, for every level from the first loaded one down, the spring surcharge from
        ''' SurchargeOnSpringFromKaSV times LHP. The footing's side of the wall decides which spring
        ''' set is used.
        ''' </summary>
        Public Shared Sub Calculate_Footing_Sx_Wall_TwoWayDistribution(ByRef Footing As FootingModule.Footing, ByRef PlaneIndex As Integer, ByRef WallClass As StageListHelpers.StageSettings, ByRef designSection As SummaryTableBuilder.DesignSection, ByVal LHP As Double, ByRef CIData As WallAnalysis.WallSolver, ByVal SV_E_Coeff As Double, ByRef WallInfo As WallAnalysis.RetainingWall, ByRef ActiveStage As CountryLookup.ProjectModel)

            ' Nodes is an upper bound, so SV_E_DS has Nodes + 1 entries, indexed 0 to Nodes, one
            ' per spring level.
            Dim Nodes As Integer = CIData.RES.EL.GetUpperBound(0) ' number of spring levels and stresses
            Dim SV_E_DS(Nodes) As Double
            Dim plindex As Integer = Min(PlaneIndex, Footing.IsActive.GetUpperBound(0))

            ' A footing whose base lies below the last spring elevation, EL(Nodes), adds nothing.
            If Footing.BaseElevation < CIData.RES.EL(Nodes) Then
                Exit Sub
            End If

            ' This angle, shifted by the section angle, goes unchanged to Footing_TwoWaySVatXYZ
            ' for every node.
            Dim PHI_STRIP As Double = 198 + designSection.AngleFromY
            Dim STRIP_BETA As Double = WallClass.STRIP_BETA

            ' A non-zero SV_E_Coeff allows beta to be recomputed from the soil at the footing
            ' centre and base. This happens only when the base is at or below the ground surface
            ' there; otherwise WallClass.STRIP_BETA is used.
            If SV_E_Coeff <> 0 Then
                Dim Yelev As Double = SurfaceCalculations.Y_SurfaceGeneral(PlaneIndex, Footing.CenterX, designSection, ActiveStage)

                If Footing.BaseElevation <= Yelev Then
                    Dim BoringSoilSurface As EarthPressure.SoilLayer2

                    BoringSoilSurface = UnitConversions.SoilAt_XYZ_DS(PlaneIndex, Footing.CenterX, Footing.BaseElevation, designSection, ActiveStage.Borings(designSection.BoringIndex), ActiveStage.Sleeves, SoilCodeDefaults.Columns(0), False, designSection.UseCustomLineMode, False, False, ActiveStage.Slabs, ActiveStage, 0)

                    ' The friction angle comes from the soil SoilAt_XYZ_DS returns at the footing
                    ' base. Beta is the larger of 45 minus half that angle and 85.
                    STRIP_BETA = Max(45 - BoringSoilSurface.FrictionAngle / 2, 85)
                End If
            End If

            Dim coords As New DeepExLink.Vertex
            coords.x = Footing.CenterX
            coords.y = Footing.CenterY

            ' A rotated section uses the footing centre transformed about the wall result point.
            ' This keeps coords.x comparable with the force point X.
            If designSection.AngleFromY <> 0 Then

                coords = Footing.GetTransformedCoordinates(CIData.RES.x, CIData.RES.y, designSection.AngleFromY)

            End If

            Dim WAY As Integer
            Dim X1 As Double
            Dim Y1 As Double
            ' WAY is 1 for a footing past the first force point and -1 for one before it. A
            ' footing exactly at that X leaves WAY at 0 and contributes nothing.
            If coords.x > WallInfo.ForcePoints(0).X Then
                WAY = 1
            End If

            If coords.x < WallInfo.ForcePoints(0).X Then
                WAY = -1
            End If
            If WAY <> 0 Then
                ' The stress is evaluated at the first force point for WAY -1 and at the second
                ' for WAY 1. WallInfo.ForcePoints needs at least two entries.
                If WAY < 0 Then

                    X1 = WallInfo.ForcePoints(0).X
                    Y1 = WallInfo.ForcePoints(0).Y

                ElseIf WAY > 0 Then

                    X1 = WallInfo.ForcePoints(1).X
                    Y1 = WallInfo.ForcePoints(1).Y

                End If

                ' FIND SV_E values at Elevation of every spring
                For i As Integer = 0 To Nodes

                    ' Only nodes below the footing base get a stress. Nodes at or above it keep
                    ' zero.
                    If CIData.RES.EL(i) < Footing.BaseElevation Then
                        SV_E_DS(i) = FootingPileAnalysis.PileGroupLoadCalculator.Footing_TwoWaySVatXYZ(X1, Y1, CIData.RES.EL(i), PHI_STRIP, Footing, plindex, STRIP_BETA)
                    End If

                Next

                'Find Strip_boundary_low

                Dim Find_i As Integer = 0
                ' Searches down from node 0 for the first positive stress, stopping at Nodes - 1
                ' at most. For example, stresses 0, 0, 4.2 give a boundary of 2. If no stress is
                ' positive, the boundary is still Nodes - 1.
                Do While (SV_E_DS(Find_i) <= 0) And (Find_i < Nodes - 1)
                    Find_i = Find_i + 1
                Loop
                Dim strip_boundary_low As Integer = Find_i

                'APPLY SV_E_DS to Q
                If WAY < 0 Then
                    ' For WAY -1, SurchargeL is loaded from the boundary node and SurchargeK from
                    ' the node below it, both through the active springs B and A. WAY 1 does the
                    ' same through the passive springs.
                    For i As Integer = strip_boundary_low To Nodes
                        CIData.SurchargeL(i, PlaneIndex) += SurchargeOnSpringFromKaSV(CIData.ActiveSpringsB(i), plindex, SV_E_DS(i), WallInfo) * LHP
                    Next
                    For i As Integer = strip_boundary_low + 1 To Nodes
                        CIData.SurchargeK(i, PlaneIndex) += SurchargeOnSpringFromKaSV(CIData.ActiveSpringsA(i), plindex, SV_E_DS(i), WallInfo) * LHP
                    Next
                Else
                    For i As Integer = strip_boundary_low To Nodes
                        CIData.SurchargeL(i, PlaneIndex) += SurchargeOnSpringFromKaSV(CIData.PassiveSpringsB(i), plindex, SV_E_DS(i), WallInfo) * LHP
                    Next
                    For i As Integer = strip_boundary_low + 1 To Nodes
                        CIData.SurchargeK(i, PlaneIndex) += SurchargeOnSpringFromKaSV(CIData.PassiveSpringsA(i), plindex, SV_E_DS(i), WallInfo) * LHP
                    Next
                End If ' (ενεργητικός ή παθητικός)

            End If

        End Sub

        ''' <summary>
        ''' Spreads the footing pressure evenly over a widened base and applies it as a uniform
        ''' surcharge. The loaded band of nodes runs between two elevations found by projecting the
        ''' gap to the wall down at angle beta. The result reaches the wall through
        ''' Surcharge_ApplySVE_toQ, on the side given by the footing position.
        ''' </summary>
        Public Shared Sub Calculate_Footing_Sx_Wall_TwoWayDistributionFULLAREA(ByRef Footing As FootingModule.Footing, ByRef PlaneIndex As Integer, ByRef WallClass As StageListHelpers.StageSettings, ByRef designSection As SummaryTableBuilder.DesignSection, ByVal LHP As Double, ByRef CIData As WallAnalysis.WallSolver, ByVal IsSolvedWithSheetPiles As Boolean, ByRef WallInfo As WallAnalysis.RetainingWall, ByRef ActiveStage As CountryLookup.ProjectModel)

            ' The work is done on a copy so the transformed centre never changes the caller's
            ' footing.
            Dim LFT As New FootingModule.Footing(False)
            Footing.Copy(LFT, True, False)

            If designSection.AngleFromY <> 0 Then

                Dim coords As DeepExLink.Vertex
                coords = LFT.GetTransformedCoordinates(WallInfo.X, WallInfo.Y, designSection.AngleFromY)

                LFT.CenterX = coords.x
                LFT.CenterY = coords.y

            End If

            Dim Nodes As Integer = CIData.RES.EL.GetUpperBound(0) ' number of spring levels and stresses

            Dim plindex As Integer = Min(PlaneIndex, LFT.IsActive.GetUpperBound(0))

            ' Base elevations below the last spring level contribute nothing.
            If LFT.BaseElevation < CIData.RES.EL(Nodes) Then
                Exit Sub
            End If

            ' The footing angle is taken relative to the section and converted to radians for the
            ' projected widths.
            Dim THETA As Double = LFT.THETA - designSection.AngleFromY
            THETA *= PI / 180.0#

            ' Bx and By are the extents of the rotated rectangle along and across the section. For
            ' example, a 2 by 1 footing at 90 degrees gives Bx 1 and By 2.
            Dim Bx As Double = LFT.BaseWidthX * Abs(System.Math.Cos(THETA)) + LFT.BaseWidthY * Abs(System.Math.Sin(THETA))
            Dim By As Double = LFT.BaseWidthX * Abs(System.Math.Sin(THETA)) + LFT.BaseWidthY * Abs(System.Math.Cos(THETA))

            ' ROTATE EVERYTHING TO THE ACTIVE SIDE

            Dim Distance As Double
            Dim WAY As Boolean


            ' A footing before RES.x measures its gap from its right edge to RES.x and loads the Q
            ' pair. Otherwise the gap is from its left edge to the first RightSurface point and
            ' the QA pair is loaded.
            If LFT.CenterX < CIData.RES.x Then

                WAY = True

                Distance = CIData.RES.x - (LFT.CenterX + Bx / 2.0#)

            Else
                Distance = LFT.CenterX - Bx / 2.0# - WallClass.RightSurface(0).X

            End If

            ' A negative gap means the footing overlaps the wall or surface point, and nothing is
            ' added.
            If Distance < 0.0R Then Exit Sub

            Dim betaAngle As Double = WallClass.STRIP_BETA
            ' The friction-angle override is applied only when solved with sheet piles and the
            ' base is at or below the surface.
            If IsSolvedWithSheetPiles Then
                Dim Yelev As Double = SurfaceCalculations.Y_SurfaceGeneral(PlaneIndex, LFT.CenterX, designSection, ActiveStage)

                If LFT.BaseElevation <= Yelev Then
                    Dim BoringSoilSurface As EarthPressure.SoilLayer2

                    BoringSoilSurface = UnitConversions.SoilAt_XYZ_DS(PlaneIndex, LFT.CenterX, LFT.BaseElevation, designSection, ActiveStage.Borings(designSection.BoringIndex), ActiveStage.Sleeves, SoilCodeDefaults.Columns(0), False, designSection.UseCustomLineMode, False, False, ActiveStage.Slabs, ActiveStage, 0)

                    betaAngle = Max(45 - BoringSoilSurface.FrictionAngle / 2, 85)
                End If
            End If
            betaAngle *= PI / 180.0#

            ' Zm1 is the base minus the gap over tan(beta), and Zm2 is the base minus (2.5 × gap +
            ' Bx) over tan(beta). For example, base 10, gap 2, Bx 3 and beta 45 degrees give Zm1 8
            ' and Zm2 2.
            Dim Zm1 As Double = LFT.BaseElevation - Distance / Tan(betaAngle)
            Dim Zm2 As Double = LFT.BaseElevation - ((2.5 * Distance + Bx) / Tan(betaAngle))

            ' The wall result point must lie within 5.5 By plus the projected gap on either side
            ' of the footing centre.
            Dim Ym1 As Double = LFT.CenterY + 5.5 * By + Distance / Tan(betaAngle)
            Dim Ym2 As Double = LFT.CenterY - 5.5 * By - Distance / Tan(betaAngle)
            If CIData.RES.y <= Ym1 AndAlso CIData.RES.y >= Ym2 Then
                ' The band must start at or above WallBottomActive. Its lower end is then clamped
                ' to WallBottomActive.
                If Zm1 >= (WallClass.WallBottomActive) Then

                    Zm2 = Max(Zm2, WallClass.WallBottomActive)
                    Dim N1, N2 As Integer
                    ' Find_iAtEL converts the two elevations into node indices N1 and N2. If N1
                    ' exceeds N2, the fill loops below do not run.
                    N1 = WallDesign.Find_iAtEL(CIData, Zm1)
                    N2 = WallDesign.Find_iAtEL(CIData, Zm2)
                    Dim dQ As Double = LFT.Pressures(plindex)
                    ' The pressure is divided by the widened area. For example, pressure 100 with
                    ' Bx 3, By 2 and gap 1 gives 100 / (5 × 4) = 5.
                    dQ /= (Bx + 2 * Distance) * (By + 2 * Distance)

                    ' All four arrays are passed. The pair for the side not loaded stays all zero.
                    Dim Q1() As Double = New Double(Nodes) {}
                    Dim Q2() As Double = New Double(Nodes) {}
                    Dim QA1() As Double = New Double(Nodes) {}
                    Dim QA2() As Double = New Double(Nodes) {}

                    If WAY Then

                        For i As Integer = N1 To N2
                            Q1(i) = LHP * dQ
                            Q2(i) = Q1(i)
                        Next i

                        ' The second array of the pair is cleared at the top node N1, so only the
                        ' first array is non-zero at that node.
                        Q2(N1) = 0

                    Else

                        For i As Integer = N1 To N2
                            QA1(i) = LHP * dQ
                            QA2(i) = QA1(i)
                        Next i

                        ' The same top-node clearing is applied to the QA pair.
                        QA2(N1) = 0

                    End If

                    Surcharge_ApplySVE_toQ(CIData, PlaneIndex, WallClass, Q1, Q2, QA1, QA2, N1, N2, WallInfo)

                End If
            End If

        End Sub

        ''' <summary>
        ''' Uses the same side test, gap, beta and Y band as the full-area method. Each node's load
        ''' is the stress Footing_Sz_AtCenter returns under the footing centre at that node's
        ''' elevation, not a uniform pressure. The loaded range always extends down to
        ''' WallBottomActive.
        ''' </summary>
        Public Shared Sub Calculate_Footing_Sx_Wall_FromSVxKa(ByRef Footing As FootingModule.Footing, ByRef PlaneIndex As Integer, ByRef WallClass As StageListHelpers.StageSettings, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef LHP As Double, ByRef CIData As WallAnalysis.WallSolver, ByRef IsSolvedWithSheetPiles As Boolean, ByRef WallInfo As WallAnalysis.RetainingWall, ByRef ActiveStage As CountryLookup.ProjectModel)

            Dim LFT As New FootingModule.Footing(False)
            Footing.Copy(LFT, True, False)
            If designSection.AngleFromY <> 0 Then

                Dim coords As DeepExLink.Vertex
                coords = LFT.GetTransformedCoordinates(WallInfo.X, WallInfo.Y, designSection.AngleFromY)

                LFT.CenterX = coords.x
                LFT.CenterY = coords.y

            End If

            Dim Nodes As Integer = CIData.RES.EL.GetUpperBound(0) ' number of spring levels and stresses

            Dim plindex As Integer = Min(PlaneIndex, LFT.IsActive.GetUpperBound(0))

            ' Base elevations below the last spring level contribute nothing.
            If LFT.BaseElevation < CIData.RES.EL(Nodes) Then
                Exit Sub
            End If

            Dim THETA As Double = LFT.THETA - designSection.AngleFromY
            THETA *= PI / 180.0#

            Dim Bx As Double = LFT.BaseWidthX * Abs(System.Math.Cos(THETA)) + LFT.BaseWidthY * Abs(System.Math.Sin(THETA))
            Dim By As Double = LFT.BaseWidthX * Abs(System.Math.Sin(THETA)) + LFT.BaseWidthY * Abs(System.Math.Cos(THETA))

            ' ROTATE EVERYTHING TO THE ACTIVE SIDE

            Dim Distance As Double
            Dim WAY As Boolean


            If LFT.CenterX < CIData.RES.x Then

                WAY = True

                Distance = CIData.RES.x - (LFT.CenterX + Bx / 2.0#)

            Else
                Distance = LFT.CenterX - Bx / 2.0# - WallClass.RightSurface(0).X

            End If

            ' A negative gap means overlap with the wall or surface point, and the method exits.
            If Distance < 0.0R Then Exit Sub

            Dim betaAngle As Double = WallClass.STRIP_BETA
            If IsSolvedWithSheetPiles Then
                Dim Yelev As Double = SurfaceCalculations.Y_SurfaceGeneral(PlaneIndex, LFT.CenterX, designSection, ActiveStage)

                If LFT.BaseElevation <= Yelev Then
                    Dim BoringSoilSurface As EarthPressure.SoilLayer2

                    BoringSoilSurface = UnitConversions.SoilAt_XYZ_DS(PlaneIndex, LFT.CenterX, LFT.BaseElevation, designSection, ActiveStage.Borings(designSection.BoringIndex), ActiveStage.Sleeves, SoilCodeDefaults.Columns(0), False, designSection.UseCustomLineMode, False, False, ActiveStage.Slabs, ActiveStage, 0)

                    betaAngle = Max(45 - BoringSoilSurface.FrictionAngle / 2, 85)
                End If
            End If
            betaAngle *= PI / 180.0#

            ' Zm1 is the base minus the gap over tan(beta); only this elevation sets the top node
            ' N1.
            Dim Zm1 As Double = LFT.BaseElevation - Distance / Tan(betaAngle)
            Dim Zm2 As Double = LFT.BaseElevation - ((2 * Distance + Bx) / Tan(betaAngle))

            Dim Ym1 As Double = LFT.CenterY + 5.5 * By + Distance / Tan(betaAngle)
            Dim Ym2 As Double = LFT.CenterY - 5.5 * By - Distance / Tan(betaAngle)
            ' The wall result point must fall inside the footing's widened Y band, and Zm1 must be
            ' at or above WallBottomActive.
            If CIData.RES.y <= Ym1 AndAlso CIData.RES.y >= Ym2 Then
                If Zm1 >= (WallClass.WallBottomActive) Then

                    Zm2 = Max(Zm2, WallClass.WallBottomActive)
                    Dim N1, N2 As Integer
                    N1 = WallDesign.Find_iAtEL(CIData, Zm1)
                    ' N2 is taken directly from WallBottomActive, so the profile always runs from
                    ' N1 to the active wall bottom.
                    N2 = WallDesign.Find_iAtEL(CIData, WallClass.WallBottomActive)

                    Dim Footing_apotelesmatikes As New FootingModule.Footing(False)
                    LFT.Copy(Footing_apotelesmatikes, False, False)
                    Footing_apotelesmatikes.BaseWidthX = Bx + 2 * Distance
                    Footing_apotelesmatikes.BaseWidthY = By + 2 * Distance

                    Dim Q1() As Double = New Double(Nodes) {}
                    Dim Q2() As Double = New Double(Nodes) {}
                    Dim QA1() As Double = New Double(Nodes) {}
                    Dim QA2() As Double = New Double(Nodes) {}

                    ' END OF FINDING FOOTING EQUIVALENT STRIP BASE

                    Footing_apotelesmatikes.IsSurface = True

                    If WAY Then

                        For i As Integer = N1 To N2
                            ' Each node gets the vertical stress at its own elevation under the
                            ' copied footing's centre.
                            Q1(i) = Footing_Sz_AtCenter(LFT, plindex, CIData.RES.EL(i), True)
                            Q2(i) = Q1(i)
                        Next i

                        ' The second array of the pair is cleared at N1, as in the full-area
                        ' method.
                        Q2(N1) = 0

                    Else

                        For i As Integer = N1 To N2
                            QA1(i) = Footing_Sz_AtCenter(LFT, plindex, CIData.RES.EL(i), True)
                            QA2(i) = QA1(i)
                        Next i

                        QA2(N1) = 0

                    End If

                    ' The unused side's pair stays zero when both pairs are passed on.
                    Surcharge_ApplySVE_toQ(CIData, PlaneIndex, WallClass, Q1, Q2, QA1, QA2, N1, N2, WallInfo)

                End If
            End If

        End Sub
    End Class
End Module
