Imports System.Math

Partial Module BuildingDamageAnalysis
    Partial Public Class Building

        ''' <summary>
        ''' Sums vertical stress at (x, y, z) from this building for stage i. Area surcharges of
        ''' TYPE 0 triangles inside a distance window contribute through
        ''' CALC_UniformAreaSurchargeQz, and each wall footing through Footing_Sz3D. For example,
        ''' with Deactivate 3 both sources count for stages 0 to 2. From stage 3 on, only footings
        ''' count, and only if KeepExternalWalls is True.
        ''' </summary>
        Public Function CalculateSurchargeOnPointVerticalP3(ByRef i As Integer, ByRef LC As SoilCodeDefaults.SoilCodeSet, ByRef cIndex As Integer, ByRef method As String, ByRef SkipExternalWall As Boolean, ByRef AdditinalSurchSF As Double, ByRef FEMSurchargesPlace As List(Of EarthPressure.SoilLayer2), ByRef FEMAnalysis As FileUtilities.LogFile, ByRef Loading As CountryLookup.ProjectModel, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef DirectionToProject As Double, ByRef TopSlabZ As Double) As Double
            Dim AreaLoads As Boolean = True
            Dim ExternalWallToBuildingLoads As Boolean = True
            If Me.Deactivate >= 0 AndAlso i >= Me.Deactivate Then
                AreaLoads = False
                ExternalWallToBuildingLoads = Me.KeepExternalWalls
            End If

            Dim UnitSystem As Integer = Loading.GeneralInfo.UnitSystem
            ' With both sources switched off, nothing is computed and 0 is returned.
            If AreaLoads = False And ExternalWallToBuildingLoads = False Then
                Return 0
            End If

            ' Distance limits start from a stored value and switch to a second stored value when
            ' the unit system code is above 1.
            Dim DistLimit As Double = BinaryResources.GetDouble(96)
            Dim DistLimitSoil As Double = BinaryResources.GetDouble(96)
            If Loading.GeneralInfo.UnitSystem > 1 Then
                DistLimit = BinaryResources.GetDouble(60)
                DistLimitSoil = BinaryResources.GetDouble(60)
            End If

            ' The X window passed to IsWithinZone spans DistLimit on each side of x; x 40 with
            ' DistLimit 15 gives 25 to 55.
            Dim MinBasementTopEL As Double = x - DistLimit
            Dim MaxBasementTopEL As Double = x + DistLimit

            Dim Stress As Double = 0
            If AreaLoads Then
                ' One-element arrays for the calculator: Px holds x, Pz holds z, Ptz holds y and
                ' Py holds DirectionToProject. The result returns in Pp(0).
                Dim Pp(0) As Double
                Dim Px(0) As Double
                Dim Py(0) As Double
                Dim Pz(0) As Double
                Dim Ptz(0) As Double

                Px(0) = x
                Pz(0) = z
                Ptz(0) = y
                Py(0) = DirectionToProject

                Dim PDD As Double = BinaryResources.GetDouble(9)
                Dim DD As Integer = BinaryResources.GetInt(16)

                ' For a unit system at or above a stored code, PDD is rescaled by the ratio of
                ' MaterialTable(1).L to the L of the row for this unit system.
                If UnitSystem >= BinaryResources.GetInt(3) Then PDD = BinaryResources.GetDouble(1) * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(UnitSystem - 1).L

                For Each sloads In Me.Triangles
                    ' And and AndAlso bind left to right, so IsWithinZone runs only for TYPE 0
                    ' triangles that have a surcharge.
                    If sloads.Surcharge IsNot Nothing And sloads.TYPE = 0 AndAlso sloads.IsWithinZone(x, z, TopSlabZ, DistLimit, DistLimitSoil, Me.ElevationPoints, MinBasementTopEL, MaxBasementTopEL) Then
                        sloads.Surcharge.Windex = -1

                        Call UniformSurchargeTools.CALC_UniformAreaSurchargeQz(i, Pp, Px, Ptz, Pz, Py, sloads.Surcharge, PDD, DD, LC.Cases(0).F_LP)
                        Stress += Pp(0)
                    End If
                Next
            End If


            If ExternalWallToBuildingLoads Then
                For Each sWall In Walls
                    Dim SF As FootingModule.Footing = sWall.Foot
                    Call SF.ReturnTransformedCenterCoord(x, y, 0, i)

                    Dim Fs As Double = LC.Cases(0).F_LP
                    ' iz is capped at the upper bound of the footing's IsActive array, so a later
                    ' stage reads the last entry. Stage 8 with bounds 0 to 5 uses 5.
                    Dim iz As Integer = Min(i, sWall.Foot.IsActive.GetUpperBound(0))
                    ' Footing_Sz3D gives the footing's vertical stress at the point, using
                    ' DirectionToProject, TopSlabZ, Loading and the F_LP factor of case 0.
                    Dim dStress As Double = FootingModule.Footing_Sz3D(sWall.Foot, iz, x, y, z, DirectionToProject, TopSlabZ, Loading, LC.Cases(0).F_LP)
                    Stress += dStress
                Next
            End If

            Return Stress
        End Function

        ''' <summary>
        ''' True when AveLocation lies inside the polygon of the project area's LocalNodes. The
        ''' nodes are read as they stand, so they must already be in local coordinates, as
        ''' RemoveStructuresOutsidePerimeter arranges.
        ''' </summary>
        Public Function StructuresLatLongInsidePerimeter(ByRef PA As AreaDetector.ProjectArea, ByRef FEMSettings As ProjectInfoHelper.ProjectInfo2) As Boolean
            If GeometryHelpers.PointInPolygon(PA.Shape.LocalNodes, AveLocation.X, AveLocation.Y) Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Removes each building whose centre lies outside the project area polygon. Nothing is
        ''' removed when the list is empty or the polygon has no more than a stored count of local
        ''' nodes.
        ''' </summary>
        Public Shared Sub RemoveStructuresOutsidePerimeter(ByRef PA As AreaDetector.ProjectArea, ByRef FEMSettings As ProjectInfoHelper.ProjectInfo2, ByRef Structures As List(Of Building))
            ''Removes Buildings if not inside the perimeters
            If Structures.Count = 0 Then Exit Sub
            ' Local coordinates are set from the global ones before any test, because
            ' StructuresLatLongInsidePerimeter compares against LocalNodes.
            PA.Shape.SetLocalCoordinatesFromGlobal(FEMSettings)

            If PA.Shape.LocalNodes.Count <= BinaryResources.GetInt(3) Then Exit Sub

            ' Walking backwards stops RemoveAt from shifting entries not yet visited. With five
            ' buildings, removing index 3 leaves indices 0 to 2 in place for the remaining steps.
            For i As Integer = Structures.Count - 1 To 0 Step -1
                If Structures(i).StructuresLatLongInsidePerimeter(PA, FEMSettings) = False Then
                    Structures.RemoveAt(i)
                End If

            Next
        End Sub
        ''' <summary>
        ''' Shifts the building up or down by dZ. This covers TopEL, each node and elevation point,
        ''' each triangle surcharge, and each wall's end nodes, top and base levels and footing base
        ''' elevation.
        ''' </summary>
        Public Sub MoveElevations(ByRef dZ As Double)
            Me.TopEL += dZ

            For i = 0 To Me.Nodes.Count - 1
                Call GeometryHelpers.MoveNodeZ(Me.Nodes(i), dZ)
            Next
            For i = 0 To Me.ElevationPoints.Count - 1
                Call GeometryHelpers.MoveNodeZ(Me.ElevationPoints(i), dZ)
            Next
            For Each sTriangle In Me.Triangles
                If sTriangle.Surcharge IsNot Nothing Then
                    Call sTriangle.Surcharge.MoveZ(dZ, 0, True)

                End If
            Next
            For Each sWall In Me.Walls
                sWall.StartNode.Z += dZ
                sWall.EndNode.Z += dZ

                sWall.TopEL += dZ
                sWall.BaseEL += dZ
                If sWall.Foot IsNot Nothing Then
                    sWall.Foot.BaseElevation += dZ
                End If
            Next
        End Sub
        ''' <summary>
        ''' Shifts the building in plan by (dx, dY). This covers the elevation points, footing
        ''' centres, wall end nodes, the X and Y arrays of TYPE 0 triangle surcharges, and
        ''' AveLocation. Radius is a distance and needs no change under a pure shift.
        ''' </summary>
        Public Sub MoveInPlan(ByRef dx As Double, ByRef dY As Double)
            For i = 0 To Me.ElevationPoints.Count - 1
                Call GeometryHelpers.MoveNode(Me.ElevationPoints(i), dx, dY)
            Next
            For Each sWall In Me.Walls
                ' The colon joins both footing assignments into the single-line If, so neither
                ' runs when Foot is Nothing.
                If sWall.Foot IsNot Nothing Then sWall.Foot.CenterX += dx : sWall.Foot.CenterY += dY
                Call GeometryHelpers.MoveNode(sWall.StartNode, dx, dY)
                Call GeometryHelpers.MoveNode(sWall.EndNode, dx, dY)
            Next
            For Each sTriangle As Triangle In Triangles
                If sTriangle.TYPE = 0 Then
                    If sTriangle.Surcharge IsNot Nothing Then
                        For j = 0 To sTriangle.Surcharge.X.GetUpperBound(0)
                            sTriangle.Surcharge.X(j) += dx
                            sTriangle.Surcharge.Y(j) += dY
                        Next
                    End If
                End If

            Next
            Call GeometryHelpers.MoveNode(Me.AveLocation, dx, dY)
        End Sub
        ''' <summary>
        ''' Applies MoveInPlan to each building with the same offset.
        ''' </summary>
        Public Shared Sub MoveAllStructuresPlan(ByRef Structures As List(Of Building), ByRef dx As Double, ByRef dy As Double)
            For Each sBuilding In Structures
                sBuilding.MoveInPlan(dx, dy)
            Next
        End Sub
        ''' <summary>
        ''' Applies the instance MoveElevations to each building with the same dZ.
        ''' </summary>
        Public Shared Sub MoveElevations(ByRef dZ As Double, ByRef Structures As List(Of Building))
            For Each sBuilding In Structures
                sBuilding.MoveElevations(dZ)
            Next
        End Sub
        ''' <summary>
        ''' Returns 0 when UseRightWall is False. Otherwise it rotates the centre into the section
        ''' frame about wall 0 and compares X: left of wall 0 gives 0, strictly between walls 0 and
        ''' 1 gives -1, and anything else gives 1. With walls at X 0 and 20, centres at -3, 8, 25
        ''' and exactly 0 give 0, -1, 1 and 1.
        ''' </summary>
        Public Function ApplicableToWallSimple(ByRef FEMAnalysis As SummaryTableBuilder.DesignSection) As Integer
            Dim Ret As Integer = 0
            If FEMAnalysis.UseRightWall Then
                Dim BLDGx As Double = Me.AveLocation.X
                Dim BLDGY As Double = Me.AveLocation.Y
                If FEMAnalysis.AngleFromY <> 0 Then
                    Call GeometryHelpers.Rotate_Coordinates(BLDGx, BLDGY, FEMAnalysis.Walls(0).MyWall.X, FEMAnalysis.Walls(0).MyWall.Y, -GeometryHelpers.ToRadians(FEMAnalysis.AngleFromY))

                End If

                If BLDGx < FEMAnalysis.Walls(0).MyWall.X Then
                    Ret = 0
                ElseIf BLDGx > FEMAnalysis.Walls(0).MyWall.X And BLDGx < FEMAnalysis.Walls(1).MyWall.X Then
                    Ret = -1
                Else
                    Ret = 1
                End If
            End If


            Return Ret
        End Function
        ''' <summary>
        ''' Returns -1 when the rotated centre X is at or left of SW.X, and 1 otherwise. The
        ''' rotation is still about wall 0 of the section, not about SW.
        ''' </summary>
        Public Function GetWallSide(ByRef SW As WallAnalysis.RetainingWall, ByRef FEMAnalysis As SummaryTableBuilder.DesignSection) As Integer
            Dim Ret As Integer = 1
            Dim BLDGx As Double = Me.AveLocation.X
            Dim BLDGy As Double = Me.AveLocation.Y
            ' The rotation works on local Double copies, so AveLocation itself is not changed.
            If FEMAnalysis.AngleFromY <> 0 Then
                Call GeometryHelpers.Rotate_Coordinates(BLDGx, BLDGy, FEMAnalysis.Walls(0).MyWall.X, FEMAnalysis.Walls(0).MyWall.Y, -GeometryHelpers.ToRadians(FEMAnalysis.AngleFromY))

            End If

            If BLDGx <= SW.X Then
                Ret = -1
            End If

            Return Ret
        End Function
        ''' <summary>
        ''' Builds WallDamageSummary from the entries of Me.Buildings. Damage indices start at -1
        ''' before any entry is merged through the two-argument SetMaxBLDGsettlementDamage. With
        ''' Buildings Nothing, the summary keeps the -1 indices and DZmax 0.
        ''' </summary>
        Public Sub SetCriticalBuildingDamageSummary()
            Dim CriticalDamage As New DamageModule.DamageResult
            CriticalDamage.DamageIndex_BoscardinCording = -1
            CriticalDamage.DamageIndex_Hogging = -1
            CriticalDamage.DamageIndex_Cr = -1
            CriticalDamage.DamageIndexMax = -1

            CriticalDamage.DZmax = 0
            If Me.Buildings IsNot Nothing Then
                For iWall As Integer = 0 To Me.Buildings.Count - 1
                    Dim DamageIndex As New DamageModule.DamageResult
                    DamageIndex = Me.Buildings(iWall).SetMaxBLDGsettlementDamage
                    CriticalDamage = Me.Buildings(iWall).SetMaxBLDGsettlementDamage(DamageIndex, CriticalDamage)
                Next
                ' DZmax is cleared after the merge, so it ends as the largest ReturnMaxSettlement
                ' found below. Each entry's own DZmax is stored on the way.
                CriticalDamage.DZmax = 0

                For iWall As Integer = 0 To Me.Buildings.Count - 1
                    Me.Buildings(iWall).DZmax = Me.Buildings(iWall).ReturnMaxSettlement
                    CriticalDamage.DZmax = Max(CriticalDamage.DZmax, Me.Buildings(iWall).DZmax)
                Next
            End If

            Me.WallDamageSummary = CriticalDamage
        End Sub
        ''' <summary>
        ''' Returns a text table with a stored number of rows and one column per entry of
        ''' Me.Buildings, plus a leading header column when Inclusive is True. Three entries give
        ''' columns 0 to 3 with headers in column 0, or columns 0 to 2 without headers.
        ''' </summary>
        Public Function GenerateDamageMaxSummaryForAllWalls(ByRef bl As ProjectInfoHelper.ProjectInfo2, Optional ByVal Inclusive As Boolean = True) As String(,)
            Dim ir As Integer = -1
            Dim It As Integer = Me.Buildings.Count - 1
            If Inclusive Then It += 1
            Dim mm(BinaryResources.GetInt(27) - 1, It) As String

            If Inclusive Then
                ir += 1

                mm(0, ir) = deprecatedEmpty
                mm(1, ir) = GeometryHelpers.ConfigTextTwelve & deprecatedInchTimes2 + deprecatedDeltaM
                mm(BinaryResources.GetInt(3), ir) = GeometryHelpers.ConfigTextTwelve & deprecatedInchTimes4 + deprecatedDeltaT
                mm(BinaryResources.GetInt(2), ir) = GeometryHelpers.ConfigTextTwelve & deprecatedNoInch + deprecatedGammaBar

                mm(BinaryResources.GetInt(15), ir) = GeometryHelpers.CaptionText
                mm(BinaryResources.GetInt(16), ir) = GeometryHelpers.ConfigTextThirteen & "/L"
                mm(BinaryResources.GetInt(17), ir) = GeometryHelpers.ConfigTextNine & "/L"
                mm(BinaryResources.GetInt(18), ir) = GeometryHelpers.ConfigTextNine & "r(%)"

                mm(BinaryResources.GetInt(19), ir) = deprecatedShape & bl.Finish & deprecatedBoundP
                mm(BinaryResources.GetInt(20), ir) = deprecatedShape & bl.Finish & deprecatedBoundT
                mm(BinaryResources.GetInt(21), ir) = deprecatedSigma & bl.Finish & deprecatedBoundPr
                mm(BinaryResources.GetInt(22), ir) = deprecatedSigma & bl.Finish & deprecatedBoundTr

                mm(BinaryResources.GetInt(23), ir) = deprecatedSufix
                mm(BinaryResources.GetInt(24), ir) = deprecatedPrefix
                mm(BinaryResources.GetInt(25), ir) = "Veryf"
                mm(BinaryResources.GetInt(26), ir) = "Veryf"
            End If


            Dim ddClass As New DamageModule.DamageAnalyzer


            ' Each entry's column holds its index and description, and its strain, rotation and
            ' shear values rounded to stored digits. It also holds Cp, Ct, CrPmax and CrTmax
            ' rounded to bl.Alignment + 1 digits, and the ReturnDamageCatDescribe text for four
            ' damage indices.
            For i As Integer = 0 To Me.Buildings.Count - 1
                Dim damage As New DamageModule.DamageResult
                damage = Me.Buildings(i).SetMaxBLDGsettlementDamage

                ir += 1
                mm(0, ir) = (i) & deprecatedDot & Me.Buildings(i).Describe
                mm(1, ir) = Math.Round(damage.HorizontalStrain, BinaryResources.GetInt(17))
                mm(BinaryResources.GetInt(3), ir) = Math.Round(damage.TotalStrain, BinaryResources.GetInt(17))
                mm(BinaryResources.GetInt(2), ir) = Math.Round(damage.PlanStrain, BinaryResources.GetInt(17))
                mm(BinaryResources.GetInt(15), ir) = Math.Round(damage.Beta, BinaryResources.GetInt(17))

                mm(BinaryResources.GetInt(16), ir) = Math.Round(damage.ROToutOfPlane, BinaryResources.GetInt(17))


                mm(BinaryResources.GetInt(17), ir) = Math.Round(damage.gammaMax, BinaryResources.GetInt(17))
                mm(BinaryResources.GetInt(18), ir) = Math.Round(damage.gammaAve, BinaryResources.GetInt(17))

                mm(BinaryResources.GetInt(19), ir) = Math.Round(damage.Cp, bl.Alignment + 1)
                mm(BinaryResources.GetInt(20), ir) = Math.Round(damage.Ct, bl.Alignment + 1)

                mm(BinaryResources.GetInt(21), ir) = Math.Round(damage.CrPmax, bl.Alignment + 1)
                mm(BinaryResources.GetInt(22), ir) = Math.Round(damage.CrTmax, bl.Alignment + 1)


                mm(BinaryResources.GetInt(23), ir) = ddClass.ReturnDamageCatDescribe(damage.DamageIndexMax)
                mm(BinaryResources.GetInt(24), ir) = ddClass.ReturnDamageCatDescribe(damage.DamageIndex_Cr)
                mm(BinaryResources.GetInt(25), ir) = ddClass.ReturnDamageCatDescribe(damage.DamageIndex_BoscardinCording)
                mm(BinaryResources.GetInt(26), ir) = ddClass.ReturnDamageCatDescribe(damage.DamageIndex_Hogging)

            Next
            Return mm
        End Function
        ''' <summary>
        ''' Sizes CM for every stage of the section, using wall 0 as origin and AngleFromY as
        ''' direction. It then places 2D loads for each building whose circle crosses the section
        ''' between ProjectInfo.Left and ProjectInfo.Right.
        ''' </summary>
        Public Shared Sub FEM_Place_AllStructures(ByRef FEMAnalysis As SummaryTableBuilder.DesignSection, ByRef Structures As List(Of Building), ByRef CM As LineLoadStage)
            Dim BLDGx As Double = FEMAnalysis.Walls(0).MyWall.X
            Dim BLDGY As Double = FEMAnalysis.Walls(0).MyWall.Y
            Dim FEMRotation As Double = GeometryHelpers.ToRadians(FEMAnalysis.AngleFromY)

            Dim iStg As Integer = FEMAnalysis.GetNumberOfStages

            CM.redimStgs(iStg)
            Dim edm As New List(Of String)
            For Each sBuilding In Structures
                If sBuilding.IntersectsWithCrossSection(BLDGx, BLDGY, FEMRotation, FEMAnalysis.ProjectInfo.Left, FEMAnalysis.ProjectInfo.Right) Then
                    ' An exception while placing one building is recorded in edm with the
                    ' building's name, and the remaining buildings are still placed.
                    Try
                        sBuilding.FEM_PLace_2D_Loads_AllStages(FEMAnalysis, CM)
                    Catch ex As Exception
                        edm.Add(sBuilding.Name & deprecatedEmpty & ex.ToString())
                    End Try
                End If
            Next
        End Sub
        ''' <summary>
        ''' Runs FEM_Place_2D_LOADS for stages 0 through GetNumberOfStages inclusive, skipping
        ''' stages where IsActive is False. A temporary user code is fetched for each stage.
        ''' </summary>
        Public Sub FEM_PLace_2D_Loads_AllStages(ByRef FEMAnalysis As SummaryTableBuilder.DesignSection, ByRef CM As LineLoadStage)
            Dim UCodeIndex As Integer = FEMAnalysis.Return_UserCodeIndex
            For iStg As Integer = 0 To FEMAnalysis.GetNumberOfStages
                If Me.IsActive(iStg) Then
                    Dim tUCode As New SoilCodeDefaults.SoilCodeSet
                    Call FEMAnalysis.Return_TempUserCode(iStg, tUCode)
                    Call FEM_Place_2D_LOADS(iStg, FEMAnalysis, tUCode, UCodeIndex, CM)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Adds this building's line loads to CM for stage i. Each cut TYPE 0 triangle and each
        ''' crossed footing adds one entry to each of the parallel lists Magnitudes, Y, StartX and
        ''' EndX. These lists grow together, so one index describes one load. xR holds
        ''' ProjectInfo.Left and xL holds ProjectInfo.Right.
        ''' </summary>
        Public Sub FEM_Place_2D_LOADS(ByRef i As Integer, ByRef FEMAnalysis As SummaryTableBuilder.DesignSection, ByRef LC As SoilCodeDefaults.SoilCodeSet, ByRef UserCodeIndex As Integer, ByRef CM As LineLoadStage)
            Dim FEMRotation As Double = GeometryHelpers.ToRadians(FEMAnalysis.AngleFromY)
            Dim xR As Double = FEMAnalysis.ProjectInfo.Left
            Dim xL As Double = FEMAnalysis.ProjectInfo.Right

            Dim PressureFactorValue As Double = ReturnLoadFactorSimpleFE(FEMAnalysis.Walls(0).Stages(i), LC, UserCodeIndex)
            Dim RI() As Double

            'FIND TRIANGLE INTERSECTED
            For Each sItem In Me.Triangles
                If sItem.Surcharge IsNot Nothing And sItem.TYPE = 0 Then
                    If sItem.Surcharge.InteresectedPointList(i, FEMAnalysis.Walls(0).MyWall.X, FEMAnalysis.Walls(0).MyWall.Y, FEMRotation, xR, xL, RI) Then
                        'place a pressure 
                        If RI IsNot Nothing Then
                            ' The load is the first surcharge value times the stage factor,
                            ' spanning stations RI(0) to RI(1).
                            Dim P As Double = sItem.Surcharge.LoadValues(0) * PressureFactorValue
                            Dim z As Double = sItem.Surcharge.Z(0)
                            Dim zSurface1 As Double = SurfaceCalculations.Y_SurfaceGeneral(i, RI(0), FEMAnalysis, CountryLookup.Project3D)

                            Dim zSurface2 As Double = SurfaceCalculations.Y_SurfaceGeneral(i, RI(1), FEMAnalysis, CountryLookup.Project3D)
                            ' The level is capped at the lower of the two ground surface values at
                            ' the ends. A surcharge at 12 over surfaces of 10.5 and 11 goes in at
                            ' 10.5.
                            z = Min(z, zSurface1)
                            z = Min(z, zSurface2)
                            CM.Magnitudes(i).Add(P)

                            CM.Y(i).Add(z)
                            ' Stations are rounded to a stored number of digits before being
                            ' stored.
                            CM.StartX(i).Add(Math.Round(RI(0), BinaryResources.GetInt(16)))
                            CM.EndX(i).Add(Math.Round(RI(1), BinaryResources.GetInt(16)))
                        End If


                    End If
                End If
            Next

            ' WP1 is the section origin at wall 0, and P2 receives each crossing point.
            Dim WP1 As New NodeTools.Node(False)
            WP1.X = FEMAnalysis.Walls(0).MyWall.X
            WP1.Y = FEMAnalysis.Walls(0).MyWall.Y
            Dim P2 As New NodeTools.Node(False)
            For Each sWall In Walls
                If GeometryHelpers.VectorLineSegmentIntersect(WP1, FEMRotation, sWall.StartNode, sWall.EndNode, P2, False) Then
                    'find intersecting points

                    If sWall.Foot IsNot Nothing Then
                        ' IntersectionPTSalongLine gives two stations along the section. The code
                        ' takes their Min and Max, so their order does not matter.
                        Dim PlAN As List(Of Double) = sWall.Foot.IntersectionPTSalongLine(FEMAnalysis.AngleFromY, WP1.X, WP1.Y)

                        If PlAN IsNot Nothing Then
                            ' A footing wholly outside the range is skipped by jumping to
                            ' Here112122. With xR 10 and xL 30, a footing from 32 to 40 is skipped
                            ' because its minimum of 32 is at least 30.
                            If Math.Round(Min(PlAN(0), PlAN(1)), BinaryResources.GetInt(16)) >= xL Then GoTo Here112122
                            If Math.Round(Max(PlAN(0), PlAN(1)), BinaryResources.GetInt(16)) <= xR Then GoTo Here112122
                            ' Pressure is the first footing pressure divided by the base area,
                            ' times the stage factor. 300 over 2 x 1.5 = 3 gives 100, and a factor
                            ' of 1.2 makes it 120.
                            Dim P As Double = sWall.Foot.Pressures(0) / (sWall.Foot.BaseWidthX * sWall.Foot.BaseWidthY) * PressureFactorValue
                            Dim z As Double = sWall.Foot.BaseElevation
                            CM.Magnitudes(i).Add(P)

                            Dim zSurface1 As Double = SurfaceCalculations.Y_SurfaceGeneral(i, PlAN(0), FEMAnalysis, CountryLookup.Project3D)

                            Dim zSurface2 As Double = SurfaceCalculations.Y_SurfaceGeneral(i, PlAN(1), FEMAnalysis, CountryLookup.Project3D)
                            z = Min(z, zSurface1)
                            z = Min(z, zSurface2)
                            CM.Y(i).Add(z)
                            ' Stations are clipped to the range, so a footing from 8 to 14 with xR
                            ' 10 is stored as 10 to 14.
                            CM.StartX(i).Add(Max(Math.Round(Min(PlAN(0), PlAN(1)), BinaryResources.GetInt(16)), xR))
                            CM.EndX(i).Add(Min(Math.Round(Max(PlAN(1), PlAN(0)), BinaryResources.GetInt(16)), xL))

Here112122:
                        End If

                    End If
                End If

            Next
        End Sub
        ''' <summary>
        ''' Uses F_LP of case e when the stage uses the soil code or multiple codes, and a stored
        ''' default otherwise. The Double is returned boxed as Object.
        ''' </summary>
        Public Function ReturnLoadFactorSimpleFE(ByRef si As StageListHelpers.StageSettings, ByRef LC As SoilCodeDefaults.SoilCodeSet, ByRef e As Integer) As Object
            Dim PressureFactorValue As Double
            If si.SoilCode_Use Then
                PressureFactorValue = LC.Cases(e).F_LP
                Dim faVOR As Double = LC.Cases(e).F_LPfavor
            ElseIf si.UseMultipleCodes Then
                PressureFactorValue = LC.Cases(e).F_LP
                Dim faVOR As Double = LC.Cases(e).F_LPfavor
            Else
                PressureFactorValue = BinaryResources.GetDouble(9)
            End If
            Return PressureFactorValue
        End Function
        Public Shared Sub RotateCoordList(ByRef CC As List(Of Building), ByRef AveLocation As NodeTools.Node, ByRef Radians As Double)
            For Each sBuilding In CC
                sBuilding.RotateCoord(AveLocation, Radians)
            Next
        End Sub
        ''' <summary>
        ''' Rotates elevation points, walls and triangles by Radians about the node passed in. The
        ''' AveLocation parameter hides the member of the same name.
        ''' </summary>
        Public Sub RotateCoord(ByRef AveLocation As NodeTools.Node, ByRef Radians As Double)
            GeometryHelpers.Rotate_CoordinatesMult(Me.ElevationPoints, AveLocation.X, AveLocation.Y, Radians)
            For Each sWall In Me.Walls
                sWall.RotateCoordinates(AveLocation, Radians)
            Next

            For Each sItem In Me.Triangles
                sItem.Rotate(AveLocation, Radians)
            Next
        End Sub
        ''' <summary>
        ''' Converts units. Lengths and levels are multiplied by u.L, the slab, footing, live and
        ''' dead loads by u.SectionModulus, and gWall by u.Gravity. With DoRound, lengths round to
        ''' u.h digits, loads to u.o and gWall to u.k. Elevation points, triangles and walls convert
        ''' through their own routines.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            CountryLookup.NodeList_ModifyUnits(Me.ElevationPoints, u, DoRound)
            ' Only the Z of each node is scaled here.
            For Each sNode In Me.Nodes
                sNode.Z *= u.L
            Next
            If DoRound Then
                For Each sNode In Me.Nodes
                    sNode.Z = Math.Round(sNode.Z, u.h)
                Next
            End If
            For Each sItem In Me.Triangles
                sItem.ModifyUnits(u, DoRound)
            Next
            Me.AveLocation.ModifyUnits(u.L, DoRound)
            Me.BaseEL *= u.L
            Me.BasementH *= u.L
            Me.qSLAB *= u.SectionModulus
            Me.qFOOT *= u.SectionModulus
            Me.LiveLoad *= u.SectionModulus
            Me.DeadLoad *= u.SectionModulus
            Me.gWall *= u.Gravity
            Me.TopEL *= u.L
            Me.Tslab *= u.L
            If DoRound Then
                Me.BaseEL = Math.Round(Me.BaseEL, u.h)
                Me.BasementH = Math.Round(Me.BasementH, u.h)
                Me.qSLAB = Math.Round(Me.qSLAB, u.o)
                Me.qFOOT = Math.Round(Me.qFOOT, u.o)
                Me.LiveLoad = Math.Round(Me.LiveLoad, u.o)
                Me.DeadLoad = Math.Round(Me.DeadLoad, u.o)
                Me.gWall = Math.Round(Me.gWall, u.k)

                Me.TopEL = Math.Round(Me.TopEL, u.h)
                Me.Tslab = Math.Round(Me.Tslab, u.h)
            End If
            For Each sWall In Me.Walls
                sWall.ModifyUnits(u, DoRound)
            Next
        End Sub
#Region "Forget"
        ''' <summary>
        ''' Returns the plan area of TYPE 0 surcharge triangles that touch the lowest elevation. If
        ''' that sum is 0, it falls back to all TYPE 0 triangles with surcharges, so a footprint
        ''' with no triangle at the lowest point still gets an area.
        ''' </summary>
        Public Function ReturnBaseArea() As Double
            Dim Ret As Double
            Dim BaseZ As Double = Me.ReturnBaseNodeZ()
            'take only triangles with points with BaseZ
            For Each sTriangle In Triangles
                If sTriangle.TYPE = 0 Then
                    If TriangleHasElevation(sTriangle, BaseZ) Then
                        If sTriangle.Surcharge IsNot Nothing Then
                            Ret += GeometryHelpers.Region_Area(sTriangle.Surcharge.X, sTriangle.Surcharge.Y, True)
                        End If
                    End If
                End If
            Next
            If Ret = 0 Then
                For Each sTriangle In Triangles
                    If sTriangle.TYPE = 0 Then
                        If sTriangle.Surcharge IsNot Nothing Then
                            Ret += GeometryHelpers.Region_Area(sTriangle.Surcharge.X, sTriangle.Surcharge.Y, True)
                        End If
                    End If
                Next
            End If
            Return Ret
        End Function
        ''' <summary>
        ''' Lowest Z among ElevationPoints, or 0 when there are none; Z values of 12, 9.5 and 10
        ''' give 9.5.
        ''' </summary>
        Public Function ReturnBaseNodeZ() As Double
            If Me.ElevationPoints.Count = 0 Then
                Return 0
            Else
                Dim minZ As Double = Me.ElevationPoints(0).Z
                For Each sPoints In Me.ElevationPoints
                    minZ = Min(minZ, sPoints.Z)
                Next
                Return minZ
            End If
        End Function
        ''' <summary>
        ''' True when any of the three vertices, looked up in ElevationPoints through N1, N2 and N3,
        ''' has a Z equal to BaseZ. Both values are rounded to a stored number of digits first, so
        ''' tiny floating differences do not break the match.
        ''' </summary>
        Public Function TriangleHasElevation(ByRef sTriangle As Triangle, ByRef BaseZ As Double) As Boolean
            If Math.Round(BaseZ, BinaryResources.GetInt(2)) = Math.Round(Me.ElevationPoints(sTriangle.N1).Z, BinaryResources.GetInt(2)) Then
                Return True
            ElseIf Math.Round(BaseZ, BinaryResources.GetInt(2)) = Math.Round(Me.ElevationPoints(sTriangle.N2).Z, BinaryResources.GetInt(2)) Then
                Return True
            ElseIf Math.Round(BaseZ, BinaryResources.GetInt(2)) = Math.Round(Me.ElevationPoints(sTriangle.N3).Z, BinaryResources.GetInt(2)) Then
                Return True
            End If
            Return False
        End Function
#End Region
    End Class
End Module
