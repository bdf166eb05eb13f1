' Turns the earth pressures on footing side walls into slab springs and point loads, and maps the
' slab-spring reactions back onto wall pressures. For each stage, SetPileCapSideWallPressures
' works on copies of the boring, soil layers and soil code. It computes surcharges, vertical
' stresses, active, at-rest and passive stresses, and seismic pressures, then scales them by
' soil-code factors. GenerateSoilSlabSpringForWallresult reads thrusts from one wall result to
' build a force-displacement curve shifted so the at-rest thrust sits at zero, and stores the
' active, at-rest and passive thrusts on the spring per stage.
' PassWallResultPressuresFromSlabSpringReaction adds the at-rest thrust back to the solved
' reaction and picks the pressure state from where it falls among those stored thrusts.
Imports DeepEx
Imports HelixVariables
Imports Microsoft.VisualBasic.CompilerServices
Imports Model3DGenerator.FEAModel
Imports Model3DGenerator.FEAModel.Abstract_classes

Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple
        ''' <summary>
        ''' Builds a multi-point force versus displacement curve for one wall result at stage MyN,
        ''' split into x and y parts by the cosine and sine of the angle held in RES.Thickness. TYPE
        ''' -1 gives a driving-only curve, 1 a resisting-only curve, and 0 a full curve through
        ''' active, at-rest and passive. Any other TYPE leaves l and m at zero, so no curve is
        ''' added. Returns Nothing when the wall data is missing or FoundB or the net thrust is not
        ''' positive.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringForWallresult(ByRef MyN As Integer, ByRef w As WallAnalysis.WallSolver, ByRef TYPE As Integer, ByRef SL As List(Of EarthPressure.SoilLayer2), ByRef nST As Integer) As slabSpring
            Dim t As New slabSpring
            If w Is Nothing Then Return Nothing
            If w.RES Is Nothing Then Return Nothing
            If w.RES.EL Is Nothing Then Return Nothing
            ' L1 is the last elevation index, so every thrust call below integrates over the whole
            ' wall from index 0.
            Dim L1 As Integer = w.RES.EL.GetUpperBound(0)
            Dim pth, pa, FoundB As Double
            Dim l, m As Double
            ' Thrusts are per unit length; multiplying by Spacing gives the force carried by this
            ' one spring.
            pth = w.AtRestLinearPressureThrust(MyN, 0, L1, -1) * w.Spacing
            ' FoundB is filled through AverageEval's ByRef argument, and B is its return value;
            ' both feed the two stiffness divisors below.
            Dim B As Double = w.AverageEval(MyN, 0, L1, -1, SL, FoundB)
            If FoundB <= 0 Then Return Nothing
            ' Kair and Kwall set how far the curve travels from at rest to active and from at rest
            ' to passive; for example B*FoundB = 24 gives Kair = 1 and Kwall = 4.8.
            Dim Kair As Double = B * FoundB / 24.0
            Dim Kwall As Double = B * FoundB * 0.6 / 3.0
            Dim Rot As Double = w.RES.Thickness
            Dim TX As New List(Of Double)
            Dim TY As New List(Of Double)
            Dim tKx As New List(Of Double)
            Dim tky As New List(Of Double)
            ' Sized before the cases run, because case 0 writes FKact, FKo and FKpass at index
            ' MyN.
            t.ResizeThrusts(nST)
            Select Case TYPE
                Case -1
                    TX.Add(0.0)
                    TY.Add(0.0)
                    tKx.Add(0.0)
                    tky.Add(0.0)

                    ' Adding pi reverses both direction cosines, so this driving curve points
                    ' opposite to the direction used by cases 0 and 1.
                    Rot += Math.PI
                    l = Math.Cos(Rot)
                    m = Math.Sin(Rot)
                    pa = pth - w.ActiveLinearPressureThrust(MyN, 0, L1, -1) * w.Spacing
                    If pa <= 0 Then Return Nothing
                    pa = pa * -1
                    ' Three points: the origin, 99% of the force at a displacement of FoundB/3,
                    ' and the full force at 100 times that displacement, which gives a nearly flat
                    ' plateau past the limit.
                    TX.Add(FoundB / 3 * l)
                    TX.Add(TX(1) * 100.0)
                    tKx.Add(0.99 * pa * l)
                    tKx.Add(pa * l)
                    TY.Add(FoundB / 3 * m)
                    TY.Add(TY(1) * 100.0)
                    tky.Add(0.99 * pa * m)
                    tky.Add(pa * m)
                Case 0
                    l = Math.Cos(Rot)
                    m = Math.Sin(Rot)
                    pa = w.ActiveLinearPressureThrust(MyN, 0, L1, -1) * w.Spacing
                    ' The unclamped active thrust is stored for the reaction check; only the curve
                    ' uses the 0.0001 floor.
                    t.FKact(MyN) = pa
                    pa = Math.Max(pa, 0.0001)
                    ' Kx is the displacement at which the active state is reached; for example pth
                    ' = 10, pa = 4 and Kair = 1 give Kx = 6.
                    Dim Kx As Double = (pth - pa) / Kair
                    t.FKo(MyN) = pth
                    ' The points run from +100 (active plateau) through Kx, the at-rest origin and
                    ' -ky to -100 (passive plateau), with force rising from pa through pth to pp.
                    TX.Add(100.0 * l)
                    tKx.Add(pa * l)
                    TX.Add(Kx * l)
                    tKx.Add(0.99 * pa * l)
                    TX.Add(0.0)
                    tKx.Add(pth * l)
                    TY.Add(100.0 * m)
                    tky.Add(pa * m)
                    TY.Add(Kx * m)
                    tky.Add(0.99 * pa * m)
                    TY.Add(0.0)
                    tky.Add(pth * m)
                    Dim pp As Double = w.PassiveLinearPressureThrust(MyN, 0, L1, -1) * w.Spacing
                    pp = Math.Max(pp, 0.0001)
                    t.FKpass(MyN) = pp
                    ' ky is the displacement on the other side needed to reach passive; for
                    ' example pp = 50, pth = 10 and Kwall = 4.8 give ky ≈ 8.33.
                    Dim ky As Double = (pp - pth) / Kwall
                    TX.Add(-ky * l)
                    tKx.Add(0.99 * pp * l)
                    TX.Add(-100.0 * l)
                    tKx.Add(pp * l)
                    TY.Add(-ky * m)
                    tky.Add(0.99 * pp * m)
                    TY.Add(-100.0 * m)
                    tky.Add(pp * m)
                    ' Subtracting pth from every force puts the at-rest point at zero force and
                    ' zero displacement; with the numbers above the forces become -6, -6.04, 0,
                    ' 39.5 and 40.
                    For i As Integer = 0 To tKx.Count - 1
                        tKx(i) += -pth * l
                        tky(i) += -pth * m
                    Next
                Case 1
                    TX.Add(0.0)
                    TY.Add(0.0)
                    tKx.Add(0.0)
                    tky.Add(0.0)
                    l = Math.Cos(Rot)
                    m = Math.Sin(Rot)
                    ' Only the passive capacity above the at-rest thrust is resisted; with no
                    ' excess, no spring is made.
                    Dim pp As Double = w.PassiveLinearPressureThrust(MyN, 0, L1, -1) * w.Spacing - pth
                    If pp <= 0 Then Return Nothing
                    ' Same three-point shape as the driving-only curve, with the net passive force
                    ' in place of the net active one.
                    TX.Add(FoundB / 3 * l)
                    TX.Add(TX(1) * 100.0)
                    tKx.Add(0.99 * pp * l)
                    tKx.Add(pp * l)
                    TY.Add(FoundB / 3 * m)
                    TY.Add(TY(1) * 100.0)
                    tky.Add(0.99 * pp * m)
                    tky.Add(pp * m)
            End Select
            ' The spring is placed at the wall result's plan position.
            t.xc = w.RES.x
            t.yc = w.RES.y
            ' A zero cosine means the wall has no x component, so no x curve is added;
            ' ResizeResults can run twice when both directions are present.
            If l <> 0 Then
                t.userdefinedx = True
                t.AdduserdefinedX(TX, tKx)
                t.ResizeResults(nST)
            End If
            If m <> 0 Then
                t.userdefinedy = True
                t.Adduserdefinedy(TY, tky)
                t.ResizeResults(nST)
            End If
            Return t
        End Function

        ''' <summary>
        ''' Collects one at-rest point load for each wall result of every footing link, taken about
        ''' the footing's mid-thickness elevation. Wall results with zero total thrust are skipped.
        ''' An inactive footing returns Nothing rather than an empty list.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringAtRestPointLoadFooting(ByRef MyN As Integer,
                                                                            ByRef F As FootingModule.Footing) As List(Of SlabPointLoad)
            If F.IsActive(MyN) = False Then Return Nothing
            Dim out As New List(Of SlabPointLoad)
            Dim myEl As Double = F.BaseElevation + F.Thickness / 2
            For Each w As FootingModule.FootingLink In F.FootingLinks
                For Each ww In w.RES

                    Dim HDR As SlabPointLoad = GenerateSoilSlabSpringAtRestPointLoad(MyN, ww, myEl)
                    If HDR Is Nothing = False Then out.Add(HDR)

                Next
            Next
            Return out
        End Function
        ''' <summary>
        ''' Sums the at-rest, water, surcharge and earthquake thrusts over the full wall height. It
        ''' turns the total into a horizontal force and a moment about ELbase, split into x and y by
        ''' the angle in RES.Thickness.
        ''' </summary>
        Public Shared Function GenerateSoilSlabSpringAtRestPointLoad(ByRef MyN As Integer,
                                                                     ByRef w As WallAnalysis.WallSolver,
                                                                     ByRef ELbase As Double) As SlabPointLoad
            Dim L1 As Integer = w.RES.EL.GetUpperBound(0)
            Dim pth As Double = w.AtRestLinearPressureThrust(MyN, 0, L1, -1) * w.Spacing
            Dim ph2o As Double = w.WaterLinearPressureThrust(MyN, 0, L1, -1) * w.Spacing
            Dim psur As Double = w.SurchargeLinearPressureThrust(MyN, 0, L1) * w.Spacing
            Dim plateq As Double = w.EarthquakeLinearPressureThrust(MyN, 0, L1) * w.Spacing
            pth += ph2o + psur + plateq
            If pth = 0 Then Return Nothing
            ' For example, pth = 20 acting at ELthrust = -1 with ELbase = -2 gives Mbase = 20; a
            ' thrust centre below ELbase gives a negative moment.
            Dim ELthrust As Double = w.TotalForceMomentCenter(MyN, False, 0)
            Dim Mbase As Double = pth * (ELthrust - ELbase)
            Dim Rot As Double = w.RES.Thickness
            Dim l As Double = Math.Cos(Rot)
            Dim m As Double = Math.Sin(Rot)
            Return New SlabPointLoad(pth * l,
                                          pth * m,
                                          Mbase * l,
                                          Mbase * m,
                                          0, 0, w.RES.x, w.RES.y, False, 0)
        End Function

        ''' <summary>
        ''' Runs only when side walls are used; the stage loop includes GetNumberOfStages itself as
        ''' the last index.
        ''' </summary>
        Public Shared Sub CalculateMobilizedSoilStressesFromSlabSpringsForFooting(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection)
            If F.UseSideWalls = False Then Exit Sub
            For s As Integer = 0 To DS.GetNumberOfStages()
                If F.IsActive(s) = False Then Continue For
                CalculateMobilizedSoilStressesFromSlabSpringsForFootingBase(F, s)
            Next
        End Sub
        ''' <summary>
        ''' Springs with a negative SideIndex or WresIndex are skipped. Each spring has its own Try,
        ''' so an exception for one spring is caught and ignored and the rest are still processed.
        ''' </summary>
        Public Shared Sub CalculateMobilizedSoilStressesFromSlabSpringsForFootingBase(ByRef F As FootingModule.Footing, ByRef MyN As Integer)
            For Each s In F.SlabSprings
                Try
                    If s.SideIndex >= 0 And s.WresIndex >= 0 Then _
                        PassWallResultPressuresFromSlabSpringReaction(MyN, F.FootingLinks(s.SideIndex).RES(s.WresIndex), s)
                Catch ex As Exception

                End Try

            Next
        End Sub
        ''' <summary>
        ''' Rx and Ry are relative to at rest, because the spring curve was shifted by -pth. Adding
        ''' FKo along the wall direction recovers the absolute force. Only its magnitude Vz is
        ''' compared with the stored active, at-rest and passive thrusts to pick the pressure state.
        ''' </summary>
        Public Shared Sub PassWallResultPressuresFromSlabSpringReaction(ByRef MyN As Integer, ByRef w As WallAnalysis.WallSolver, ByRef v As slabSpring)
            Dim Rot As Double = w.RES.Thickness
            Dim Vx As Double = v.Rx(MyN) + (v.FKo(MyN) * Math.Cos(Rot))
            Dim Vy As Double = v.Ry(MyN) + (v.FKo(MyN) * Math.Sin(Rot))
            Dim Vz As Double = Math.Sqrt((Vx ^ 2) + (Vy ^ 2))
            If Vz <= v.FKact(MyN) Then
                Drive_Ka(MyN, w, -1, 0, w.NodeCount()) 'all Ka
            ElseIf Vz < v.FKo(MyN) And Vz > v.FKact(MyN) Then
                ' The fraction is measured relative to FKo; for example FKact = 4, FKo = 10 and Vz
                ' = 7 give dd = 0.3.
                Dim dd = ((Vz - v.FKact(MyN)) / v.FKo(MyN))
                Drive_KaKo(MyN, w, -1, dd) 'Ka +Ko
            ElseIf Vz = v.FKo(MyN) Then
                Drive_Ko(MyN, w, -1)
            ElseIf Vz > v.FKo(MyN) And Vz < v.FKpass(MyN) Then
                ' For example FKo = 10 and Vz = 30 give dd = 2.0.
                Dim dd = ((Vz - v.FKo(MyN)) / v.FKo(MyN))
                Resist_KoKp(MyN, w, -1, dd)
            Else
                ' Reached when Vz is at or above FKpass.
                Resist_Kp(MyN, w, -1, 0, w.NodeCount())
            End If
        End Sub
        ''' <summary>
        ''' Adds up the X and Y total forces of every side-wall result at stage MyN. When the
        ''' footing is inactive or has no side walls, the freshly created NODE is returned
        ''' unchanged.
        ''' </summary>
        Public Shared Function GetTotalSideWallLoad(ByRef F As FootingModule.Footing, ByRef MyN As Integer) As NodeTools.NODE
            Dim tot As New NodeTools.NODE()
            If F.IsActive(MyN) = False Then Return tot
            If F.UseSideWalls = False Then Return tot
            For Each w As FootingModule.FootingLink In F.FootingLinks
                For Each ww In w.RES
                    Dim t1 As New NodeTools.NODE
                    t1 = ww.CalculateTotalForceXY(MyN, 0)
                    tot.X += t1.X
                    tot.Y += t1.Y
                Next
            Next
            Return tot
        End Function
        ''' <summary>
        ''' Each component becomes a unit sign opposite to the load direction, with zero treated as
        ''' positive. A load along +X (angle 0) gives X = -1, and because sin 0 is 0, Y = -1 too.
        ''' </summary>
        Public Shared Function GetFootingDrivingDirectionsXY(ByRef F As FootingModule.Footing, ByRef MyN As Integer) As NodeTools.NODE
            Dim DirXY As New NodeTools.NODE
            Dim RotXY As Double = GetFootingLoadingDirection(F, MyN)
            DirXY.X = Math.Cos(RotXY)
            DirXY.Y = Math.Sin(RotXY)
            If DirXY.X = 0 Then DirXY.X = -1.0 Else If DirXY.X > 0 Then DirXY.X = -1.0 Else DirXY.X = 1.0
            If DirXY.Y = 0 Then DirXY.Y = -1.0 Else If DirXY.Y > 0 Then DirXY.Y = -1.0 Else DirXY.Y = 1.0
            Return DirXY
        End Function
        ''' <summary>
        ''' Zero load in both directions returns angle 0 without calling FindAnglefromX; otherwise
        ''' the angle is measured from the origin to the load vector.
        ''' </summary>
        Public Shared Function GetFootingLoadingDirection(ByRef F As FootingModule.Footing, ByRef MyN As Integer) As Double
            Dim xx As Double = F.GetLoadX(MyN, True)
            Dim yy As Double = F.GetLoadY(MyN, True)
            If xx = 0 And yy = 0 Then Return 0.0
            Dim xo As Double = 0.0
            Dim yo As Double = 0.0
            Return FindAnglefromX(xx, yy, xo, yo)
        End Function

        ''' <summary>
        ''' Sets up spring strength data for every side-wall result, using a boring copied by CopyTo
        ''' into a new local Boring. It also uses a stage list holding indices 0 through
        ''' GetNumberOfStages.
        ''' </summary>
        Public Shared Sub SetUpSideWallSlabSprings(ByRef DS As SummaryTableBuilder.DesignSection,
                                         ByRef F As FootingModule.Footing,
                                         ByRef P3 As CountryLookup.ProjectModel,
                                         ByRef MySL As List(Of EarthPressure.SoilLayer2),
                                         ByRef UserSoilCodeIndex1 As SoilCodeDefaults.SoilCodeSet)

            Dim LcBoring As New BoringHelpers.Boring(False)
            P3.Borings(DS.BoringIndex).CopyTo(LcBoring, False, False)
            Dim ScratchWriter As New FileUtilities.LogFile()
            Dim myList As New List(Of StageListHelpers.StageSettings)
            'temporary soil parameters and propertied used for spring calculations
            For i As Integer = 0 To DS.GetNumberOfStages()
                myList.Add(DS.Stages(i))
            Next

            For Each w In F.FootingLinks
                For Each u In w.RES
                    SetUp_SoilSpringStrengths(LcBoring, u, myList, DS.Water, MySL, UserSoilCodeIndex1,
                                              DS, False, 0, DS.UseCustomLineMode, False, ScratchWriter, P3.Borings, MySL, P3.SptRecords, P3.CptRecords, P3)
                Next
            Next

        End Sub
        ''' <summary>
        ''' Only ActiveSpringsA and ActiveSpringsB are set. A negative cosine of the wall angle
        ''' selects the other side for the surface-angle lookup. The angle is then scaled by the
        ''' absolute cosine; for example, Thickness = pi/3 halves it.
        ''' </summary>
        Public Shared Sub GenerateActivePassivePressuresForLeftSideWallResults(ByRef w As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection)

            Dim xx As Boolean = True

            If Math.Cos(w.RES.Thickness) < 0.0 Then xx = False
            Dim SurfaceAngle As Double = ModMain.SurfaceAngle_AtX(MyN, DS.Stages(MyN), xx, w.RES.x)
            SurfaceAngle *= Math.Abs(Math.Cos(w.RES.Thickness))
            For y As Integer = 0 To w.NodeCount()
                If w.ActiveSpringsA(y).IsActive(MyN) = True Then SetSoilSpringActiveAtRestPassive(MyN, SurfaceAngle, DS.Stages(MyN), w.ActiveSpringsA(y))
                If w.ActiveSpringsB(y).IsActive(MyN) = True Then SetSoilSpringActiveAtRestPassive(MyN, SurfaceAngle, DS.Stages(MyN), w.ActiveSpringsB(y))
            Next

        End Sub

        ''' <summary>
        ''' The wall angle is fixed at pi/2 and Beta at 0; Kp also takes the stage's EQ_ax and
        ''' EQ_az. Fr is used as radians, as Math.Sin expects.
        ''' </summary>
        Public Shared Sub SetSoilSpringActiveAtRestPassive(ByRef MyN As Integer, ByRef aSUR As Double, ByRef ST As StageListHelpers.StageSettings, ByRef s As SoilMath.SoilData2)
            Dim KangleA As Double = Math.PI / 2
            Dim Beta As Double = 0

            Dim Ka As Double = MODsoils.Coulomb_Ka(s.Fr(MyN), KangleA, aSUR, Beta, True, True)
            Dim Kp As Double = MODsoils.Lancellota_Kp(s.Fr(MyN), aSUR, Beta, True, True, ST.EQ_ax, ST.EQ_az)

            ' Active stress is reduced by cohesion and floored at zero; for example Ka = 0.33, Sv
            ' = 100 and c = 10 give 33 - 11.5 ≈ 21.5.
            s.Sa(MyN) = Math.Max((Ka * s.Sv(MyN)) - (2 * s.c(MyN) * Math.Sqrt(Ka)), 0)
            s.Sp(MyN) = (Kp * s.Sv(MyN)) + (2 * s.c(MyN) * Math.Sqrt(Kp))
            ' For example, Fr = 0.5236 (30 degrees) gives So = 0.5 * Sv.
            s.So(MyN) = (1 - Math.Sin(s.Fr(MyN))) * s.Sv(MyN)

        End Sub
        ''' <summary>
        ''' Does nothing for stages without EQ_Use. The sleeves are cloned once, and that one clone
        ''' list is shared by all wall results of the footing.
        ''' </summary>
        Public Shared Sub GenerateSeismicPressuresForSideWalls(ByRef F As FootingModule.Footing, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet)
            If DS.Stages(MyN).EQ_Use = False Then Exit Sub
            Dim MyTempSoils As New List(Of EarthPressure.SoilLayer2)
            For Each s As EarthPressure.SoilLayer2 In P3.Sleeves
                MyTempSoils.Add(s.Clone(False))
            Next
            For Each w In F.FootingLinks

                For Each ww In w.RES
                    GenerateSeismicPressuresForWallResults(ww, MyN, DS, P3, tempUserCode, MyTempSoils)

                Next
            Next


        End Sub
        Public Shared Sub GenerateSeismicPressuresForWallResults(ByRef w As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef MySoils As List(Of EarthPressure.SoilLayer2))

            ' The boring is chosen at the wall result's x position.
            Dim MyBoring = DS.BoringAtX(w.RES.x, MyN, P3.Sleeves)
            SeismicCalculations.EquilibriumSolver.Calculate_Seismic_Pres(MyN, w, DS.Stages(MyN), MyBoring, tempUserCode, False, Nothing, DS, MySoils, False, Nothing, Nothing, P3)


        End Sub
        ''' <summary>
        ''' First computes standard spring properties for every wall result, using the soil code for
        ''' stage 0 and copies of the stages, boring and sleeves. Only then does it run the
        ''' per-stage overload, which reads spring data on each wall result.
        ''' </summary>
        Public Shared Sub SetPileCapSideWallPressures(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel)
            If F.UseSideWalls = False Then Exit Sub 'no side walls
            Dim tempStages As New List(Of StageListHelpers.StageSettings)
            For i As Integer = 0 To DS.GetNumberOfStages()
                tempStages.Add(DS.Stages(i))
            Next
            Dim tempBoring As New BoringHelpers.Boring(False)
            P3.Borings(DS.BoringIndex).CopyTo(tempBoring, False, False)
            Dim tempSoils As New List(Of EarthPressure.SoilLayer2)
            For Each s As EarthPressure.SoilLayer2 In P3.Sleeves
                tempSoils.Add(s.Clone(False))
            Next


            Dim tempUserCode As New SoilCodeDefaults.SoilCodeSet 'setup default temp code
            DS.Return_TempUserCode(0, tempUserCode)
            For Each w In F.FootingLinks
                For Each u In w.RES
                    SetUp_SoilSpringStandardProperties(tempBoring, u, tempStages, DS.Water, tempSoils, DS,
                                                           True, 0, DS.UseCustomLineMode, Nothing, Nothing, P3, tempUserCode) 'do depth
                Next
            Next
            ' Inclusive loop, so the stage at index GetNumberOfStages is processed too.
            For i As Integer = 0 To DS.GetNumberOfStages()
                SetPileCapSideWallPressures(F, DS, P3, i)
            Next
        End Sub
        ''' <summary>
        ''' A per-stage pipeline that makes its own fresh copies of the boring and sleeves. The
        ''' order is surcharges, then water pressures and vertical stresses for each wall result,
        ''' then Sa, Sp and So, then seismic pressures. Soil-code factors come last, so they scale
        ''' the values computed in this pass.
        ''' </summary>
        Public Shared Sub SetPileCapSideWallPressures(ByRef F As FootingModule.Footing, ByRef DS As SummaryTableBuilder.DesignSection, ByRef P3 As CountryLookup.ProjectModel, ByRef MyN As Integer)
            Dim tempUserCode As New SoilCodeDefaults.SoilCodeSet 'setup default temp code
            DS.Return_TempUserCode(MyN, tempUserCode)
            Dim SoilCodeStrengthF As Double = 1.0 'all strengths are calculated using default strengthening factors
            Dim EarthQuakeActive As Boolean = False
            Dim tempBoring As New BoringHelpers.Boring(False)
            P3.Borings(DS.BoringIndex).CopyTo(tempBoring, False, False)
            Dim tempSoils As New List(Of EarthPressure.SoilLayer2)
            For Each s As EarthPressure.SoilLayer2 In P3.Sleeves
                tempSoils.Add(s.Clone(False))
            Next
            'Determine Surcharge over sidewall elements
            Dim SoilCodeIndex As Integer = DS.Return_CurrentUserSoilCode()
            CalculateStripSurchargesOnFootingSideWalls(MyN, F, DS, tempSoils, P3, SoilCodeIndex, tempUserCode, EarthQuakeActive, SoilCodeStrengthF)
            For Each w In F.FootingLinks
                For Each ww In w.RES
                    CalculateLEM_WaterPressuresAndVerticalStresses(MyN, ww, DS, DS.Stages(MyN), DS.Water, tempBoring, tempSoils, tempUserCode, DS.UseCustomLineMode, 0, DS.ProjectInfo, Nothing, P3)
                    'calculate side wall at-rest pressures 
                    GenerateActivePassivePressuresForLeftSideWallResults(ww, MyN, DS)
                Next

            Next
            GenerateSeismicPressuresForSideWalls(F, MyN, DS, P3, tempUserCode)
            AdjustSideWallPressuresForSoilCode(MyN, F, tempUserCode)

        End Sub
        ''' <summary>
        ''' Factors come from the first case of the soil code: passive uses F_RES, while active and
        ''' at-rest both use F_DriveEarth. A factor of exactly 1.0 skips that adjustment.
        ''' </summary>
        Public Shared Sub AdjustSideWallPressuresForSoilCode(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet)
            Dim LF_Kp As Double = tempUserCode.Cases(0).F_RES
            If LF_Kp <> 1.0 Then AdjustPassiveSoilPressuresDueToSoilCodeFooting(MyN, F, LF_Kp)
            Dim LF_Ka As Double = tempUserCode.Cases(0).F_DriveEarth
            If LF_Ka <> 1.0 Then AdjustActiveSoilPressuresDueToSoilCodeFooting(MyN, F, LF_Ka)
            If LF_Ka <> 1.0 Then AdjustAtRestSoilPressuresDueToSoilCodeFooting(MyN, F, LF_Ka)
        End Sub
        ''' <summary>
        ''' Passive stresses are divided by the factor; for example FS_RES = 1.5 multiplies Sp by
        ''' about 0.667.
        ''' </summary>
        Public Shared Sub AdjustPassiveSoilPressuresDueToSoilCodeFooting(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef FS_RES As Double)
            If FS_RES = 1.0 Then Exit Sub 'no adjusting necessary
            Dim LF As Double = 1 / FS_RES
            For Each w In F.FootingLinks
                For Each ww In w.RES
                    AdjustPassiveSoilPressuresDueToSoilCodeSoilSprings(ww, MyN, LF)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Scales Sp in place on all four spring arrays for nodes 0 through GetNd. A second call
        ''' without recomputing the pressures compounds the factor.
        ''' </summary>
        Public Shared Sub AdjustPassiveSoilPressuresDueToSoilCodeSoilSprings(ByRef w As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef LF As Double)
            For myy As Integer = 0 To w.GetNd()
                w.ActiveSpringsA(myy).Sp(MyN) *= LF
                w.ActiveSpringsB(myy).Sp(MyN) *= LF
                w.PassiveSpringsA(myy).Sp(MyN) *= LF
                w.PassiveSpringsB(myy).Sp(MyN) *= LF
            Next
        End Sub
        ''' <summary>
        ''' Active stresses are multiplied by the factor directly rather than by its inverse; for
        ''' example FS_DR = 1.2 raises Sa by 20%.
        ''' </summary>
        Public Shared Sub AdjustActiveSoilPressuresDueToSoilCodeFooting(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef FS_DR As Double)
            If FS_DR = 1.0 Then Exit Sub 'no adjusting necessary
            For Each w In F.FootingLinks
                For Each ww In w.RES
                    AdjustActiveSoilPressuresDueToSoilCodeSoilSprings(ww, MyN, FS_DR)
                Next
            Next
        End Sub
        ''' <summary>
        ''' Scales Sa in place on all four spring arrays for nodes 0 through GetNd; like the passive
        ''' case, repeated calls compound.
        ''' </summary>
        Public Shared Sub AdjustActiveSoilPressuresDueToSoilCodeSoilSprings(ByRef w As WallAnalysis.WallSolver, ByRef MyN As Integer, ByRef LF As Double)
            For myy As Integer = 0 To w.GetNd()
                w.ActiveSpringsA(myy).Sa(MyN) *= LF
                w.ActiveSpringsB(myy).Sa(MyN) *= LF
                w.PassiveSpringsA(myy).Sa(MyN) *= LF
                w.PassiveSpringsB(myy).Sa(MyN) *= LF
            Next
        End Sub
        ''' <summary>
        ''' Skips a factor of 1.0; otherwise it applies the at-rest adjustment to each wall result
        ''' of every footing link.
        ''' </summary>
        Public Shared Sub AdjustAtRestSoilPressuresDueToSoilCodeFooting(ByRef MyN As Integer, ByRef F As FootingModule.Footing, ByRef FS_DR As Double)
            If FS_DR = 1.0 Then Exit Sub 'no adjusting necessary
            For Each w In F.FootingLinks
                For Each ww In w.RES
                    AdjustAtRestSoilPressuresDueToSoilCodeSoilSprings(ww, MyN, FS_DR)
                Next
            Next
        End Sub

    End Class

End Module
