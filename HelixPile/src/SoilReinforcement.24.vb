Partial Friend Module SoilReinforcement
    ' Support.Type codes of the supports that carry thermal loads and an out-of-plane angle
    ' (0 tieback, 1 strut, 3 slab, as the support form lists them).
    Private Enum WallEnum
        IceDiscOrStr = 0
        GRID = 1
        SLAB = 3
    End Enum
    Public Class StrutChecker
        ''' <summary>
        ''' Generates the required output files for the one-slab design model
        ''' </summary>
        Public Sub GenerateFiles_OneSlabGeneral(ByRef g As SectionModule.ConcreteSection, ByRef Re_F As Boolean, ByVal DoVB6 As Boolean, ByVal T() As BeamLoadFunctions.BeamLoad, ByRef BuoyantStar As SlabDesign.ConcreteCheckResults, ByRef U() As SlabDesign.ConcreteCheckResults, ByRef CannotFindIterLoad As Boolean, ByRef FailedToConverge As Boolean, ByRef hwater As Double, ByRef PressureTot As Double, ByRef D As Double, ByRef LinesSol() As MaterialRoutines.Material, ByRef LinesRebar() As MaterialRoutines.Material, ByRef Slab As ConcreteCodeDefaults.ConcreteCode, ByRef p As ProjectInfoHelper.ProjectInfo2, ByVal ProjPath As String, ByVal Fil2 As String, ByRef NoFSErrors As Integer, ByRef NoWarnings As Integer, ByRef sc As FormulaFormatting.FractionBuilder)

            ' The slab check runs in a fixed order. It first sets material strengths on the
            ' working section SlabIn and builds the section envelope. It then takes two shear
            ' capacities, whose minimum becomes each U reaction, runs the reinforcement and
            ' spacing checks and, optionally, a crack-width check logged to a file. It ends with
            ' the moment and combined stress checks on T and U.
            Dim MinStressBar, DoneFinalRF As Boolean
            Dim Fyd2 As Double

            Dim sg As New ShearDesign.ShearCalculator
            Dim stressChecker As New StressCheckHelpers.SlabStressChecker

            'would have to be done for each SLS
            Dim BottomT(T.GetUpperBound(0)), TopT(T.GetUpperBound(0)), Axial(T.GetUpperBound(0)), AxialT(T.GetUpperBound(0)) As Double

            Dim SlabIn As SectionModule.ConcreteSection
            Dim MatIndex, gDIM As Integer
            Dim PHI_MAT, kt, vc, Vs, VTotal As Double
            Dim bCrackedGrid, Use2Way As Boolean
            Dim INp As BeamLoadFunctions.BeamLoad

            ' SlabIn starts as a new section and is passed to g.Copy before any of its fields are
            ' read; the remaining steps read SlabIn rather than g.
            SlabIn = New SectionModule.ConcreteSection(0)

            Dim sSlab As SectionAnalysis.SectionState
            sSlab = New SectionAnalysis.SectionState

            ' NoWarnings is the index into SlabDesign.MaterialCodes for every material lookup
            ' below, and it is also handed to the shear calculator as BarCount3.
            gDIM = NoWarnings

            ' ACI selects a resource index, EC2 selects 0, and any other code leaves MatIndex at
            ' 0; the result is stored in sg.LastStatus.
            If Slab.IsACI = True Then
                MatIndex = BinaryResources.GetInt(3)
            ElseIf Slab.IsEC2 = True Then
                MatIndex = 0
            End If

            sg.LastStatus = MatIndex
            sg.BarCount3 = gDIM

            g.Copy(SlabIn)

            ' For type 0 sections, web and flange are both set to the larger of the two; for
            ' example, web 300 and flange 1000 both become 1000.
            If SlabIn.Type = 0 Then
                SlabIn.WebThickness = Math.Max(SlabIn.WebThickness, SlabIn.FlangeWidth)
                SlabIn.FlangeWidth = SlabIn.WebThickness 'use full-width for now
            End If
            PHI_MAT = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)

            ' kt is computed first because the concrete design strength depends on it, and the
            ' steel design yield uses the same material entry.
            kt = sg.Return_kt(p, SlabDesign.MaterialCodes(gDIM))
            SlabIn.ConcreteDesignStrength = sg.Return_Fcd(SlabIn.ConcreteStrength, SlabDesign.MaterialCodes(gDIM).gConc, SlabDesign.MaterialCodes(gDIM).TensionStrength, kt)
            SlabIn.DesignSteelYield = sg.Return_Fyd(SlabDesign.MaterialCodes(gDIM), SlabIn.SteelYieldStrength, SlabDesign.MaterialCodes(gDIM).gSteel, p)

            'set up the steel and rebar materials for the slab
            sSlab.ConcMatIndex = SlabIn.ConcMatIndex
            sSlab.RebarMatIndex = SlabIn.RebarMatIndex
            ' SetFromConcreteSection must precede GenerateEnvelope, which works from the state
            ' built out of SlabIn and the two material lists.
            sSlab.SetFromConcreteSection(SlabIn, 0.0, True, True, True, 0, True, 1, LinesSol, LinesRebar, p)

            sSlab.GenerateEnvelope(LinesRebar, LinesSol, SlabIn, SlabDesign.MaterialCodes(gDIM), PHI_MAT, p, False, False, 0.0)
            'Below is to return the concrete factors
            Call GeometryHelpers.Array_Copy(sSlab.Strains, SlabIn.AxialLoads, 0.0)
            ' Strains go into SlabIn.AxialLoads and capacities into SlabIn.BarDiametersY, so later
            ' steps that read SlabIn see the envelope results in those arrays.
            Call GeometryHelpers.Array_Copy(sSlab.Capacities, SlabIn.BarDiametersY, 0.0)

            sc.Add_SimpleText("")
            INp.AxialForce = 0.0

            ' Both shear capacities are computed with a zero axial force and the same arguments,
            ' and the trace gets a blank line before each.
            vc = sg.ConcreteSection_ShearCapacity(SlabIn, SlabDesign.MaterialCodes(gDIM), sc, INp, False, bCrackedGrid, VTotal, Use2Way, p, True, PHI_MAT, 0.0, 0.0)
            INp.AxialForce = 0.0

            sc.Add_SimpleText("")
            Vs = sg.ConcreteSection_ShearCapacity(SlabIn, SlabDesign.MaterialCodes(gDIM), sc, INp, False, bCrackedGrid, VTotal, Use2Way, p, True, PHI_MAT, 0.0, 0.0)
            Dim ShearForce As Double

            'this parameter should mirror what happens in the optimization routine
            Dim piles As Double = hwater
            ' The reaction divisor is hwater, except for GFRP sections without steel beams, where
            ' it is 1.
            If SlabIn.UseGFRP And SlabIn.HasSteelBeams = False Then piles = 1.0

            For Int_One = 0 To U.GetUpperBound(0)
                ' Each entry of U gets the smaller shear capacity divided by that divisor in both
                ' Inertia and Radius; for example, vc 400, Vs 450 and hwater 2 give 200.
                ShearForce = Math.Min(vc, Vs)
                'Need to update the shear force reaction
                U(Int_One).Inertia = ShearForce / piles
                U(Int_One).Radius = U(Int_One).Inertia
            Next

            ' Without the flexural limit, only the spacing check is sure to run, because the
            ' minimum reinforcement step depends on DoneFinalRF. With the limit, minimum
            ' reinforcement, spacing and crack widths are all examined.
            If Slab.UsesFlexuralLimit = False Then
                If DoneFinalRF = True Then
                    Call SlabDesign.ShearCapSlab_ExamineMinReinforcement(g, Fyd2, p, MinStressBar, False, BuoyantStar.Ratio, BuoyantStar.Spacing)
                End If

                'just put this here....
                Slab.ExamineSlabShearSpacing(g, p, CannotFindIterLoad, MinStressBar, BuoyantStar, Slab)
            Else
                ' This branch passes DoVB6 on to the minimum reinforcement check, whereas the
                ' other branch passes False.
                Call SlabDesign.ShearCapSlab_ExamineMinReinforcement(g, Fyd2, p, MinStressBar, DoVB6, BuoyantStar.Ratio, BuoyantStar.Spacing)

                'just put this here....
                Slab.ExamineSlabShearSpacing(g, p, CannotFindIterLoad, MinStressBar, BuoyantStar, Slab)

                Dim ErrStr As String = ""
                ErrStr &= ""
                ' Crack-width failures are caught so that the moment checks below still run, and
                ' messages collect in ErrStr.
                Try
                    'check crack width
                    Slab.ExamineCrackWidthsSlab(g, T, BuoyantStar, U, Slab, ErrStr, Re_F, p, FailedToConverge, PressureTot, D, LinesRebar)
                Catch
                End Try
                ErrStr &= ""
                ErrStr &= ""

                ' A non-empty ErrStr is written to ProjPath & Fil2 through the resource file
                ' number. That number is closed first so that an earlier open handle does not
                ' block FileOpen, and each file step has its own Try.
                If ErrStr <> "" Then
                    Try
                        FileClose(BinaryResources.GetInt(169))
                    Catch
                    End Try
                    Try
                        FileOpen(BinaryResources.GetInt(169), ProjPath & Fil2 & "", CType(BinaryResources.GetInt(3), OpenMode))
                        WriteLine(BinaryResources.GetInt(169), ErrStr)
                    Catch
                    End Try
                    Try
                        FileClose(BinaryResources.GetInt(169))
                    Catch
                    End Try
                End If
            End If

            'ok, now redo the fixed-end and allowable moments
            stressChecker.SlabAllowableMoments_STRChecks(SlabIn, T, U)

            ' The combined checks run after the allowable-moment step, on the same SlabIn, T and
            ' U, with hwater added.
            stressChecker.Slab_CombinedSTRChecks(SlabIn, T, U, hwater, False)

        End Sub
        ''' <summary>
        ''' Redesigns the concrete section BGrid(SL.Index) for support SL. It finds the governing
        ''' stage across all calculated design sections, builds that stage's load combinations and
        ''' calls OptimizeConcreteSection. On success it reruns Update_SupportDesign for every
        ''' matching support and active stage. The result is the optimizer's Boolean, or False when
        ''' no stress ratio above zero was found.
        ''' </summary>
        Public Function Redesign_SlabSupport(ByRef SL As SoilReinforcement.Support, ByRef BGrid() As SectionModule.ConcreteSection, ByRef Com As String, ByRef Slab As ConcreteCodeDefaults.ConcreteCode, ByRef Nsize As Integer, ByRef Tunits As Integer, ByRef WallsColl() As SummaryTableBuilder.DesignSection, ByRef iSeisNum As Integer, ByRef i_SLB As Integer, ByRef Slb As String, ByRef CodeStr As String, ByRef rM As CountryLookup.ProjectModel) As Boolean

            'Return value will indicate if the design is ok (true) or not (false)

            'assume false to start
            Dim Bdiv As Boolean
            Bdiv = False

            Dim gDIM As Integer

            gDIM = SL.Index

            Dim DF As Double = 0.0
            Dim Sum As Double
            Dim Control As Double = 0.0

            Dim iROW, jCol, iCol As Integer

            Dim Ur As SoilCodeDefaults.SoilCodeSet
            Dim Loc, bdimension As String

            Dim pf(), UF(), VF(), Mx(), Myy(), T() As Double

            Dim MatInfo, iCode As Integer
            Dim Ms, jLoad, iStageCode, iSub, iPile As Integer

            Dim ConcMatIndex, RebarMatIndex As Integer

            Ur = New SoilCodeDefaults.SoilCodeSet(0)

            bdimension = ""

            iROW = -1
            jCol = -1
            iCol = -1

            ConcMatIndex = BGrid(gDIM).ConcMatIndex
            RebarMatIndex = BGrid(gDIM).RebarMatIndex

            Try

                ' Supports are matched by both Index and Type, so supports of other kinds that
                ' share an index are ignored.
                For i_LoadList = 0 To WallsColl.GetUpperBound(0)

                    If WallsColl(i_LoadList).IsCalculated = True Then
                        ' A failure within one section skips the rest of that section, but the
                        ' scan continues with the next one.
                        Try
                            Ms = WallsColl(i_LoadList).GetNumberOfStages()

                            For jLoad = 0 To WallsColl(i_LoadList).Supports2.Count - 1
                                If WallsColl(i_LoadList).Supports2(jLoad).Index = SL.Index And WallsColl(i_LoadList).Supports2(jLoad).Type = SL.Type Then

                                    ' Stages run from 0 to GetNumberOfStages inclusive. Only
                                    ' stages where SL itself is active count, even when reading
                                    ' another section's copy of the support.
                                    For iStageCode = 0 To Ms
                                        If SL.IsActive(iStageCode) = True Then

                                            DF = Math.Max(DF, WallsColl(i_LoadList).Supports2(jLoad).AxialForces(iStageCode))

                                            ' Control starts at 0, so only a positive stress ratio
                                            ' can govern, and the strict comparison keeps the
                                            ' first of equal maxima. The governing section,
                                            ' support and stage are stored in iCol, iROW and jCol.
                                            If WallsColl(i_LoadList).Supports2(jLoad).StressCheck(iStageCode) > Control Then
                                                iROW = jLoad
                                                iCol = i_LoadList
                                                jCol = iStageCode
                                                Control = WallsColl(i_LoadList).Supports2(jLoad).StressCheck(iStageCode)
                                                Sum = WallsColl(i_LoadList).Supports2(jLoad).FS_ULT(iStageCode)
                                            End If

                                        End If
                                    Next
                                End If
                            Next

                        Catch
                        End Try

                    End If
                Next

            Catch
            End Try

            ' iROW stays -1 when no ratio exceeded 0, and then Bdiv keeps its initial False.
            If iROW >= 0 Then
                Dim D1, D2 As Double

                'Ok just get max and min bar dimeter for compression investigation
                D1 = WallsColl(iCol).AnalysisSettings.SLB_MinBar.Diameter
                D2 = WallsColl(iCol).AnalysisSettings.SLB_MaxBar.Diameter

                Dim ExamineHighSeismicConfinement As Boolean

                ' High-seismic confinement is examined only when the section requests it and the
                ' governing stage uses earthquake loads.
                If WallsColl(iCol).ExamineHighSeismicReinfRequire = True Then
                    If WallsColl(iCol).Walls(0).Stages(jCol).EQ_Use = True Then
                        ExamineHighSeismicConfinement = True
                    End If
                End If

                ' The arrays pf, UF, VF, Mx, Myy and T are filled for the governing support and
                ' stage, and the loop below takes their bounds from pf.
                Call SummaryTableBuilder.DetermineSlabSupportCombinations(WallsColl(iCol).Supports2(iROW), jCol, pf, UF, VF, Mx, Myy, T, 1.0, 1.0, WallsColl(iCol).UseFE())

                Try
                    Dim ps(pf.GetUpperBound(0)) As BeamLoadFunctions.BeamLoad

                    Dim pM(pf.GetUpperBound(0)) As Double

                    ' Each combination becomes one BeamLoad with multiplier 1. pf maps to the
                    ' axial force, Mx and Myy to the moments, T to torsion, and UF and VF to the
                    ' two shears.
                    For iPile = 0 To pf.GetUpperBound(0)
                        pM(iPile) = 1.0

                        ps(iPile).AxialForce = pf(iPile)
                        ps(iPile).MomentX = Mx(iPile)
                        ps(iPile).MomentY = Myy(iPile)
                        ps(iPile).Torsion = T(iPile)

                        ps(iPile).ShearX = UF(iPile)
                        ps(iPile).ShearY = VF(iPile)
                    Next

                    Dim SIn As ShearDesign.ShearCalculator
                    SIn = New ShearDesign.ShearCalculator

                    ' The calculator takes the concrete code of the governing section, while the
                    ' project info passed to the optimizer comes from WallsColl(0).
                    SIn.PassConcreteCodeSettings(SlabDesign.MaterialCodes(WallsColl(iCol).ConcCodeIndex), WallsColl(iCol).ConcCodeIndex)

                    ' BGrid(gDIM) is passed ByRef, and the optimizer's Boolean becomes the return
                    ' value.
                    Bdiv = SIn.OptimizeConcreteSection(BGrid(gDIM), False, Slab, Nsize, ExamineHighSeismicConfinement, WallsColl(0).ProjectInfo, 0.0, False, pM, ps, D1, D2, rM.RebarSteel, rM.Concrete, Com, WallsColl(iCol).SizeStandard, False, False, 1, -1, BinaryResources.GetDouble(3), False)

                    If Bdiv = False Then

                    Else
                        For i_LoadList = 0 To WallsColl.GetUpperBound(0)
                            'ok, we need to recalculate the fails estimates and such

                            Ms = WallsColl(i_LoadList).GetNumberOfStages()

                            If WallsColl(i_LoadList).IsCalculated = True Then

                                ' MatInfo takes the first enabled code index from stage 0. When
                                ' multiple codes are off, it keeps whatever value it already had,
                                ' which starts at 0 and carries over between sections.
                                If WallsColl(i_LoadList).Walls(0).Stages(0).UseMultipleCodes = True Then
                                    For iCode = 0 To WallsColl(i_LoadList).Walls(0).Stages(0).MultCode.Count - 1
                                        If WallsColl(i_LoadList).Walls(0).Stages(0).Mult_Codes(iCode) = True Then
                                            MatInfo = WallsColl(i_LoadList).Walls(0).Stages(0).MultCode(iCode).CodeIndex
                                            Exit For
                                        End If
                                    Next
                                End If

                                Try
                                    For iSub = 0 To WallsColl(i_LoadList).Supports2.Count - 1

                                        If WallsColl(i_LoadList).Supports2(iSub).Type = SL.Type And WallsColl(i_LoadList).Supports2(iSub).Index = SL.Index Then

                                            For jLoad = 0 To Ms

                                                Try
                                                    ' Each active stage of SL gets a fresh temporary
                                                    ' code in Ur and a support design update. The wall
                                                    ' passed in is chosen through Supports2(iSeisNum),
                                                    ' not through the matched support.
                                                    If SL.IsActive(jLoad) = True Then

                                                        Call WallsColl(i_LoadList).Return_TempUserCode(jLoad, MatInfo, Ur)

                                                        Call Update_SupportDesign(jLoad,
                                                               WallsColl(i_LoadList).Supports2,
                                                               WallsColl(i_LoadList).MyWall(WallsColl(i_LoadList).Supports2(iSeisNum).WallIndex),
                                                               rM.Borings(WallsColl(i_LoadList).BoringIndex),
                                                               WallsColl(i_LoadList).ProjectInfo.UnitSystem,
                                                               rM.Sleeves,
                                                               Ur,
                                                               WallsColl(i_LoadList),
                                                               i_LoadList,
                                                               WallsColl(i_LoadList).UseCustomLineMode, False, Loc, bdimension, rM)

                                                    End If

                                                Catch
                                                    'they were not included in the analysis so ignore them
                                                End Try
                                            Next
                                        End If
                                    Next
                                Catch
                                End Try
                            End If
                        Next

                    End If
                Catch
                End Try

            End If

            Return Bdiv

        End Function
        ''' <summary>
        ''' Applies the single-stage thermal update to every support in the list; an empty list
        ''' returns at once.
        ''' </summary>
        Public Sub PassThermalLoadsToSupports(ByRef Supp As List(Of SoilReinforcement.Support), ByRef Int_Stage As Integer, ByRef rM As CountryLookup.ProjectModel)

            If Supp.Count = 0 Then Exit Sub

            For iSet = 0 To Supp.Count - 1
                Call PassThermalLoadsToSupport(Supp(iSet), Int_Stage, rM)
            Next

        End Sub

        ''' <summary>
        ''' Same loop as the overload above, but routed through the overload that can leave existing
        ''' grid results alone when bUseETemp is set.
        ''' </summary>
        Public Sub PassThermalLoadsToSupports(ByRef Supp As List(Of SoilReinforcement.Support), ByRef Int_Stage As Integer, ByRef bUseETemp As Boolean, ByRef rM As CountryLookup.ProjectModel)

            If Supp.Count = 0 Then Exit Sub

            For iSet = 0 To Supp.Count - 1
                Call PassThermalLoadsToSupport(Supp(iSet), Int_Stage, bUseETemp, rM)
            Next

        End Sub
        Public Sub PassThermalLoadsToSupportsAllStages(ByRef Supp As List(Of SoilReinforcement.Support), ByRef bUseETemp As Boolean, ByRef rM As CountryLookup.ProjectModel)

            Dim i_Stage As Integer

            ' Each support runs every stage up to the upper bound of its IsActive array, and an
            ' exception stops only that support's remaining stages.
            If Supp.Count = 0 Then Exit Sub

            For iSet = 0 To Supp.Count - 1
                'ok, do iterations

                Try
                    Dim k_Stage As Integer = Supp(iSet).IsActive.GetUpperBound(0)
                    For i_Stage = 0 To k_Stage
                        Call PassThermalLoadsToSupport(Supp(iSet), i_Stage, bUseETemp, rM)
                    Next
                Catch
                End Try
            Next

        End Sub
        Public Sub PassThermalLoadsToSupport(ByRef Sup As SoilReinforcement.Support, ByRef Int_Stage As Integer, ByRef rM As CountryLookup.ProjectModel)

            ' FxBasic snapshots the current axial force so that the thermal load is added to it. A
            ' second call for the same stage takes the raised force as its base; for example, 100
            ' plus Pthermal 20 gives 120, then 140.
            Sup.FxBasic(Int_Stage) = Sup.AxialForces(Int_Stage)

            If Sup.IsActive(Int_Stage) = True Then
                ' Only grid and slab supports (types 1 and 3) receive thermal loads; tiebacks,
                ' other types and inactive stages get Pthermal 0 with the axial force unchanged.
                If Sup.Type = WallEnum.GRID Or Sup.Type = WallEnum.SLAB Then
                    ' GENERAL sections use the hanger's main strut section and SPECIFIED sections
                    ' the corner record. Any other section type computes nothing new but still
                    ' adds the Pthermal already stored.
                    Select Case Sup.StrutSectionType
                        Case StrutSection.GENERAL
                            Call PassThermalToStrut(Int_Stage, Sup, rM.Hangers(Sup.Index).MainStrutSection, rM.GeneralInfo, Sup.MyXML(Int_Stage), rM)
                        Case StrutSection.SPECIFIED
                            Call PassThermalToStrut(Int_Stage, Sup, rM.Corners(Sup.Index), rM.GeneralInfo, Sup.MyXML(Int_Stage), rM)
                    End Select

                    Sup.AxialForces(Int_Stage) = Sup.FxBasic(Int_Stage) + Sup.Pthermal(Int_Stage)
                Else
                    Sup.Pthermal(Int_Stage) = 0.0
                End If
            Else
                Sup.Pthermal(Int_Stage) = 0.0
            End If

        End Sub
        Public Sub PassThermalLoadsToSupport(ByRef Sup As SoilReinforcement.Support, ByRef Int_Stage As Integer, ByRef bUseETemp As Boolean, ByRef rM As CountryLookup.ProjectModel)

            If bUseETemp = True Then
                Sup.FxBasic(Int_Stage) = Sup.AxialForces(Int_Stage)

                If Sup.IsActive(Int_Stage) = True Then
                    If Sup.Type = WallEnum.GRID Or Sup.Type = WallEnum.SLAB Then

                        ' A grid support with a nonzero ThermalE at this stage is left as it is:
                        ' FxBasic is refreshed, but neither Pthermal nor the axial force changes.
                        If Sup.ThermalE(Int_Stage) <> 0.0 And Sup.Type = WallEnum.GRID Then
                            'don't reinintialize the support
                        Else

                            ' Unlike the other overload, every section type other than SPECIFIED
                            ' uses the hanger's main strut section here.
                            Select Case Sup.StrutSectionType
                                Case StrutSection.SPECIFIED
                                    Call PassThermalToStrut(Int_Stage, Sup, rM.Corners(Sup.Index), rM.GeneralInfo, Sup.MyXML(Int_Stage), rM)
                                Case Else
                                    Call PassThermalToStrut(Int_Stage, Sup, rM.Hangers(Sup.Index).MainStrutSection, rM.GeneralInfo, Sup.MyXML(Int_Stage), rM)
                            End Select
                            Sup.AxialForces(Int_Stage) = Sup.FxBasic(Int_Stage) + Sup.Pthermal(Int_Stage)

                        End If

                    Else
                        Sup.Pthermal(Int_Stage) = 0.0
                    End If
                Else
                    Sup.Pthermal(Int_Stage) = 0.0
                End If
            Else
                ' Without bUseETemp, the plain overload does all the work.
                Call PassThermalLoadsToSupport(Sup, Int_Stage, rM)
            End If

        End Sub
        Public Sub PassThermalToStrut(ByRef Int_Stage As Integer, ByRef Sup As SoilReinforcement.Support, ByRef Str As StrutFunctions.StrutSection, ByRef g As ProjectInfoHelper.ProjectInfo2, ByRef Mat As FormulaFormatting.FractionBuilder, ByRef rM As CountryLookup.ProjectModel)

            ' Zero temperature gives zero thermal load without evaluating the section.
            If Sup.Temperature(Int_Stage) <> 0.0 Then
                Sup.Pthermal(Int_Stage) = ThermalStrutLoad(Int_Stage, Sup, Str, g, Mat, rM)
            Else
                Sup.Pthermal(Int_Stage) = 0.0
            End If

        End Sub
        Public Function ThermalStrutLoad(ByRef Int_Stage As Integer, ByRef s As SoilReinforcement.Support, ByRef Str As StrutFunctions.StrutSection, ByRef g As ProjectInfoHelper.ProjectInfo2, ByRef Mat As FormulaFormatting.FractionBuilder, ByRef rM As CountryLookup.ProjectModel) As Double

            Dim A, Ex, alpha_tx As Double

            A = Str.BeamData.A

            ' For double members, the area is multiplied by a resource factor, and the expansion
            ' coefficient is scaled by a second resource factor when UnitSystem is above 1.
            If Str.IsDoubleMember = True Then A = A * BinaryResources.GetDouble(11)

            alpha_tx = BinaryResources.GetDouble(238)
            If g.UnitSystem > 1 Then alpha_tx = alpha_tx * BinaryResources.GetDouble(239)

            Dim Lx As Double
            ' The support's BetaTemp is passed as the Beta factor, and the modulus comes from the
            ' first steel record whatever the section material.
            Lx = s.BetaTemp

            Ex = rM.Steel(0).ElasticModulus

            Return ThermalStrutLoadEq(A, Ex, alpha_tx, s.Lfree, s.Temperature(Int_Stage), g, Lx, Mat)

        End Function
        Public Function ThermalStrutLoadEq(ByRef Area As Double, ByRef Modulus As Double, ByRef alpha_t As Double, ByRef Length As Double, ByRef Temp As Double, ByRef Info As ProjectInfoHelper.ProjectInfo2, ByRef Beta As Double, ByRef DS As FormulaFormatting.FractionBuilder) As Double

            Dim delta_L, l, Pt As Double

            ' The force is built in three steps, each traced into DS: strain is alpha_t x Temp x
            ' Beta, stress is Modulus x strain, and force is stress x Area x Info.Ratio. For
            ' example, alpha_t 1.2E-5, Temp 20 and Beta 0.5 give a strain of 1.2E-4. With Modulus
            ' 200000 that is 24, and Area 5000 with Ratio 0.001 then gives 120. The sign follows
            ' Temp.
            l = alpha_t * Temp * Beta 'this computes a strain

            DS.Add_ThreeParameterMultiply("" & GeometryHelpers.ConfigTextTwelve, "[", "x", "]", GeometryHelpers.ConfigTextEleven, "x", GeometryHelpers.CaptionText, "x", Math.Round(alpha_t, BinaryResources.GetInt(19)), Math.Round(Temp, BinaryResources.GetInt(3)), Math.Round(Beta, BinaryResources.GetInt(2)), CStr(Math.Round(l, BinaryResources.GetInt(16))), "")

            delta_L = Modulus * l

            DS.Add_TwoParameterMultiply(GeometryHelpers.ConfigTextFour, "[", " x ", "]", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(delta_L, Info.Style + 1)), Info.Hardener)

            ' delta_L holds the stress from the previous step, and Info.Ratio is applied as a
            ' plain multiplier on stress times area.
            Pt = delta_L * Area * Info.Ratio

            DS.Add_TwoParameterMultiply("", "[", GeometryHelpers.ConfigTextFour, "]", "", "x", CStr(Math.Round(Pt, Info.Style)), Info.Material)

            Return Pt

        End Function

        ''' <summary>
        ''' Applies the out-of-plane correction to each support in the list; an empty list returns
        ''' at once.
        ''' </summary>
        Public Sub AdjustReactionForOutOfPlane(ByRef Sup As List(Of SoilReinforcement.Support))

            'out of plane adjustment for grid
            If Sup.Count = 0 Then Exit Sub
            For iSet = 0 To Sup.Count - 1
                Call AdjustReactionForOutOfPlane(Sup(iSet))
            Next

        End Sub
        Public Sub AdjustReactionForOutOfPlane(ByRef Sup As SoilReinforcement.Support)

            Dim AngleAdjust As Double = 1.0

            ' Types 0 through 3, including 2, are corrected by the cosine of AnglePlane after it
            ' is converted with two resource constants; any other type keeps factor 1.
            Select Case Sup.Type
                Case WallEnum.IceDiscOrStr To WallEnum.SLAB
                    AngleAdjust = Math.Cos(Sup.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))

                Case Else
                    AngleAdjust = 1.0
            End Select

            ' The forces are divided by the cosine; for example, a cosine of 0.8 gives factor
            ' 1.25, so 100 becomes 125. A cosine of exactly 1 leaves everything unchanged.
            If AngleAdjust <> 1.0 Then
                AngleAdjust = 1.0 / AngleAdjust

                For i2 = 0 To Sup.IsActive.GetUpperBound(0)
                    ' Only active stages are scaled, and FxBasic is scaled together with
                    ' AxialForces so that the basic and total forces stay in step.
                    If Sup.IsActive(i2) = True Then
                        Sup.AxialForces(i2) *= AngleAdjust
                        Sup.FxBasic(i2) *= AngleAdjust
                    End If
                Next

            End If

        End Sub
    End Class

End Module
