Imports System.Math

Partial Friend Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

        Sub SetStressPointBasicProperties(nodeStep As Integer, InputSoilData As BoringHelpers.Boring, ByVal zo As Integer, ByRef layerHint As Integer, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef NoGWlayer_selected_as_candidate As SoilCodeDefaults.SoilCodeSet, ByRef soilLayering As SummaryTableBuilder.DesignSection, ByRef StillLoadingFlag_for_Warning As Boolean, ByRef ShaftitoIsAcrossInterface As Boolean, ByRef ShaftinoIsAcrossInterface As Boolean, ByRef direction As String, ByRef z As PileResultCopier.StressPoint, forNegativeResistance As Boolean, ByRef projInfo As CodeTables.PileModel, ByRef ps_ As PileResultCopier.PileAnalysis, TrueDistributionSetMode As Boolean, legacyDrag As Double, ByRef CempStruct As CountryLookup.ProjectModel)

            ReDim z.c(zo + GetInt(0) - 1) ' points along pile length (and depth below top of pile!!!)
            ReDim z.XCoord(zo + GetInt(0) - 1)
            ReDim z.YCoord(zo + GetInt(0) - 1)
            ReDim z.ZCoord(zo + GetInt(0) - 1)
            ReDim z.z(zo + GetInt(0) - 1)
            ReDim z.aa(zo + GetInt(0) - 1)
            ReDim z.ab(zo + GetInt(0) - 1)
            ReDim z.IsPinned(zo + GetInt(0) - 1)
            ReDim z.ThicknessOfEquivalentLayer(zo + GetInt(0) - 1)
            ReDim z.UpperLayerIndex(zo + GetInt(0) - 1)
            ReDim z.PileEccentricityRatio(zo + GetInt(0) - 1)
            ReDim z.a(zo + GetInt(0) - 1)
            ReDim z.SVeff(zo + GetInt(0) - 1)
            ReDim z.SVtot(zo + GetInt(0) - 1)
            ReDim z.FrictionResistance(zo + GetInt(0) - 1)
            ReDim z.d(zo + GetInt(0) - 1)
            ReDim z.PointValue4(zo + GetInt(0) - 1)
            ReDim z.PointValue6(zo + GetInt(0) - 1)
            ReDim z.h(zo + GetInt(0) - 1)
            ReDim z.k(zo + GetInt(0) - 1)
            ReDim z.q(zo + GetInt(0) - 1)
            ReDim z.PorePressure(zo + GetInt(0) - 1)
            ReDim z.SoilLayers(zo + GetInt(0) - 1)
            ReDim z.OverConsolidationRatio(zo + GetInt(0) - 1)
            Dim pileBetaAlpha As Double

            ReDim Preserve z.i(zo + GetInt(0) - 1)
            ReDim Preserve z.j(zo + GetInt(0) - 1)
            ReDim Preserve z.l(zo + GetInt(0) - 1)
            ReDim Preserve z.m(zo + GetInt(0) - 1)
            ReDim Preserve z.n(zo + GetInt(0) - 1)

            ReDim z.MyXML(zo + GetInt(0) - 1)
            ReDim z.PYpileRES(zo + GetInt(0) - 1)

            ReDim z.PYResponsesP(zo + GetInt(0) - 1)
            ReDim z.PYResponsesR(zo + GetInt(0) - 1)

            ReDim z.LateralValue1(zo + GetInt(0) - 1)
            ReDim z.LateralValue2(zo + GetInt(0) - 1)
            ReDim z.OverburdenIntensity(zo + GetInt(0) - 1)
            ReDim z.LateralValue3(zo + GetInt(0) - 1)

            ReDim z.SptN60(zo + GetInt(0) - 1)
            ReDim z.SptN60(zo + GetInt(0) - 1)

            ReDim z.w(zo + GetInt(0) - 1)
            ReDim z.PointValue14(zo + GetInt(0) - 1)
            ReDim z.PointValue15(zo + GetInt(0) - 1)

            ReDim z.LateralResult4(zo + GetInt(0) - 1)
            ReDim z.ap(zo + GetInt(0) - 1)
            ReDim z.aq(zo + GetInt(0) - 1)
            ReDim z.ar(zo + GetInt(0) - 1)
            ReDim z.[as](zo + GetInt(0) - 1)
            ReDim z.PYResponsesAt(zo + GetInt(0) - 1)
            Dim nhLayerArray(zo + GetInt(0) - 1) As Double
            pileBetaAlpha = GetDouble(86)
            Dim Diameter As Double
            If layerHint = GetInt(0) Then
                pileBetaAlpha = GetDouble(9) / soilLayering.ProjectInfo.Offset
                Diameter = GetDouble(235)
            Else
                pileBetaAlpha = GetDouble(9) / soilLayering.ProjectInfo.Offset
                Diameter = soilLayering.ProjectInfo.Offset
                If layerHint = GetInt(16) Then Diameter = soilLayering.ProjectInfo.Offset * GetDouble(236)
            End If
            Dim BORI As Double = projInfo.Angle * GetDouble(10) / GetDouble(90)
            SetStressPointMesh(z, zo, projInfo, legacyDrag, ps_)


            Dim PileQwaterBelowGWT As Double = SurfaceCalculations.Y_SurfaceGeneral(nodeStep, projInfo.CoordX, soilLayering)
            Dim i As Integer, j As Integer
            Dim waterElevation As Double
            Dim DistAboveGround As Integer
            Dim Water_u As Double
            Dim SV_E_zero As Double = 0
            Dim layerIndex As Integer

            If TrueDistributionSetMode Then
                i = GetInt(1)
                waterElevation = FlowBoundaryHelpers.Water_EL(nodeStep, z.XCoord(i), soilLayering, DistAboveGround)
                Water_u = FlowBoundaryHelpers.Water_UatXYZ(nodeStep, soilLayering, z.XCoord(i), z.ZCoord(i), GetDouble(8), soilLayering.ProjectInfo)
                SV_E_zero = SurfaceCalculations.SVE(nodeStep, z.XCoord(i), z.ZCoord(i), waterElevation, Water_u, InputSoilData,
                                CBool(GetInt(1)), layerHint, layers, soilLayering,
                                CBool(GetInt(0)),
                                CBool(GetInt(1)),
                                SoilCodeDefaults.Columns(GetInt(1)),
                                CBool(GetInt(1)),
                                CempStruct)
            End If

            Try
                For i = GetInt(1) To zo Step GetInt(0) ' stressDeformationIncrements
                    z.w(i) = GetDouble(3)
                    z.MyXML(i) = New FormulaFormatting.FractionBuilder
                    Dim water_EL_i As Double = z.ZCoord(i)
                    waterElevation = FlowBoundaryHelpers.Water_EL(nodeStep, z.XCoord(i), soilLayering, DistAboveGround)
                    Water_u = FlowBoundaryHelpers.Water_UatXYZ(nodeStep, soilLayering, z.XCoord(i), z.ZCoord(i), GetDouble(8), soilLayering.ProjectInfo)
                    z.PorePressure(i) = Water_u

                    If ShaftitoIsAcrossInterface Then
                        soilLayering.SurfaceLines(GetInt(1)).GenerateEquivalentBoringAtX(nodeStep, z.XCoord(i), soilLayering, InputSoilData, layers, CempStruct)
                    End If

                    z.SVeff(i) = SurfaceCalculations.SVE(nodeStep, z.XCoord(i), z.ZCoord(i), waterElevation, Water_u, InputSoilData, CBool(GetInt(0)), layerHint, layers, soilLayering, CBool(GetInt(0)), CBool(GetInt(1)), SoilCodeDefaults.Columns(GetInt(1)), CBool(GetInt(1)), CempStruct) - SV_E_zero
                    z.SVtot(i) = z.SVeff(i) + Water_u


                    z.SoilLayers(i) = UnitConversions.SoilAt_XYZ(nodeStep, z.XCoord(i), z.ZCoord(i), soilLayering, InputSoilData, layers, NoGWlayer_selected_as_candidate, CBool(GetInt(1)), CBool(GetInt(1)), ShaftinoIsAcrossInterface, CBool(GetInt(1)), CempStruct)
                    layerIndex = UnitConversions.LayerAt_XYZ(nodeStep, z.XCoord(i), z.ZCoord(i), soilLayering.Stages(nodeStep), InputSoilData, soilLayering, CBool(GetInt(1)))

                    If layerIndex >= GetInt(1) Then
                        z.OverConsolidationRatio(i) = InputSoilData.OCR(layerIndex)
                    Else
                        z.OverConsolidationRatio(i) = GetDouble(9)
                    End If

                    z.FrictionResistance(i) = z.SoilLayers(i).FrictionAngle ' assign pardef information - friction angle and 'bond'
                    z.c(i) = z.SoilLayers(i).Cohesion / pileBetaAlpha

                    z.q(i) = Max(z.SoilLayers(i).Bond, GetDouble(8))
                Next
            Catch ex As Exception
                i = i
            End Try

        End Sub

        Function ReturnNorlundPileType(ByRef i As Integer, ByRef ignoreReductionOf_z As Boolean, ByRef formPile As CodeTables.PileModel)
            If formPile.IsHelical Then
                Return GetInt(1)
            Else
                Dim sectionType As Object = CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 63694), CallType.Get)
                If sectionType = GetInt(2) Then
                    If CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 58015), CallType.Get) = GetInt(1) Then
                        Return GetInt(16)
                    Else
                        ReturnNorlundPileType = GetInt(1)
                        If formPile.PileTipPlugCondition = 0 Then ReturnNorlundPileType = GetInt(16)
                        If ignoreReductionOf_z Then Return GetInt(17)
                    End If
                ElseIf sectionType = GetInt(15) Then
                    Return GetInt(0)
                ElseIf CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 57790), CallType.Get) = GetInt(0) Then
                    Return GetInt(3)
                Else
                    Return GetInt(1)
                End If
            End If
        End Function

        Sub DrilledPile_AdjustSideForBonds(nodeStep As Integer, InputSoilData As BoringHelpers.Boring, ByVal zo As Integer, ByRef layerHint As Integer, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef NoGWlayer_selected_as_candidate As SoilCodeDefaults.SoilCodeSet, ByRef soilLayering As SummaryTableBuilder.DesignSection, ByRef StillLoadingFlag_for_Warning As Boolean, ByRef ShaftitoIsAcrossInterface As Boolean, ByRef ShaftinoIsAcrossInterface As Boolean, ByRef direction As String, ByRef z As PileResultCopier.StressPoint, ByRef pyci_ As PileAnalysisModule3.PileAnalysisSettings, ByRef projInfo As CodeTables.PileModel)
            Dim i As Integer
            Dim intervalStressPtUpperBound As Integer = z.XCoord.GetUpperBound(GetInt(1))
            Dim Diameter As Double
            If projInfo.PileInstallMethod = GetInt(2) Or projInfo.PileInstallMethod = GetInt(0) Or projInfo.PileInstallMethod = GetInt(16) Then
                If layerHint = GetInt(0) Then
                    Diameter = GetDouble(235)
                Else
                    Diameter = soilLayering.ProjectInfo.Offset
                    If layerHint = GetInt(16) Then Diameter = soilLayering.ProjectInfo.Offset * GetDouble(236)
                End If
                For i = GetInt(1) To intervalStressPtUpperBound Step GetInt(0)
                    Dim zi As Double = StressPointDistanceFromStart(i, z)
                    Dim lpi As Integer
                    For j As Integer = GetInt(0) To projInfo.Sections.Count Step GetInt(0)
                        If projInfo.Sections(j - GetInt(0)).isWithIn(zi) Then
                            lpi = j - GetInt(0)
                            Exit For
                        End If
                    Next
                    If z.SoilLayers(i).SoilType = GetInt(16) Then
                        Dim IsRockBond As Boolean
                        If CallByName(CountryLookup.NonHelicalSections(projInfo.Sections(lpi).NonHelicalIndex), TextDecoder.Decode("", 59124), CallType.Get) = GetInt(1) Then
                            IsRockBond = CBool(GetInt(1))
                        ElseIf CallByName(CountryLookup.NonHelicalSections(projInfo.Sections(lpi).NonHelicalIndex), TextDecoder.Decode("", 59124), CallType.Get) = GetInt(3) Then
                            IsRockBond = CBool(GetInt(1))
                        ElseIf CallByName(CountryLookup.NonHelicalSections(projInfo.Sections(lpi).NonHelicalIndex), TextDecoder.Decode("", 59124), CallType.Get) = GetInt(0) Then
                            IsRockBond = CBool(GetInt(0))
                        End If

                        If IsRockBond Then
                            Select Case pyci_.DrilledPile_MethodSideRock
                                Case 0
                                    'NOTHING
                                Case 1
                                    IsRockBond = CBool(GetInt(0))
                                    z.c(i) = z.SoilLayers(i).Bond * Diameter
                                    z.FrictionResistance(i) = GetDouble(8)
                                Case 2 ' FHWA-IF-99-015 1999
                                    IsRockBond = CBool(GetInt(0))
                                    Dim rok As New PileCapacityMethods.PileCapacity
                                    Dim Qu As Double = z.SoilLayers(i).RockQu
                                    Dim QSIDEfactor As Double = rok.FHWA_Rock_Fsn(Qu, pyci_.DrilledPile_Cfactor_Rock, CountryLookup.Project3D.GeneralInfo, z.SoilLayers(i).RQD, z.SoilLayers(i).Rock_JointsOpen)
                                    z.c(i) = QSIDEfactor
                                    z.FrictionResistance(i) = GetDouble(8)
                                Case 3 ' RECO tool
                                    IsRockBond = CBool(GetInt(0))
                                    Dim rok As New PileCapacityMethods.PileCapacity
                                    Dim Qu As Double = z.SoilLayers(i).RockQu
                                    Dim fRecon As Double
                                    Dim Kfc As Double = CountryLookup.Concrete(GetInt(1)).Fc
                                    Try
                                        Dim tempNH As SectionModule.ConcreteSection = CallByName(CountryLookup.NonHelicalSections(z.ab(i)), TextDecoder.Decode("", 58374), CallType.Get)
                                        If tempNH IsNot Nothing Then Kfc = CountryLookup.Concrete(tempNH.ConcMatIndex).Fc
                                    Catch ex As Exception
                                    End Try
                                    fRecon = rok.FHWA_1999_RockQside(z.SoilLayers(i).RQD, Qu, Kfc, z.SoilLayers(i).Rock_JointsOpen, CountryLookup.Project3D.GeneralInfo)
                                    z.c(i) = fRecon
                                    z.FrictionResistance(i) = GetDouble(8)
                                Case 4 ' SALMAN 2024
                                    z.c(i) = z.SoilLayers(i).Bond * Diameter
                                    z.FrictionResistance(i) = GetDouble(8)

                                    Dim DrillingRateExchange As Double = SoilFormulas.BearingFormulas.Fs_RockSalman2024FromQu(z.SoilLayers(i), z.SoilLayers(i).RQD, z.SoilLayers(i).REC, CountryLookup.Project3D.GeneralInfo, z.MyXML(i), pyci_.SalmanDontLimitTCPto2INCH)
                                    If DrillingRateExchange >= GetDouble(8) Then
                                        z.c(i) = DrillingRateExchange
                                    End If

                                Case 5
                                    IsRockBond = CBool(GetInt(0))
                                    z.c(i) = z.SoilLayers(i).Bond * Diameter
                                    z.FrictionResistance(i) = GetDouble(8)
                                    If z.SoilLayers(i).RockExactType = GetInt(0) Then ' LIME STONE OPTION USED
                                        If soilLayering.SPTindex >= GetInt(1) AndAlso soilLayering.SPTindex <= CountryLookup.Project3D.SptRecords.Count - GetInt(0) Then
                                            Dim relElev_sp As Double = InputSoilData.Layers(GetInt(0)).EL - z.ZCoord(i)

                                            If relElev_sp > GetDouble(8) Then
                                                CountryLookup.Project3D.SptRecords(soilLayering.SPTindex).GetRQDatDepth(relElev_sp)

                                                Dim InitialRECfromBH As Double = CountryLookup.Project3D.SptRecords(soilLayering.SPTindex).GetRECatDepth(relElev_sp)
                                                If InitialRECfromBH > GetDouble(8) Then z.SoilLayers(i).REC = InitialRECfromBH
                                            End If
                                        End If

                                        If z.SoilLayers(i).RockQt > GetDouble(8) And z.SoilLayers(i).RockQu > GetDouble(8) And z.SoilLayers(i).REC > GetDouble(8) Then
                                            z.c(i) = FDOT_LimeStoneSideShear(z.SoilLayers(i).RockQt, z.SoilLayers(i).RockQu, z.SoilLayers(i).REC)
                                        End If
                                    End If

                            End Select
                        End If
                    End If
                Next
            End If
        End Sub
        Sub SetStressPointMesh(ByRef z As PileResultCopier.StressPoint, ByRef zo As Integer, ByRef projInfo As CodeTables.PileModel, legacyDrag As Double, ByRef ps_ As PileResultCopier.PileAnalysis)
            Dim BORI As Double = projInfo.Lfix + projInfo.Lfree
            Dim beta As Double = projInfo.Angle * GetDouble(10) / GetDouble(90)
            Dim gamma As Double = legacyDrag * GetDouble(10) / GetDouble(90)

            z.XCoord(GetInt(1)) = projInfo.CoordX
            z.ZCoord(GetInt(1)) = projInfo.CoordZ
            z.YCoord(GetInt(1)) = projInfo.CoordY
            Dim j As Integer
            For j = GetInt(1) To zo Step GetInt(0)
                z.XCoord(j) = z.XCoord(GetInt(1)) - BORI * Cos(beta) * Cos(gamma) * j / zo
                z.ZCoord(j) = z.ZCoord(GetInt(1)) - BORI * Sin(beta) * j / zo
                z.YCoord(j) = z.YCoord(GetInt(1)) - BORI * Cos(beta) * Sin(gamma) * j / zo
            Next

            Dim bi As Double, bj As Double
            If projInfo.Lfree > GetDouble(8) Then
                For j = GetInt(0) To zo Step GetInt(0)
                    bi = Sqrt(Pow((z.XCoord(j) - z.XCoord(GetInt(1))), GetDouble(11)) + Pow((z.YCoord(j) - z.YCoord(GetInt(1))), GetDouble(11)) + Pow((z.ZCoord(j) - z.ZCoord(GetInt(1))), GetDouble(11)))
                    If bi = projInfo.Lfree Then
                        Exit For

                    ElseIf bi > projInfo.Lfree Then
                        If j <= GetInt(0) Then Exit For
                        Dim shift_From_j_Minus_one As Integer
                        If Abs(bi - projInfo.Lfree) <= Abs(bj - projInfo.Lfree) Then
                            shift_From_j_Minus_one = j
                        Else
                            shift_From_j_Minus_one = j - GetInt(0)
                        End If

                        z.XCoord(shift_From_j_Minus_one) = z.XCoord(GetInt(1)) - projInfo.Lfree * Cos(beta) * Cos(gamma)
                        z.ZCoord(shift_From_j_Minus_one) = z.ZCoord(GetInt(1)) - projInfo.Lfree * Sin(beta)
                        z.YCoord(shift_From_j_Minus_one) = z.YCoord(GetInt(1)) - projInfo.Lfree * Cos(beta) * Sin(gamma)
                        Exit For

                    End If
                    bj = bi
                Next

            End If

            If projInfo.IsHelical Then
                Dim aj As Double
                Dim bc As Double
                For l As Integer = GetInt(1) To ps_.ar.GetUpperBound(GetInt(1)) Step GetInt(0)
                    bi = Sqrt(Pow((ps_.ar(l).PositionX - z.XCoord(GetInt(1))), GetDouble(11)) + Pow((ps_.ar(l).PositionY - z.YCoord(GetInt(1))), GetDouble(11)) + Pow((ps_.ar(l).TopElevation - z.ZCoord(GetInt(1))), GetDouble(11)))
                    If zo >= GetInt(3) Then
                        For k As Integer = GetInt(3) To zo Step GetInt(0)
                            aj = Sqrt(Pow((z.XCoord(k) - z.XCoord(GetInt(1))), GetDouble(11)) + Pow((z.YCoord(k) - z.YCoord(GetInt(1))), GetDouble(11)) + Pow((z.ZCoord(k) - z.ZCoord(GetInt(1))), GetDouble(11)))
                            If aj >= bi Then
                                bc = Sqrt(Pow((z.XCoord(k - GetInt(0)) - z.XCoord(GetInt(1))), GetDouble(11)) + Pow((z.YCoord(k - GetInt(0)) - z.YCoord(GetInt(1))), GetDouble(11)) + Pow((z.ZCoord(k - GetInt(0)) - z.ZCoord(GetInt(1))), GetDouble(11)))
                                If k < zo Then
                                    If Abs(bi - bc) <= Abs(aj - bc) Then
                                        z.XCoord(k - GetInt(0)) = z.XCoord(GetInt(1)) - bi * Cos(beta) * Cos(gamma)
                                        z.ZCoord(k - GetInt(0)) = z.ZCoord(GetInt(1)) - bi * Sin(beta)
                                        z.YCoord(k - GetInt(0)) = z.YCoord(GetInt(1)) - bi * Cos(beta) * Sin(gamma)
                                        Exit For
                                    Else
                                        z.XCoord(k) = z.XCoord(GetInt(1)) - bi * Cos(beta) * Cos(gamma)
                                        z.ZCoord(k) = z.ZCoord(GetInt(1)) - bi * Sin(beta)
                                        z.YCoord(k) = z.YCoord(GetInt(1)) - bi * Cos(beta) * Sin(gamma)
                                        Exit For
                                    End If
                                Else
                                    If Round(aj, GetInt(2)) = Round(bi, GetInt(2)) Then Exit For
                                    z.XCoord(k - GetInt(0)) = z.XCoord(GetInt(1)) - bi * Cos(beta) * Cos(gamma)
                                    z.ZCoord(k - GetInt(0)) = z.ZCoord(GetInt(1)) - bi * Sin(beta)
                                    z.YCoord(k - GetInt(0)) = z.YCoord(GetInt(1)) - bi * Cos(beta) * Sin(gamma)
                                    Exit For
                                End If
                            End If
                        Next
                    End If
                Next
            End If
        End Sub
        Sub ResetPYpileResults(ByRef z As PileResultCopier.StressPoint, ByVal zo As Integer)
            ReDim z.PYpileRES(zo + GetInt(0) - 1)
        End Sub

        Sub SetStressPointSHeffect(nodeStep As Integer, InputSoilData As BoringHelpers.Boring, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef NoGWlayer_selected_as_candidate As SoilCodeDefaults.SoilCodeSet, ByRef soilLayering As SummaryTableBuilder.DesignSection, ByRef StillLoadingFlag_for_Warning As Boolean, ByRef ShaftinoIsAcrossInterface As Boolean, ByRef ShaftitoIsAcrossInterface As Boolean, ByRef direction As String, ByRef z As PileResultCopier.StressPoint, forNegativeResistance As Boolean, ByRef indexOfLayerOfHeighestMovement As Integer, ByRef projInfo As CodeTables.PileModel, ByRef pyci_ As PileAnalysisModule3.PileAnalysisSettings, ByRef loopIndex As Integer)

            Dim pileKey As Integer
            Dim layerHint As Integer
            Dim PileQwaterBelowGWT As Double = SurfaceCalculations.Y_SurfaceGeneral(nodeStep, projInfo.CoordX, soilLayering)
            Dim dispValue As Double
            Dim prevailCalcType As Boolean = CBool(GetInt(1))
            Dim NHpileLayerArray As New List(Of Boolean)
            Dim PileTipRL, lastRlincrement As Double
            If Not forNegativeResistance Then
                For k As Integer = GetInt(1) To CountryLookup.NonHelicalSections().Count - GetInt(0) Step GetInt(0)
                    Dim gmbMat As SectionModule.ConcreteSection = CallByName(CountryLookup.NonHelicalSections(k), TextDecoder.Decode("", 60555), CallType.Get)
                    If gmbMat IsNot Nothing Then
                        NHpileLayerArray.Add(gmbMat.HasExternalCasing)
                    Else
                        NHpileLayerArray.Add(CBool(GetInt(1)))
                    End If
                Next
            End If

            PileTipRL = z.ZCoord.GetUpperBound(GetInt(1))
            lastRlincrement = z.ZCoord(PileTipRL)
            For j As Integer = GetInt(1) To PileTipRL Step GetInt(0) ' stressDeformationIncrements
                dispValue = PileQwaterBelowGWT - z.ZCoord(j)
                layerHint = UnitConversions.LayerAt_XYZ(nodeStep, z.XCoord(j), z.ZCoord(j), soilLayering.Stages(nodeStep), InputSoilData, soilLayering, CBool(GetInt(1)))
                If forNegativeResistance Then
                    z.z(j) = setSoilDisplacedVolumeV(z, j, prevailCalcType, soilLayering.ProjectInfo)
                    z.IsPinned(j) = CBool(GetInt(0))
                Else
                    z.ab(j) = setNHsectionIDS(z, j, soilLayering.ProjectInfo, projInfo)
                    z.IsPinned(j) = NHpileLayerArray(z.ab(j))
                    z.ThicknessOfEquivalentLayer(j) = setPercentagesL(z, j, soilLayering.ProjectInfo, projInfo)
                    z.UpperLayerIndex(j) = setLid(z, j, projInfo.PileTipIsPlugged, soilLayering.ProjectInfo, projInfo)
                    z.PileEccentricityRatio(j) = setPerimeterNH(z, j, soilLayering.ProjectInfo, projInfo)
                    z.aa(j) = setOmegaNH(z, j, soilLayering.ProjectInfo, projInfo)
                    Dim ignoreRed_OF_z As Boolean
                    If z.aa(j) > GetDouble(8) Then ignoreRed_OF_z = CBool(GetInt(0))
                    pileKey = ReturnNorlundPileType(z.ab(j), ignoreRed_OF_z, projInfo)

                    If pyci_.NorlandAdjustmentMethod = GetInt(3) Then
                        Dim probetip_isplugged As Boolean = projInfo.PileTipIsPlugged
                        If pileKey = GetInt(16) Then
                            If z.ZCoord(j) < GetDouble(2737) Then j = j
                            If probetip_isplugged Then
                                Dim OutOfTheGround As Double = (CType(CountryLookup.NonHelicalSections(z.ab(j)), BeamElement).Beam.D * soilLayering.ProjectInfo.Span)
                                If z.ZCoord(j) - lastRlincrement > OutOfTheGround * GetDouble(60) Then
                                    probetip_isplugged = CBool(GetInt(1))
                                End If
                            End If
                        End If

                        z.z(j) = setSoilDisplacedVolumeVNH(z, j, probetip_isplugged, soilLayering.ProjectInfo, projInfo)
                    Else
                        z.z(j) = setSoilDisplacedVolumeVNH(z, j, projInfo.PileTipIsPlugged, soilLayering.ProjectInfo, projInfo)
                    End If
                End If

                z.OverburdenIntensity(j) = Set_StressPointLateralStress_K(pyci_, InputSoilData,
                layerHint, z.SoilLayers(j), z.SptN60(j), dispValue, z.z(j), z.aa(j), pileKey,
                indexOfLayerOfHeighestMovement, z.OverConsolidationRatio(j), z.SVeff(j), z.w(j), projInfo, z.IsPinned(j), loopIndex)

                z.a(j) = z.SVeff(j) * z.OverburdenIntensity(j)
            Next

        End Sub

    End Class

End Module
