' Builds the earth-pressure springs on footing side walls stage by stage, and provides routines
' that set a spring's pressure R for one stage from its stored n, p or q values.
' SetPileCapSideWallPressures first sets up spring properties on every wall solver of every
' footing link. It then runs the stage overload for each stage, which adds strip surcharges, water
' pressures and vertical stresses, active and passive pressures, seismic pressures when the stage
' enables them, and finally the soil-code scaling. The scaling routines multiply q, n and p in
' place on all four spring arrays. The Drive_ and Resist_ routines write the ActiveSprings arrays
' when End_ is -1 and the PassiveSprings arrays when End_ is 1; any other End_ writes nothing.
Partial Friend Module SoilSpringSetup
    Partial Public Class MseCalculator

        ''' <summary>
        ''' Does nothing unless the stage's EQ_Use flag is set. One list built from Clone results is
        ''' shared by every wall solver on every footing link, so the seismic calculation never
        ''' receives DesignSoils.Sleeves itself.
        ''' </summary>
        Public Shared Sub GenerateSeismicPressuresForSideWalls(ByRef F As FootingModule.Footing, ByRef S As Integer, ByRef B As SummaryTableBuilder.DesignSection, ByRef DesignSoils As CountryLookup.ProjectModel, ByRef ProjSettings As SoilCodeDefaults.SoilCodeSet)
            If B.Stages(S).EQ_Use Then
                Dim StageBoring As New List(Of EarthPressure.SoilLayer2)
                For Each Pt As EarthPressure.SoilLayer2 In DesignSoils.Sleeves
                    StageBoring.Add(Pt.Clone(False, False))
                Next
                For Each fc As FootingModule.FootingLink In F.FootingLinks
                    For Each Res As WallAnalysis.WallSolver In fc.RES
                        GenerateSeismicPressuresForWallResults(Res, S, B, DesignSoils, ProjSettings, StageBoring)
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Looks up the boring that applies at the solver's x position for stage S, then passes the
        ''' solver, the stage settings and that boring to Calculate_Seismic_Pres.
        ''' </summary>
        Public Shared Sub GenerateSeismicPressuresForWallResults(ByRef Res As WallAnalysis.WallSolver, ByRef S As Integer, ByRef B As SummaryTableBuilder.DesignSection, ByRef DesignSoils As CountryLookup.ProjectModel, ByRef ProjSettings As SoilCodeDefaults.SoilCodeSet, ByRef StageBoring As List(Of EarthPressure.SoilLayer2))
            Dim CurrentBoring As BoringHelpers.Boring = B.BoringAtX(Res.RES.x, S, DesignSoils.Sleeves)
            Dim CurrErr As String
            SeismicCalculations.EquilibriumSolver.Calculate_Seismic_Pres(S, Res, B.Stages(S), CurrentBoring, ProjSettings, False, CurrErr, B, StageBoring, False, Nothing, Nothing, DesignSoils)
        End Sub

        ''' <summary>
        ''' Does nothing unless the footing uses side walls. Spring properties are set up once for
        ''' all stages before the per-stage loop, using the temporary user code for stage 0. Each
        ''' per-stage call then works on those springs.
        ''' </summary>
        Public Shared Sub SetPileCapSideWallPressures(ByRef F As FootingModule.Footing, ByRef B As SummaryTableBuilder.DesignSection, ByRef DesignSoils As CountryLookup.ProjectModel)
            If F.UseSideWalls Then
                Dim Stages As New List(Of StageListHelpers.StageSettings)
                ' The bound is inclusive, so GetNumberOfStages is treated as the last stage index,
                ' and stages 0 through that index are collected.
                For S As Integer = 0 To B.GetNumberOfStages()
                    Stages.Add(B.Stages(S))
                Next
                ' A new boring is filled from the section's boring through CopyTo, so set-up works
                ' on this object rather than on the entry in DesignSoils.Borings.
                Dim SideWallBoring As New BoringHelpers.Boring(False, False)
                DesignSoils.Borings(B.BoringIndex).CopyTo(SideWallBoring, False, False)
                Dim StageBoring As New List(Of EarthPressure.SoilLayer2)
                For Each Pt As EarthPressure.SoilLayer2 In DesignSoils.Sleeves
                    StageBoring.Add(Pt.Clone(False, False))
                Next
                Dim Sett As New SoilCodeDefaults.SoilCodeSet()
                B.Return_TempUserCode(0, Sett)
                For Each fc As FootingModule.FootingLink In F.FootingLinks
                    For Each Res As WallAnalysis.WallSolver In fc.RES
                        SetUp_SoilSpringStandardProperties(SideWallBoring, Res, Stages, B.Water(), StageBoring, B, True, 0, B.UseCustomLineMode, Nothing, Nothing, DesignSoils, Sett)
                    Next
                Next
                ' Each per-stage call reloads its own soil code and rebuilds its own boring and
                ' layer list.
                For T As Integer = 0 To B.GetNumberOfStages()
                    SetPileCapSideWallPressures(F, B, DesignSoils, T)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Builds every side-wall pressure for one stage in a fixed order: strip surcharges first,
        ''' then water pressures, vertical stresses and active and passive pressures for each
        ''' solver, then seismic pressures, and last the soil-code scaling. Because of this order,
        ''' the scaling multiplies the values produced earlier for this stage.
        ''' </summary>
        Public Shared Sub SetPileCapSideWallPressures(ByRef F As FootingModule.Footing, ByRef B As SummaryTableBuilder.DesignSection, ByRef DesignSoils As CountryLookup.ProjectModel, ByRef S As Integer)
            Dim Sett As New SoilCodeDefaults.SoilCodeSet()
            B.Return_TempUserCode(S, Sett)
            Dim GAMAwL As Double = BinaryResources.GetDouble(9)
            Dim GetCoeffAtX As Boolean = False
            Dim CurrentBoring As New BoringHelpers.Boring(False, False)
            DesignSoils.Borings(B.BoringIndex).CopyTo(CurrentBoring, False, False)
            Dim StageBoring As New List(Of EarthPressure.SoilLayer2)
            For Each Pt As EarthPressure.SoilLayer2 In DesignSoils.Sleeves
                StageBoring.Add(Pt.Clone(False, False))
            Next
            ' The user's current soil code index is passed only to the surcharge calculation.
            Dim SoilIndex As Integer = B.Return_CurrentUserSoilCode()

            CalculateStripSurchargesOnFootingSideWalls(S, F, B, StageBoring, DesignSoils, SoilIndex, Sett, GetCoeffAtX, GAMAwL)

            For Each fc As FootingModule.FootingLink In F.FootingLinks
                For Each Res As WallAnalysis.WallSolver In fc.RES
                    'Left side wall
                    CalculateLEM_WaterPressuresAndVerticalStresses(S, Res, B, B.Stages(S), B.Water(), CurrentBoring, StageBoring, Sett, B.UseCustomLineMode, 0, B.ProjectInfo, Nothing, Nothing, DesignSoils)
                    GenerateActivePassivePressuresForLeftSideWallResults(Res, S, B)
                Next
            Next

            ' Uses this stage's soil code Sett, not the stage-0 code used during set-up.
            GenerateSeismicPressuresForSideWalls(F, S, B, DesignSoils, Sett)

            AdjustSideWallPressuresForSoilCode(S, F, Sett)
        End Sub

        ''' <summary>
        ''' Reads two factors from the first case of the soil code: F_RES scales resisting values
        ''' (q), and F_DriveEarth scales both active (n) and at-rest (p) values. A factor equal to
        ''' BinaryResources.GetDouble(9) skips its adjustment. Example: with F_DriveEarth = 1.2,
        ''' every n and p for stage S is multiplied by 1.2, so n = 10 becomes 12. Sett.Cases must
        ''' hold at least one case.
        ''' </summary>
        Public Shared Sub AdjustSideWallPressuresForSoilCode(ByRef S As Integer, ByRef F As FootingModule.Footing, ByRef Sett As SoilCodeDefaults.SoilCodeSet)
            'Adjustment for passive pressures in the soil code.
            Dim KoCoeff As Double = Sett.Cases(0).F_RES
            If KoCoeff <> BinaryResources.GetDouble(9) Then
                AdjustPassiveSoilPressuresDueToSoilCodeFooting(S, F, KoCoeff)
            End If

            'Adjustment for active pressures in the soil code.
            Dim KoMult As Double = Sett.Cases(0).F_DriveEarth
            If KoMult <> BinaryResources.GetDouble(9) Then
                AdjustActiveSoilPressuresDueToSoilCodeFooting(S, F, KoMult)
                AdjustAtRestSoilPressuresDueToSoilCodeFooting(S, F, KoMult)
            End If
        End Sub

        ''' <summary>
        ''' Scales q by Ft, the resource value GetDouble(9) divided by KoCoeff, so a larger KoCoeff
        ''' gives smaller resisting values. Doubling KoCoeff halves Ft. A KoCoeff of zero makes Ft
        ''' non-finite under Double division.
        ''' </summary>
        Public Shared Sub AdjustPassiveSoilPressuresDueToSoilCodeFooting(ByRef S As Integer, ByRef F As FootingModule.Footing, ByRef KoCoeff As Double)
            If KoCoeff <> BinaryResources.GetDouble(9) Then
                Dim Ft As Double = BinaryResources.GetDouble(9) / KoCoeff
                For Each fc As FootingModule.FootingLink In F.FootingLinks
                    For Each Res As WallAnalysis.WallSolver In fc.RES
                        AdjustPassiveSoilPressuresDueToSoilCodeSoilSprings(Res, S, Ft)
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Multiplies q for stage S at nodes 0 through GetNd() inclusive, on both arrays of each
        ''' side. n, p, R and the other stages are left unchanged.
        ''' </summary>
        Public Shared Sub AdjustPassiveSoilPressuresDueToSoilCodeSoilSprings(ByRef Res As WallAnalysis.WallSolver, ByRef S As Integer, ByRef Ft As Double)
            For j As Integer = 0 To Res.GetNd()
                'Adjust the resisting plane pressures
                Res.ActiveSpringsA(j).q(S) *= Ft
                Res.ActiveSpringsB(j).q(S) *= Ft
                Res.PassiveSpringsA(j).q(S) *= Ft
                Res.PassiveSpringsB(j).q(S) *= Ft
            Next
        End Sub

        Public Shared Sub AdjustActiveSoilPressuresDueToSoilCodeFooting(ByRef S As Integer, ByRef F As FootingModule.Footing, ByRef KoCoeff As Double)
            If KoCoeff <> BinaryResources.GetDouble(9) Then
                For Each fc As FootingModule.FootingLink In F.FootingLinks
                    For Each Res As WallAnalysis.WallSolver In fc.RES
                        AdjustActiveSoilPressuresDueToSoilCodeSoilSprings(Res, S, KoCoeff)
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Multiplies n for stage S on all four arrays. Example: KoCoeff = 1.2 turns n = 10 into
        ''' 12, and a later Drive_Ka for this stage then writes R = 12 for an active spring.
        ''' </summary>
        Public Shared Sub AdjustActiveSoilPressuresDueToSoilCodeSoilSprings(ByRef Res As WallAnalysis.WallSolver, ByRef S As Integer, ByRef KoCoeff As Double)
            For j As Integer = 0 To Res.GetNd()
                'Adjust the driving plane pressures
                Res.ActiveSpringsA(j).n(S) *= KoCoeff
                Res.ActiveSpringsB(j).n(S) *= KoCoeff
                Res.PassiveSpringsA(j).n(S) *= KoCoeff
                Res.PassiveSpringsB(j).n(S) *= KoCoeff
            Next
        End Sub

        Public Shared Sub AdjustAtRestSoilPressuresDueToSoilCodeFooting(ByRef S As Integer, ByRef F As FootingModule.Footing, ByRef KoCoeff As Double)
            If KoCoeff <> BinaryResources.GetDouble(9) Then
                For Each fc As FootingModule.FootingLink In F.FootingLinks
                    For Each Res As WallAnalysis.WallSolver In fc.RES
                        AdjustAtRestSoilPressuresDueToSoilCodeSoilSprings(Res, S, KoCoeff)
                    Next
                Next
            End If
        End Sub

        ''' <summary>
        ''' Multiplies p for stage S on all four arrays. Drive_Ko, Resist_Ko and the blending
        ''' routines read p, so they see the scaled value when they run afterwards.
        ''' </summary>
        Public Shared Sub AdjustAtRestSoilPressuresDueToSoilCodeSoilSprings(ByRef Res As WallAnalysis.WallSolver, ByRef S As Integer, ByRef KoCoeff As Double)
            For j As Integer = 0 To Res.GetNd()
                'Adjust the at rest plane pressures
                Res.ActiveSpringsA(j).p(S) *= KoCoeff
                Res.ActiveSpringsB(j).p(S) *= KoCoeff
                Res.PassiveSpringsA(j).p(S) *= KoCoeff
                Res.PassiveSpringsB(j).p(S) *= KoCoeff
            Next
        End Sub

        ''' <summary>
        ''' Sets R to a blend from n toward p: R = |n + Mult*(p - n)| for active springs, and 0 for
        ''' inactive ones. Mult = 0 gives n and Mult = 1 gives p. Example: n = 10, p = 16 and Mult =
        ''' 0.5 give R = 10 + 0.5*6 = 13.
        ''' </summary>
        Public Shared Sub Drive_KaKo(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal End_ As Integer, ByRef Mult As Double)
            Dim j As Integer
            If End_ = -1 Then
                For j = 0 To Res.NodeCount
                    ' The IsActive factor zeroes inactive springs, and Math.Abs keeps R
                    ' non-negative whatever sign that factor or the blended value carries.
                    Res.ActiveSpringsA(j).R(S) = Math.Abs((Res.ActiveSpringsA(j).n(S) + Mult * (Res.ActiveSpringsA(j).p(S) - Res.ActiveSpringsA(j).n(S))) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                    Res.ActiveSpringsB(j).R(S) = Math.Abs((Res.ActiveSpringsB(j).n(S) + Mult * (Res.ActiveSpringsB(j).p(S) - Res.ActiveSpringsB(j).n(S))) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                Next
                ' Forces the B spring at the last node to zero, overriding whatever the loop wrote
                ' there. Every whole-range routine below does the same.
                Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                For j = 0 To Res.NodeCount
                    Res.PassiveSpringsA(j).R(S) = Math.Abs((Res.PassiveSpringsA(j).n(S) + Mult * (Res.PassiveSpringsA(j).p(S) - Res.PassiveSpringsA(j).n(S))) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                    Res.PassiveSpringsB(j).R(S) = Math.Abs((Res.PassiveSpringsB(j).n(S) + Mult * (Res.PassiveSpringsB(j).p(S) - Res.PassiveSpringsB(j).n(S))) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                Next
                Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' Scales the R already stored for stage S by Mult instead of recomputing it from n, p or
        ''' q, so the result is meaningful only after another routine has set R. Example: R = 8 with
        ''' Mult = 1.5 becomes 12, and a negative Mult still leaves R positive through Math.Abs.
        ''' </summary>
        Public Shared Sub Drive_KaMult(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal End_ As Integer, ByRef Mult As Double)
            Dim j As Integer
            If End_ = -1 Then
                For j = 0 To Res.NodeCount
                    Res.ActiveSpringsA(j).R(S) = Math.Abs(Mult * Res.ActiveSpringsA(j).R(S))
                    Res.ActiveSpringsB(j).R(S) = Math.Abs(Mult * Res.ActiveSpringsB(j).R(S))
                Next
                Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                For j = 0 To Res.NodeCount
                    Res.PassiveSpringsA(j).R(S) = Math.Abs(Mult * Res.PassiveSpringsA(j).R(S))
                    Res.PassiveSpringsB(j).R(S) = Math.Abs(Mult * Res.PassiveSpringsB(j).R(S))
                Next
                Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' Writes R = |p| for each active spring on the chosen side over nodes 0 to NodeCount, and
        ''' 0 for inactive ones.
        ''' </summary>
        Public Shared Sub Drive_Ko(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal End_ As Integer)
            Dim j As Integer
            If End_ = -1 Then
                For j = 0 To Res.NodeCount
                    Res.ActiveSpringsA(j).R(S) = Math.Abs(Res.ActiveSpringsA(j).p(S) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                    Res.ActiveSpringsB(j).R(S) = Math.Abs(Res.ActiveSpringsB(j).p(S) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                Next
                Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                For j = 0 To Res.NodeCount
                    Res.PassiveSpringsA(j).R(S) = Math.Abs(Res.PassiveSpringsA(j).p(S) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                    Res.PassiveSpringsB(j).R(S) = Math.Abs(Res.PassiveSpringsB(j).p(S) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                Next
                Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' Same as Drive_Ko but reads n, so R reflects any soil-code scaling already applied to n.
        ''' </summary>
        Public Shared Sub Drive_Ka(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal End_ As Integer)
            Dim j As Integer
            If End_ = -1 Then
                For j = 0 To Res.NodeCount
                    Res.ActiveSpringsA(j).R(S) = Math.Abs(Res.ActiveSpringsA(j).n(S) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                    Res.ActiveSpringsB(j).R(S) = Math.Abs(Res.ActiveSpringsB(j).n(S) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                Next
                Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                For j = 0 To Res.NodeCount
                    Res.PassiveSpringsA(j).R(S) = Math.Abs(Res.PassiveSpringsA(j).n(S) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                    Res.PassiveSpringsB(j).R(S) = Math.Abs(Res.PassiveSpringsB(j).n(S) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                Next
                Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' Writes R = |n| only between Xstart and Xend: the B spring at Xstart, both springs at the
        ''' nodes strictly between, and the A spring at Xend. Example: Xstart = 2 and Xend = 5 write
        ''' B(2), A(3), B(3), A(4), B(4) and A(5), while A(2), B(5) and every node outside the range
        ''' keep their values.
        ''' </summary>
        Public Shared Sub Drive_Ka(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal End_ As Integer, ByRef Xstart As Integer, ByRef Xend As Integer)
            Dim j As Integer
            If End_ = -1 Then
                j = Xstart
                Res.ActiveSpringsB(j).R(S) = Math.Abs(Res.ActiveSpringsB(j).n(S) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                For j = Xstart + 1 To Xend - 1
                    Res.ActiveSpringsA(j).R(S) = Math.Abs(Res.ActiveSpringsA(j).n(S) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                    Res.ActiveSpringsB(j).R(S) = Math.Abs(Res.ActiveSpringsB(j).n(S) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                Next
                j = Xend
                Res.ActiveSpringsA(j).R(S) = Math.Abs(Res.ActiveSpringsA(j).n(S) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                ' The last B spring is zeroed only when Xend is the upper bound of Res.RES.EL, so
                ' a range that ends earlier leaves it unchanged.
                If Res.RES.EL.GetUpperBound(0) = Xend Then Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                j = Xstart
                Res.PassiveSpringsB(j).R(S) = Math.Abs(Res.PassiveSpringsB(j).n(S) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                For j = Xstart + 1 To Xend - 1
                    Res.PassiveSpringsA(j).R(S) = Math.Abs(Res.PassiveSpringsA(j).n(S) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                    Res.PassiveSpringsB(j).R(S) = Math.Abs(Res.PassiveSpringsB(j).n(S) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                Next
                j = Xend
                Res.PassiveSpringsA(j).R(S) = Math.Abs(Res.PassiveSpringsA(j).n(S) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                If Res.RES.EL.GetUpperBound(0) = Xend Then Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' Uses the same node pattern as the ranged Drive_Ka but reads q. Unlike that routine, it
        ''' always zeroes the last B spring of the chosen side, even when Xend stops short of the
        ''' last node.
        ''' </summary>
        Public Shared Sub Resist_Kp(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal End_ As Integer, ByRef Xstart As Integer, ByRef Xend As Integer)
            Dim j As Integer
            If End_ = -1 Then
                j = Xstart
                Res.ActiveSpringsB(j).R(S) = Math.Abs(Res.ActiveSpringsB(j).q(S) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                For j = Xstart + 1 To Xend - 1
                    Res.ActiveSpringsA(j).R(S) = Math.Abs(Res.ActiveSpringsA(j).q(S) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                    Res.ActiveSpringsB(j).R(S) = Math.Abs(Res.ActiveSpringsB(j).q(S) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                Next
                j = Xend
                Res.ActiveSpringsA(j).R(S) = Math.Abs(Res.ActiveSpringsA(j).q(S) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                j = Xstart
                Res.PassiveSpringsB(j).R(S) = Math.Abs(Res.PassiveSpringsB(j).q(S) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                For j = Xstart + 1 To Xend - 1
                    Res.PassiveSpringsA(j).R(S) = Math.Abs(Res.PassiveSpringsA(j).q(S) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                    Res.PassiveSpringsB(j).R(S) = Math.Abs(Res.PassiveSpringsB(j).q(S) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                Next
                j = Xend
                Res.PassiveSpringsA(j).R(S) = Math.Abs(Res.PassiveSpringsA(j).q(S) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' Writes R = |p * KoMult| for active springs over all nodes. Example: p = 20 and KoMult =
        ''' 0.5 give R = 10.
        ''' </summary>
        Public Shared Sub Resist_Ko(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal KoMult As Double, ByVal End_ As Integer)
            Dim j As Integer

            If End_ = -1 Then
                For j = 0 To Res.NodeCount
                    Res.ActiveSpringsA(j).R(S) = Math.Abs(Res.ActiveSpringsA(j).p(S) * CInt(Res.ActiveSpringsA(j).IsActive(S)) * KoMult)
                    Res.ActiveSpringsB(j).R(S) = Math.Abs(Res.ActiveSpringsB(j).p(S) * CInt(Res.ActiveSpringsB(j).IsActive(S)) * KoMult)
                Next
                Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                For j = 0 To Res.NodeCount
                    Res.PassiveSpringsA(j).R(S) = Math.Abs(Res.PassiveSpringsA(j).p(S) * CInt(Res.PassiveSpringsA(j).IsActive(S)) * KoMult)
                    Res.PassiveSpringsB(j).R(S) = Math.Abs(Res.PassiveSpringsB(j).p(S) * CInt(Res.PassiveSpringsB(j).IsActive(S)) * KoMult)
                Next
                Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' Blends from p toward q: R = |p + Mult*(q - p)|. Example: p = 20, q = 60 and Mult = 0.25
        ''' give R = 20 + 0.25*40 = 30. Mult = 0 gives p, and Mult = 1 gives q.
        ''' </summary>
        Public Shared Sub Resist_KoKp(ByVal S As Integer, ByRef Res As WallAnalysis.WallSolver, ByVal End_ As Integer, ByRef Mult As Double)
            Dim j As Integer
            If End_ = -1 Then
                For j = 0 To Res.NodeCount
                    Res.ActiveSpringsA(j).R(S) = Math.Abs((Res.ActiveSpringsA(j).p(S) + Mult * (Res.ActiveSpringsA(j).q(S) - Res.ActiveSpringsA(j).p(S))) * CInt(Res.ActiveSpringsA(j).IsActive(S)))
                    Res.ActiveSpringsB(j).R(S) = Math.Abs((Res.ActiveSpringsB(j).p(S) + Mult * (Res.ActiveSpringsB(j).q(S) - Res.ActiveSpringsB(j).p(S))) * CInt(Res.ActiveSpringsB(j).IsActive(S)))
                Next
                Res.ActiveSpringsB(Res.NodeCount).R(S) = 0
            End If
            If End_ = 1 Then
                For j = 0 To Res.NodeCount
                    Res.PassiveSpringsA(j).R(S) = Math.Abs((Res.PassiveSpringsA(j).p(S) + Mult * (Res.PassiveSpringsA(j).q(S) - Res.PassiveSpringsA(j).p(S))) * CInt(Res.PassiveSpringsA(j).IsActive(S)))
                    Res.PassiveSpringsB(j).R(S) = Math.Abs((Res.PassiveSpringsB(j).p(S) + Mult * (Res.PassiveSpringsB(j).q(S) - Res.PassiveSpringsB(j).p(S))) * CInt(Res.PassiveSpringsB(j).IsActive(S)))
                Next
                Res.PassiveSpringsB(Res.NodeCount).R(S) = 0
            End If
        End Sub

        ''' <summary>
        ''' For each wall solver, selects the stage's active surcharges on the side the wall faces
        ''' and passes them to Calculate_StripSurcharges. Nothing runs when the footing is inactive
        ''' in stage S or the section has no surcharges.
        ''' </summary>
        Public Shared Sub CalculateStripSurchargesOnFootingSideWalls(ByRef S As Integer, ByRef F As FootingModule.Footing, ByRef B As SummaryTableBuilder.DesignSection, ByRef StageBoring As List(Of EarthPressure.SoilLayer2), ByRef DesignSoils As CountryLookup.ProjectModel, ByRef SoilIndex As Integer, ByRef Sett As SoilCodeDefaults.SoilCodeSet, ByRef GetCoeffAtX As Boolean, ByRef GAMAwL As Double)
            Dim XX(), ZZ() As Double
            Dim CurrErr As String
            If F.IsActive(S) AndAlso B.Surcharges.Count <> 0 Then
                F.GenerateCoordinatePath(XX, ZZ)
                Dim nnd As Integer = XX.GetUpperBound(0)
                ' Closes the footing path by appending a copy of its first point, so points 0..nnd
                ' become 0..nnd+1 with the last point equal to the first.
                ReDim Preserve XX(nnd + 1), ZZ(nnd + 1)
                XX(nnd + 1) = XX(0)
                ZZ(nnd + 1) = ZZ(0)
                ' Only the X component of the driving direction is used, converted to an integer
                ' with CInt.
                Dim DDIR As Integer = CInt(GetFootingDrivingDirectionsXY(F, S).X)
                For Each fc As FootingModule.FootingLink In F.FootingLinks
                    Dim PileCapSideWallTheta As Double
                    ' The wall angle comes from the first solver's ntf when the link has solvers.
                    ' Otherwise it is the angle between the link's end nodes plus a resource
                    ' offset.
                    If fc.RES.Count > 0 Then
                        PileCapSideWallTheta = fc.RES(0).RES.ntf
                    Else
                        PileCapSideWallTheta = GeometryHelpers.FindAnglefromX(fc.N1, fc.N2)
                        PileCapSideWallTheta += BinaryResources.GetDouble(84)
                    End If
                    For Each Res As WallAnalysis.WallSolver In fc.RES
                        Dim SurchList As New List(Of SurchargeCalculations.Surcharge)
                        ' Walls whose angle cosine is smaller in magnitude than the GetDouble(1)
                        ' threshold get no surcharge calculation at all.
                        If Math.Abs(Math.Cos(PileCapSideWallTheta)) >= BinaryResources.GetDouble(1) Then
                            ' A positive cosine keeps surcharges that start left of the wall (X1
                            ' below its x); otherwise the code keeps surcharges that end right of
                            ' it (X2 above its x). Example: with the wall at x = 5 and a surcharge
                            ' from 2 to 4, the surcharge is kept for a positive cosine because 2 <
                            ' 5, and dropped otherwise because 4 is not greater than 5.
                            If Math.Cos(PileCapSideWallTheta) > 0 Then 'Pressurizing left
                                For Each Sur As SurchargeCalculations.Surcharge In B.Surcharges
                                    If Sur.IsActive(S) AndAlso Sur.X1 < Res.XCoordinate() Then
                                        SurchList.Add(Sur)
                                    End If
                                Next
                            Else 'Pressurizing right
                                For Each Sur As SurchargeCalculations.Surcharge In B.Surcharges
                                    If Sur.IsActive(S) AndAlso Sur.X2 > Res.XCoordinate() Then
                                        SurchList.Add(Sur)
                                    End If
                                Next
                            End If

                            ' Runs only when at least one surcharge was selected. The boring at
                            ' the wall's x for the stage is looked up from the cloned layer list.
                            If SurchList.Count > 0 Then
                                Dim StripSurcharges As New FormulaFormatting.FractionBuilder
                                Dim CurrentBoring As BoringHelpers.Boring = B.BoringAtX(Res.XCoordinate(), S, StageBoring)
                                Calculate_StripSurcharges(S, Res, B.Stages(S), B, Sett, SoilIndex, CurrErr, DDIR, GetCoeffAtX, GAMAwL, False, True, False, False, StripSurcharges, B.FootingCount, CurrentBoring, StageBoring, Nothing, DesignSoils, SurchList)
                            End If
                        End If
                    Next

                Next

            End If
        End Sub

    End Class
End Module
