Partial Module PileAnalysisModule4

    Partial Public Class PileAnalyzer

#Region "Bearing Equations"

        ''' <summary>
        ''' Computes the ultimate bearing of one plate for stage iStage. It takes the soil layer at
        ''' the plate's X and Z, and can replace its strength, friction, OCR and stiffness with SPT
        ''' or CPT estimates. It then builds bearing factors for BearingCapEquation and a unit
        ''' resistance for BearingCapacityFormulation, multiplies by the plate area Ah, and stores
        ''' the results on plateResults. iWant selects which capacity arrays are written, and zDf
        ''' also receives the result.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_BearingEquations(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef iStage As Integer, ByRef iFnd As StageListHelpers.StageSettings, ByRef iTSearch As FlowBoundaryHelpers.AnalysisOptions, ByRef boringData As BoringHelpers.Boring, ByRef Layers As List(Of EarthPressure.SoilLayer2), ByRef SS As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection, ByRef bSPTNCOUNT_USE As Boolean,
                                                                  ByRef helicalPile As MOD_Helical.Helical_Pile, ByRef zDf As Double, ByRef Messages As FormulaFormatting.FractionBuilder, ByRef analysisSettings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef LoadMsgs As Boolean, iWant As Integer, ByRef project As CountryLookup.ProjectModel) As Double

            ' Fb holds the unit resistance until it is multiplied by Ah near the end.
            ' BetaInteriorNc holds the factor from the first Select Case, which multiplies SvE in
            ' the formulations. Both start at 0, and BetaInteriorNc keeps 0 for any equation code
            ' not listed in that Select until the floor further down is applied.
            Dim Fb, BetaInteriorNc As Double
            Dim eEL_GWT_override As Integer
            ' The two flags are assigned resource-derived values when SPT-derived undrained
            ' strength or SPT-derived friction has replaced the layer value. When set, they
            ' suppress the default strength or friction report lines further down.
            Dim bAssessFBFSqB, bFrictionAssessed As Boolean
            Dim MaxNFactor, Submerged2, a_Factor_SVE As Double
            Dim PHI_Use, Su As Double
            Dim bAdhesionLimited As Boolean
            Dim E_CPT As Double
            Dim sLayerAtZbase As EarthPressure.SoilLayer2 = New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)

            ' scalerA and scalerI take resource defaults and switch to GeneralInfo w and z when
            ' UnitSystem is at or above a resource threshold. scalerA multiplies the SPT-derived
            ' cohesion and is divided out again to form Cu_BaseGeol. scalerI divides the D-gamma
            ' bearing limit.
            Dim scalerA As Double = BinaryResources.GetDouble(86)
            Dim scalerI As Double = BinaryResources.GetDouble(95)
            If designSection.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                scalerA = CountryLookup.GeneralInfo().w
                scalerI = CountryLookup.GeneralInfo().z
            End If
            Dim TSF As Double
            If designSection.ProjectInfo.UnitSystem = BinaryResources.GetInt(0) Then
                TSF = BinaryResources.GetDouble(235)
            Else
                TSF = designSection.ProjectInfo.Offset
                If designSection.ProjectInfo.UnitSystem = BinaryResources.GetInt(16) Then
                    TSF *= BinaryResources.GetDouble(236)
                End If
            End If
            Dim UseUndrained As Boolean = BinaryResources.GetInt(1) <> 0

            ' The layer found at the plate is the object that every later step changes (OCR,
            ' cohesion, friction, adhesion). It is then stored in MySL(iStage), so the stored
            ' layer carries all of these adjustments.
            sLayerAtZbase = UnitConversions.SoilAt_XYZ(iStage, plateResults.X, plateResults.Z, designSection, boringData, Layers, SS, BinaryResources.GetInt(1) <> 0, bSPTNCOUNT_USE, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project)

            ' The OCR is replaced by the position-specific value only when LayerAt_XYZ returns an
            ' index above the resource threshold; otherwise the OCR from SoilAt_XYZ is kept.
            If UnitConversions.LayerAt_XYZ(iStage, plateResults.X, plateResults.Z, designSection.Stages(iStage), boringData, designSection, bSPTNCOUNT_USE) > BinaryResources.GetInt(1) Then
                sLayerAtZbase.OCR = UnitConversions.LayerOCR_At_XYZ(iStage, plateResults.X, plateResults.Z, designSection.Stages(iStage), boringData, designSection, bSPTNCOUNT_USE)
            End If

            'smooth the undrained strength below the tip
            If designSection.SuProfileTags.Count > BinaryResources.GetInt(1) AndAlso sLayerAtZbase.SoilType = BinaryResources.GetInt(0) Then
                ' gCa is the sampling step, the plate width D·Span over a resource divisor. The
                ' loop samples cohesion at Z − gCa·iSu for each iSu up to the resource bound. Only
                ' samples whose layer has the same soil type code as the one tested above are
                ' added to the list.
                Dim gCa As Double = plateResults.D * designSection.ProjectInfo.Span / BinaryResources.GetDouble(11)
                Dim smoothDataU As New List(Of Double)
                smoothDataU.Add(sLayerAtZbase.Cohesion)
                Dim iSu As Integer = BinaryResources.GetInt(0)
                Do
                    Dim dz As Double = plateResults.Z - gCa * iSu
                    Dim sLayerAtZbase2 As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(iStage, plateResults.X, dz, designSection, boringData, Layers, SS, BinaryResources.GetInt(1) <> 0, bSPTNCOUNT_USE, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0, project)
                    If sLayerAtZbase2.SoilType = BinaryResources.GetInt(0) Then smoothDataU.Add(sLayerAtZbase2.Cohesion)
                    iSu += BinaryResources.GetInt(0)
                Loop While iSu <= BinaryResources.GetInt(3)

                Dim avgU As Double = GeometryHelpers.List_FindAverage(smoothDataU)
                GeometryHelpers.List_FindMIN(smoothDataU)

                ' Smoothing can only lower the cohesion, because the average is compared with the
                ' current value. For example, a list {60, 40, 50} averages 50, so a current 60
                ' becomes 50, while a current 45 stays 45.
                sLayerAtZbase.Cohesion = Math.Min(avgU, sLayerAtZbase.Cohesion)
            End If

            ' Pore pressure and water-table elevation are taken at the plate for this stage. The
            ' elevation later decides whether the buoyant unit weight is used.
            Dim Pw_Construct As Double = FlowBoundaryHelpers.Water_UatXYZ(iStage, designSection, plateResults.X, plateResults.Z, BinaryResources.GetDouble(8), designSection.ProjectInfo)
            Dim El_GWT_Construct As Double = FlowBoundaryHelpers.Water_EL(iStage, plateResults.X, designSection, eEL_GWT_override)

            ' SvE is the vertical effective stress at the plate. It feeds the SPT estimators, the
            ' adhesion call and the surcharge terms. It may be capped further down before the
            ' bearing formulas, and its final value is stored in V_SVE.
            Dim SvE As Double = SurfaceCalculations.SVE(iStage, plateResults.X, plateResults.Z, El_GWT_Construct, Pw_Construct, boringData, CBool(BinaryResources.GetInt(0)), designSection.ProjectInfo.UnitSystem, Layers, designSection, BinaryResources.GetInt(0) <> 0, bSPTNCOUNT_USE, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0, project)

            Messages.Add_SimpleEqual(TextDecoder.Decode("", 59316), TextDecoder.Decode("", 59824), CStr(Math.Round(El_GWT_Construct, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.pan)
            Messages.Add_SimpleEqual(TextDecoder.Decode("", 63715), "", CStr(Math.Round(Pw_Construct, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)

            ' The Try guards only the report line. A failure shows a message box and the
            ' calculation carries on.
            Try
                Messages.Add_SimpleEqual(TextDecoder.Decode("", 63259) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 62674), CStr(Math.Round(SvE, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)
            Catch ex As Exception
                MsgBox(ex.ToString, CType(BinaryResources.GetInt(1), MsgBoxStyle))
            End Try

            'SPT average at the tip
            Dim Fr_Avg As Double = BinaryResources.GetDouble(8)
            ' Depth below the ground at X is the surface elevation minus plate Z, floored at a
            ' resource value. SPT values at that depth, one plate width lower and a resource
            ' multiple of the width lower are summed and scaled by a resource factor. For example,
            ' counts 10, 12 and 14 sum to 36 before scaling. Without a valid SPTindex, Fr_Avg
            ' keeps its initial value.
            If designSection.SPTindex >= BinaryResources.GetInt(1) Then
                Dim ZtipSPT As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                ZtipSPT -= plateResults.Z
                ZtipSPT = Math.Max(ZtipSPT, BinaryResources.GetDouble(8))
                Dim WidthSPT As Double = plateResults.D * designSection.ProjectInfo.Span / BinaryResources.GetDouble(11)
                Dim SPT_avg As Double = project.SptRecords(designSection.SPTindex).GetSPTatDepth(ZtipSPT) + project.SptRecords(designSection.SPTindex).GetSPTatDepth(ZtipSPT + WidthSPT)
                Fr_Avg = SPT_avg + project.SptRecords(designSection.SPTindex).GetSPTatDepth(ZtipSPT + BinaryResources.GetDouble(11) * WidthSPT)
                Fr_Avg *= BinaryResources.GetDouble(430)
            End If

            'OCR Est from SPT
            If analysisSettings.Soil_EstimateOCR_FromSPT And If(designSection.SPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) AndAlso (sLayerAtZbase.SoilType = BinaryResources.GetInt(1) Or sLayerAtZbase.SoilType = BinaryResources.GetInt(3) Or sLayerAtZbase.SoilType = BinaryResources.GetInt(2)) AndAlso project.SptRecords(designSection.SPTindex).Points IsNot Nothing Then
                Dim ZtipSPT As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                ZtipSPT -= plateResults.Z
                ZtipSPT = Math.Max(ZtipSPT, BinaryResources.GetDouble(8))
                sLayerAtZbase.OCR = project.SptRecords(designSection.SPTindex).SetOCRatElevation(ZtipSPT, sLayerAtZbase, SvE, Fr_Avg, SvE, designSection.ProjectInfo)
            End If

            'Undrained Strength estimate from SPT
            If analysisSettings.Soil_EstimateSu_FromSPT And If(designSection.SPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) AndAlso sLayerAtZbase.SoilType = BinaryResources.GetInt(0) Then
                ' The stage's UndrainedAnalysis decides whether the SPT strength applies. Values 0
                ' and 1 force a resource-derived choice, and 2 follows the layer's IsUndrained;
                ' any other value leaves UseUndrained at its initial value.
                Select Case designSection.Stages(iStage).UndrainedAnalysis
                    Case 0
                        UseUndrained = BinaryResources.GetInt(1) <> 0
                    Case 1
                        UseUndrained = BinaryResources.GetInt(0) <> 0
                    Case 2
                        UseUndrained = sLayerAtZbase.IsUndrained
                End Select

                If UseUndrained Then
                    Dim ZtipSPT As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                    ZtipSPT -= plateResults.Z
                    ZtipSPT = Math.Max(ZtipSPT, BinaryResources.GetDouble(8))
                    sLayerAtZbase.Cohesion = project.SptRecords(designSection.SPTindex).SetUndrainedStrengthAtElevation(ZtipSPT, sLayerAtZbase, SvE, SS, Messages, designSection.ProjectInfo)
                    ' The SPT strength is multiplied by scalerA here, and Cu_BaseGeol divides by
                    ' scalerA later, so the two must change together.
                    sLayerAtZbase.Cohesion *= scalerA

                    bAssessFBFSqB = BinaryResources.GetInt(0) <> 0
                End If
            End If

            'effective frictional resistance from SPT
            If analysisSettings.SoilFrictionFromSPT > BinaryResources.GetInt(1) And If(sLayerAtZbase.SoilType = BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) And If(designSection.SPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                Dim ZtipSPT As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                ZtipSPT -= plateResults.Z
                ZtipSPT = Math.Max(ZtipSPT, BinaryResources.GetDouble(8))

                ' SetFrictionAtElevation also fills MaxNFactor, a_Factor_SVE and Submerged2
                ' through ByRef.
                sLayerAtZbase.FrictionAngle = project.SptRecords(designSection.SPTindex).SetFrictionAtElevation(ZtipSPT, sLayerAtZbase, SvE, SS, analysisSettings.SoilFrictionFromSPT, BinaryResources.GetInt(1) <> 0, designSection.ProjectInfo, Messages, MaxNFactor, a_Factor_SVE, Submerged2, analysisSettings.Shaft_Friction_Method)

                ' Submerged2 goes through an Integer because the cohesion helper takes an Integer
                ' by reference. CInt rounds to the nearest whole number, so any fraction in
                ' Submerged2 is lost on the way back.
                Dim iSubmerged As Integer = CInt(Submerged2)
                SptAnalysis.BoringRecord.SetEffectiveCohesionMudstonesEtc(sLayerAtZbase, iSubmerged, designSection.ProjectInfo, SS, Math.Abs(sLayerAtZbase.Cohesion))
                Submerged2 = iSubmerged

                bFrictionAssessed = BinaryResources.GetInt(0) <> 0
            End If

            'tip properties from CPT
            If project.CptRecords.Count > BinaryResources.GetInt(1) And If(designSection.CPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And analysisSettings.CPT_EstTipProperties Then
                Dim ZtipCPT As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                ZtipCPT -= plateResults.Z
                ZtipCPT = Math.Max(ZtipCPT, BinaryResources.GetDouble(8))
                Dim ZbaseCPT As Double = ZtipCPT + plateResults.D * designSection.ProjectInfo.Span * BinaryResources.GetDouble(11)
                If analysisSettings.SoilFrictionFromSPT > BinaryResources.GetInt(1) Then
                    If project.CptRecords(designSection.CPTindex).FindAveragePHI(ZtipCPT, ZbaseCPT, PHI_Use, BinaryResources.GetInt(1) <> 0, SS, iFnd.UndrainedAnalysis) Then
                        sLayerAtZbase.FrictionAngle = PHI_Use
                    End If
                End If

                If analysisSettings.Soil_EstimateSu_FromSPT AndAlso project.CptRecords(designSection.CPTindex).FindAverageSU(ZtipCPT, ZbaseCPT, Su, SS, iFnd.UndrainedAnalysis) Then
                    sLayerAtZbase.Cohesion = Su
                End If
            End If

            Dim AdhesionFactor As Double = BinaryResources.GetDouble(9)
            ' PlugLnght is the straight-line distance from the pile head to the plate, less the
            ' height of the head above the ground surface, floored at a resource value. Example: a
            ' head at Z = 12 over a surface at 10 with the plate at Z = 2 directly below gives 10
            ' − 2 = 8.
            Dim PlugLnght As Double = Math.Sqrt((helicalPile.X - plateResults.X) ^ BinaryResources.GetDouble(11) + (helicalPile.Y - plateResults.Y) ^ BinaryResources.GetDouble(11) + (helicalPile.Z - plateResults.Z) ^ BinaryResources.GetDouble(11))
            Dim Zsurfacehigher As Double = SurfaceCalculations.Y_SurfaceGeneral(iStage, helicalPile.X, designSection)
            Dim LayerTrued_DigDepth As Double = Math.Max(helicalPile.Z - Zsurfacehigher, BinaryResources.GetDouble(8))
            PlugLnght = Math.Max(PlugLnght - LayerTrued_DigDepth, BinaryResources.GetDouble(9))
            Dim EmbedRatio As Double
            ' EmbedRatio divides PlugLnght by D·GeneralInfo.x. A zero or negative D takes a
            ' resource value instead of dividing. Example: a plug length of 8 with D·x = 2 gives
            ' 4.
            If plateResults.D > BinaryResources.GetDouble(8) Then
                EmbedRatio = PlugLnght / (plateResults.D * CountryLookup.Project3D.GeneralInfo.x)
            Else
                EmbedRatio = BinaryResources.GetDouble(85)
            End If
            ' Cu_BaseGeol removes scalerA from the layer cohesion. It is the strength used in
            ' every Nc term and is stored in plateResults.c.
            Dim Cu_BaseGeol As Double = sLayerAtZbase.Cohesion / scalerA

            'adhesion on cohesive soil
            If LoadMsgs And sLayerAtZbase.SoilType = BinaryResources.GetInt(0) Then
                Messages.Add_SimpleText(TextDecoder.Decode("", 60227))
                Messages.Add_SimpleText(TextDecoder.Decode("", 63632))
                AdhesionFactor = Calculations.Tieback.TB_AdhesionTB(analysisSettings.MyTB, Cu_BaseGeol, BinaryResources.GetInt(3), EmbedRatio, sLayerAtZbase, PlugLnght, SvE, -1, bAdhesionLimited)
                AdhesionFactor = Math.Min(AdhesionFactor, BinaryResources.GetDouble(9))
                Messages.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59479), CStr(Math.Round(AdhesionFactor, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59819))
                Messages.Add_SimpleEqual(TextDecoder.Decode("", 59479), TextDecoder.Decode("", 62288), CStr(Math.Round(Cu_BaseGeol, designSection.ProjectInfo.Style + BinaryResources.GetInt(0))), designSection.ProjectInfo.Grade & TextDecoder.Decode("", 57891))
                Cu_BaseGeol *= AdhesionFactor
                sLayerAtZbase.Cohesion *= AdhesionFactor
                sLayerAtZbase.UndrainedShearStrength *= AdhesionFactor
            End If

            ' Fr is the layer friction angle scaled by a resource ratio, and it is the value
            ' passed to Tan, Sin and Atan below. The inverse ratio is applied near the end before
            ' PHI is stored.
            Dim Fr As Double = sLayerAtZbase.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)

            Messages.Add_SimpleText(TextDecoder.Decode("", 57694) & sLayerAtZbase.Name)
            ' The default strength line is chosen by soil type and friction. It is skipped when
            ' SPT-derived undrained strength set the flag.
            If Not bAssessFBFSqB Then
                If sLayerAtZbase.SoilType <> BinaryResources.GetInt(0) Then
                    Messages.Add_SimpleEqual(TextDecoder.Decode("", 58802), "", CStr(Math.Round(Cu_BaseGeol, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName)
                ElseIf sLayerAtZbase.FrictionAngle > BinaryResources.GetDouble(8) Then
                    Messages.Add_SimpleEqual(TextDecoder.Decode("", 58802), "", CStr(Math.Round(Cu_BaseGeol, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 58964))
                Else
                    Messages.Add_SimpleEqual(TextDecoder.Decode("", 63136), TextDecoder.Decode("", 61404), CStr(Math.Round(Cu_BaseGeol, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61477))
                End If
            End If
            If Not bFrictionAssessed Then
                Messages.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "", CStr(Math.Round(sLayerAtZbase.FrictionAngle, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60954))
            End If

            Try
                ' An exception while storing the layer is swallowed. The rock and pile-capacity
                ' cases below read the layer back from MySL(iStage), so they depend on this store
                ' having succeeded.
                plateResults.MySL(iStage) = sLayerAtZbase
            Catch ex As Exception
            End Try

            ' Esoil comes from the soil model at SvE, and Gsoil is E divided by a resource
            ' multiple of (resource + PoissonRatio). Both are recomputed below if SPT or CPT
            ' estimates replace Esoil.
            plateResults.Esoil(iStage) = EarthPressure.SoilModel_ReturnE(sLayerAtZbase, SvE, BinaryResources.GetInt(1) <> 0)
            plateResults.Gsoil(iStage) = plateResults.Esoil(iStage) / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + sLayerAtZbase.PoissonRatio))

            ' With this formulation code, the layer's stored qBearingULT becomes the unit
            ' resistance directly. All factor, stiffness and limit steps are skipped, and only the
            ' area multiplication and storage follow.
            If analysisSettings.BearingCapacityFormulation = BinaryResources.GetInt(17) Then
                Fb = sLayerAtZbase.qBearingULT
                Messages.Add_SimpleEqual(TextDecoder.Decode("", 63583), TextDecoder.Decode("", 58842), CStr(Math.Round(Fb, designSection.ProjectInfo.Style)), TextDecoder.Decode("", 60104) & sLayerAtZbase.Name)
            Else

                'Nq
                Select Case analysisSettings.BearingCapEquation
                    ' Codes 0, 3 and 8 use a power law in the raw FrictionAngle. Codes 1, 4, 5 and
                    ' 6 use the exponential-tangent form in Fr. Code 10 delegates to a helper, and
                    ' code 11 uses an exponential of DEG(Fr). Other codes leave BetaInteriorNc at
                    ' 0.
                    Case 0, 3, 8
                        BetaInteriorNc = BinaryResources.GetDouble(17) * (sLayerAtZbase.FrictionAngle * BinaryResources.GetDouble(95)) ^ (sLayerAtZbase.FrictionAngle / BinaryResources.GetDouble(698))
                        Messages.Add_TwoParameterMultiplyLastParenthesesPower(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 63036), "", TextDecoder.Decode("", 61629), "", GeometryHelpers.ConfigTextTwo, "", TextDecoder.Decode("", 60563), "", TextDecoder.Decode("", 61629) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59747), CStr(Math.Round(BetaInteriorNc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61302))
                    Case 1, 4, 5, 6
                        BetaInteriorNc = BinaryResources.GetDouble(193) ^ (BinaryResources.GetDouble(10) * Math.Tan(Fr)) * Math.Tan(BinaryResources.GetDouble(231) + Fr / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11)
                        Messages.Add_ThreeParameterMergePower(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63005), "", "", "", "", "", "", TextDecoder.Decode("", 58975), "", GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59677) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", TextDecoder.Decode("", 58933) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 62757) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59063), "", TextDecoder.Decode("", 62177), "", CStr(Math.Round(BetaInteriorNc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60457))
                    Case 10
                        ' The helper also writes its own lines into Messages.
                        BetaInteriorNc = Nq_IS_2911_2010_FULL(helicalPile, Fr, BinaryResources.GetInt(0) <> 0, Messages)
                    Case 11
                        BetaInteriorNc = BinaryResources.GetDouble(2740) * Math.Exp(BinaryResources.GetDouble(2741) * GeometryHelpers.DEG(Fr))
                        Messages.Add_TwoParameterLastParenthesesPower(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 63742), "", TextDecoder.Decode("", 58975), "", TextDecoder.Decode("", 58873) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), CStr(Math.Round(BetaInteriorNc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59678))
                End Select

                ' SoilEffects_Multiplier keeps its resource value throughout and multiplies the
                ' SvE term in most formulations.
                Dim SoilEffects_Multiplier As Double = BinaryResources.GetDouble(9)

                'elasticity from SPT
                If analysisSettings.Soil_EstimateE_FromSPT And If(designSection.SPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) Then
                    Dim ZtipSPT As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                    ZtipSPT -= plateResults.Z
                    ZtipSPT = Math.Max(ZtipSPT, BinaryResources.GetDouble(8))
                    If sLayerAtZbase.SoilType <> BinaryResources.GetInt(16) Then
                        plateResults.Esoil(iStage) = project.SptRecords(designSection.SPTindex).SetElasticityAtElevation(ZtipSPT, sLayerAtZbase, SvE, SS)
                    End If
                End If

                'elasticity from CPT
                If project.CptRecords.Count > BinaryResources.GetInt(1) And If(designSection.CPTindex < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And analysisSettings.CPT_EstTipProperties AndAlso analysisSettings.Soil_EstimateE_FromSPT Then
                    Dim ZtipCPT As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                    ZtipCPT -= plateResults.Z
                    ZtipCPT = Math.Max(ZtipCPT, BinaryResources.GetDouble(8))
                    Dim ZbaseCPT As Double = ZtipCPT + plateResults.D * designSection.ProjectInfo.Span * BinaryResources.GetDouble(11)
                    If project.CptRecords(designSection.CPTindex).FindAverageE(ZtipCPT, ZbaseCPT, E_CPT) Then
                        plateResults.Esoil(iStage) = E_CPT
                    End If
                End If

                ' Nc_Interior is the resource cohesion factor for formulations 0, 1, 2 and 10.
                ' Formulation 12 replaces it.
                Dim Nc_Interior As Double = BinaryResources.GetDouble(690)
                plateResults.Gsoil(iStage) = plateResults.Esoil(iStage) / (BinaryResources.GetDouble(11) * (BinaryResources.GetDouble(9) + sLayerAtZbase.PoissonRatio))

                ' The cap makes SvE no larger than LimitSVE for all later uses: the bearing terms
                ' and the stored V_SVE. The SPT estimates above already used the uncapped value.
                If analysisSettings.UseLimitingEffectiveStress Then
                    SvE = Math.Min(SvE, analysisSettings.LimitSVE)
                    Messages.Add_SimpleEqual(TextDecoder.Decode("", 60187) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58314), CStr(Math.Round(analysisSettings.LimitSVE, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)
                End If
                Messages.Add_SimpleEqual(TextDecoder.Decode("", 63259) & GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61508), CStr(Math.Round(SvE, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)

                'N gamma
                Dim Ngamma As Double = (BetaInteriorNc - BinaryResources.GetDouble(9)) * Math.Tan(BinaryResources.GetDouble(52) * Fr)
                If analysisSettings.UseBearingEQ_Ngamma Then
                    Select Case analysisSettings.BearingCapEquation
                        Case 0, 8
                            Ngamma = BinaryResources.GetDouble(11) * (BetaInteriorNc + BinaryResources.GetDouble(9)) * Math.Tan(Fr)
                            Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 61752), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59870), TextDecoder.Decode("", 63005), "", TextDecoder.Decode("", 60874), "", TextDecoder.Decode("", 63413), "", "", "", TextDecoder.Decode("", 57351) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", "", "", CStr(Math.Round(Ngamma, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63604))
                        Case 4
                            Ngamma = BinaryResources.GetDouble(11) * (BetaInteriorNc - BinaryResources.GetDouble(9)) * Math.Tan(Fr)
                            Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 61752), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59870), TextDecoder.Decode("", 63005), "", TextDecoder.Decode("", 61087), "", TextDecoder.Decode("", 63413), "", "", "", TextDecoder.Decode("", 57351) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", "", "", CStr(Math.Round(Ngamma, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60002))
                        Case 5
                            Ngamma = BinaryResources.GetDouble(102) * (BetaInteriorNc - BinaryResources.GetDouble(9)) * Math.Tan(BinaryResources.GetDouble(4) * Fr)
                            Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 61752), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60802), TextDecoder.Decode("", 63005), "", TextDecoder.Decode("", 61087), "", TextDecoder.Decode("", 63413), "", "", "", TextDecoder.Decode("", 61646) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", "", "", CStr(Math.Round(Ngamma, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62085))
                        Case 6
                            Ngamma = BinaryResources.GetDouble(83) * (BetaInteriorNc - BinaryResources.GetDouble(9)) * Math.Tan(Fr)
                            Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 61752), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 59556), TextDecoder.Decode("", 63005), "", TextDecoder.Decode("", 61087), "", TextDecoder.Decode("", 63413), "", "", "", TextDecoder.Decode("", 57351) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", "", "", CStr(Math.Round(Ngamma, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63721))
                        Case 10
                            Ngamma = (BetaInteriorNc - BinaryResources.GetDouble(9)) * Math.Tan(Fr)
                            Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 61752), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 63120), TextDecoder.Decode("", 63005), "", TextDecoder.Decode("", 61087), "", TextDecoder.Decode("", 63413), "", "", "", TextDecoder.Decode("", 57351) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", "", "", CStr(Math.Round(Ngamma, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58898))
                        Case 11
                            Ngamma = BinaryResources.GetDouble(8)
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 60909), TextDecoder.Decode("", 57661), TextDecoder.Decode("", 62062))
                        Case Else
                            Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 61752), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61580), TextDecoder.Decode("", 63005), "", TextDecoder.Decode("", 61087), "", TextDecoder.Decode("", 63413), "", "", "", TextDecoder.Decode("", 63734) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", "", "", CStr(Math.Round(Ngamma, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62484))
                    End Select
                Else
                    Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 61752), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61580), TextDecoder.Decode("", 63005), "", TextDecoder.Decode("", 61087), "", TextDecoder.Decode("", 63413), "", "", "", TextDecoder.Decode("", 63734) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", "", "", CStr(Math.Round(Ngamma, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61811))
                End If

                'unit weight, buoyant below the water table
                Dim AdjustedMass As Double = sLayerAtZbase.UnitWeightDry
                ' Above the water table the dry unit weight is used. At or below it, the total
                ' unit weight minus the Water().Height value is used. Formulations that add a
                ' width term also multiply this value by ProjectInfo.Gap.
                If plateResults.Z <= El_GWT_Construct Then
                    AdjustedMass = sLayerAtZbase.UnitWeightTotal - designSection.Water().Height
                    Messages.Add_TwoParameterSubtract(GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60242), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 61552), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 62509), CStr(Math.Round(AdjustedMass, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.e)
                Else
                    Messages.Add_SimpleEqual(GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60242), CStr(Math.Round(AdjustedMass, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.e & TextDecoder.Decode("", 63270))
                End If

                ' BetaInteriorNc is floored at one resource value for every equation code except
                ' one, which gets the other floor. This also lifts the 0 left by unlisted codes.
                If analysisSettings.BearingCapEquation <> BinaryResources.GetInt(22) Then
                    BetaInteriorNc = Math.Max(BetaInteriorNc, BinaryResources.GetDouble(9))
                Else
                    BetaInteriorNc = Math.Max(BetaInteriorNc, BinaryResources.GetDouble(8))
                End If

                Select Case analysisSettings.BearingCapacityFormulation
                    Case 0
                        ' Formulation 0 is a three-term sum: Nc·Cu, the multiplier times
                        ' (BetaInteriorNc − resource)·SvE, and a resource fraction of
                        ' γ'·D·Ngamma·Span.
                        Fb = Nc_Interior * Cu_BaseGeol + SoilEffects_Multiplier * (BetaInteriorNc - BinaryResources.GetDouble(9)) * SvE

                        AdjustedMass *= designSection.ProjectInfo.Gap

                        Dim Term3 As Double = BinaryResources.GetDouble(17) * AdjustedMass * plateResults.D * Ngamma * designSection.ProjectInfo.Span
                        Fb += Term3

#Region "report 0"
                        ' Each report array is sized by a resource count and filled at resource
                        ' indices, one slot per term. Unfilled slots stay Nothing, and the
                        ' formatter receives all four arrays.
                        Dim unitsub1 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub2 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub3 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub4 As String() = New String(BinaryResources.GetInt(16) - 1) {}

                        unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60923)
                        unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                        unitsub1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59679) & GeometryHelpers.ConfigTextFour
                        unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)
                        unitsub1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63741) & GeometryHelpers.ConfigTextNine
                        unitsub2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60242)
                        unitsub1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60697)
                        unitsub2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57545)
                        unitsub1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61752)
                        unitsub2(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextNine

                        Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 62049))
#End Region

                    Case 1
                        ' Formulation 1 multiplies SvE by the full BetaInteriorNc with no
                        ' subtraction and has no width term.
                        Fb = Nc_Interior * Cu_BaseGeol + SoilEffects_Multiplier * BetaInteriorNc * SvE

                        Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                        unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59307)
                        unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                        unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                        unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                        Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57720))

                    Case 2
                        ' When Fr equals the resource value, BetaInteriorNc is reset to that value
                        ' and a note is reported before the sum. The same reset precedes
                        ' formulations 10, 3, 4, 7 and 9.
                        If Fr = BinaryResources.GetDouble(8) Then
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 57820), TextDecoder.Decode("", 63005), CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 62430) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63506))
                            BetaInteriorNc = BinaryResources.GetDouble(8)
                        End If
                        Fb = Nc_Interior * Cu_BaseGeol + SoilEffects_Multiplier * BetaInteriorNc * SvE

#Region "report 2"
                        Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                        unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63238)
                        unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                        unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                        unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                        Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 60466))
#End Region

                    Case 10
                        If Fr = BinaryResources.GetDouble(8) Then
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 57820), TextDecoder.Decode("", 63005), CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 62430) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63506))
                            BetaInteriorNc = BinaryResources.GetDouble(8)
                        End If
                        Fb = Nc_Interior * Cu_BaseGeol + SoilEffects_Multiplier * BetaInteriorNc * SvE
                        ' Formulation 10 adds the width term only when Fr is above the resource
                        ' value. Otherwise it reports just the two-term result.
                        AdjustedMass *= designSection.ProjectInfo.Gap

                        If Fr > BinaryResources.GetDouble(8) Then
                            Dim Term3 As Double = BinaryResources.GetDouble(17) * AdjustedMass * plateResults.D * Ngamma * designSection.ProjectInfo.Span
                            Fb += Term3

#Region "report 10"
                            Dim unitsub1 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                            Dim unitsub2 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                            Dim unitsub3 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                            Dim unitsub4 As String() = New String(BinaryResources.GetInt(16) - 1) {}

                            unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 61930)
                            unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                            unitsub1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59810) & GeometryHelpers.ConfigTextFour
                            unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)
                            unitsub1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63741) & GeometryHelpers.ConfigTextNine
                            unitsub2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60242)
                            unitsub1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60697)
                            unitsub2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57545)
                            unitsub1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61752)
                            unitsub2(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextNine

                            Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61565))
#End Region

                        Else
                            Messages.Add_TwoParameterMultiply(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 59477), "", TextDecoder.Decode("", 63728), "", CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 58380))
                        End If

                    Case 11
                        Dim Nc_Deep As Double = BinaryResources.GetDouble(690)
                        ' SvE_Use_MID here is the floored depth below the ground, not a stress.
                        ' Its ratio to the width C1D decides whether Nc_Shallow becomes a resource
                        ' multiple of that ratio or stays equal to Nc_Deep.
                        Dim SvE_Use_MID As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                        SvE_Use_MID -= plateResults.Z
                        SvE_Use_MID = Math.Max(SvE_Use_MID, BinaryResources.GetDouble(8))
                        Dim C1D As Double = plateResults.D * designSection.ProjectInfo.Span
                        Messages.Add_SimpleEqual(TextDecoder.Decode("", 60697), "", CStr(Math.Round(SvE_Use_MID, BinaryResources.GetInt(2))), designSection.ProjectInfo.Panel & TextDecoder.Decode("", 61882))

                        Dim Nc_Shallow As Double = Nc_Deep
                        Messages.Add_SimpleEqual(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63728), TextDecoder.Decode("", 59477), TextDecoder.Decode("", 63461))

                        If SvE_Use_MID / C1D < BinaryResources.GetDouble(503) Then
                            Nc_Shallow = BinaryResources.GetDouble(11) * SvE_Use_MID / C1D
                            Messages.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 62976), TextDecoder.Decode("", 62177), "", "", TextDecoder.Decode("", 59635), "", TextDecoder.Decode("", 62912), "", CStr(Math.Round(Nc_Shallow, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62275))
                        Else
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 62976), TextDecoder.Decode("", 59477), TextDecoder.Decode("", 59691))
                        End If

                        ' When iWant is at or above the threshold, Nc_Deep is used. Otherwise
                        ' Nc_Shallow replaces it in the cohesion term. The surcharge term uses
                        ' BetaInteriorNc·SvE without the multiplier.
                        If iWant >= BinaryResources.GetInt(1) Then
                            Fb = Nc_Deep * Cu_BaseGeol + BetaInteriorNc * SvE

                            Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                            unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63238)
                            unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                            unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                            unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                            Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57720))
                        Else
                            Fb = Nc_Shallow * Cu_BaseGeol + BetaInteriorNc * SvE

                            Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                            unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 57473)
                            unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                            unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                            unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                            Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57720))
                        End If

                    Case 3
                        If Fr = BinaryResources.GetDouble(8) Then
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 57820), TextDecoder.Decode("", 63005), CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 62430) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63506))
                            BetaInteriorNc = BinaryResources.GetDouble(8)
                        End If

                        Dim Nc_FHWA As Double = BinaryResources.GetDouble(690)
                        Dim Fhwa As New FhwaPileCapacity.FhwaCalculator()
                        ' zRatio is the depth of the plate below the pile head, times
                        ' GeneralInfo.z, over D, floored at a resource value. Example: a head at
                        ' 12, a plate at 2, z = 1 and D = 0.5 give 20. NcFactorByUnits combines it
                        ' with Esoil and Cu to give Nc_FHWA.
                        Dim zRatio As Double = Math.Max((helicalPile.Z - plateResults.Z) * CountryLookup.GeneralInfo().z / plateResults.D, BinaryResources.GetDouble(8))
                        Nc_FHWA = Fhwa.NcFactorByUnits(plateResults.Esoil(iStage), Cu_BaseGeol, zRatio, CountryLookup.Project3D.GeneralInfo)
                        Fb = Nc_FHWA * Cu_BaseGeol + SoilEffects_Multiplier * BetaInteriorNc * SvE

#Region "report 3"
                        Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                        Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                        unitsub1(BinaryResources.GetInt(1)) = CStr(Math.Round(Nc_FHWA, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61265)
                        unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                        unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                        unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                        Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 57721))
#End Region

                    Case 4
                        If Fr = BinaryResources.GetDouble(8) Then
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 57820), TextDecoder.Decode("", 63005), CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 62430) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63506))
                            BetaInteriorNc = BinaryResources.GetDouble(8)
                        End If

                        Dim Nc_FHWA As Double = BinaryResources.GetDouble(690)
                        Dim Rqn As New PileCapacityMethods.PileCapacity()
                        ' With the rock type code and the matching QRockMethod, the unit
                        ' resistance is DrilledPile_NcrRock times RockQu. Otherwise the Nc from
                        ' BearingFactorNc is used, as in formulation 3.
                        If plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(16) And analysisSettings.DrilledPile_QRockMethod = BinaryResources.GetInt(0) Then
                            Fb = analysisSettings.DrilledPile_NcrRock * plateResults.MySL(iStage).RockQu
                            Messages.Add_TwoParameterMultiply(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 58513), TextDecoder.Decode("", 57711), TextDecoder.Decode("", 62844), CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 57976), CStr(Math.Round(analysisSettings.DrilledPile_NcrRock, BinaryResources.GetInt(2))), CStr(Math.Round(plateResults.MySL(iStage).RockQu, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().q)
                        Else
                            Dim zRatio As Double = Math.Max((helicalPile.Z - plateResults.Z) * CountryLookup.GeneralInfo().z / plateResults.D, BinaryResources.GetDouble(8))
                            Nc_FHWA = Rqn.BearingFactorNc(plateResults.Esoil(iStage), Cu_BaseGeol, zRatio, CountryLookup.Project3D.GeneralInfo)
                            Fb = Nc_FHWA * Cu_BaseGeol + SoilEffects_Multiplier * BetaInteriorNc * SvE

#Region "report 4"
                            Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                            unitsub1(BinaryResources.GetInt(1)) = CStr(Math.Round(Nc_FHWA, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61265)
                            unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                            unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                            unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                            Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61962))
#End Region
                        End If

                    Case 7
                        If Fr = BinaryResources.GetDouble(8) Then
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 57820), TextDecoder.Decode("", 63005), CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 62430) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63506))
                            BetaInteriorNc = BinaryResources.GetDouble(8)
                        End If

                        Dim Nc_FHWA As Double = BinaryResources.GetDouble(690)
                        Dim Rqn As New PileCapacityMethods.PileCapacity()
                        If plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(16) And analysisSettings.DrilledPile_QRockMethod = BinaryResources.GetInt(0) Then
                            Fb = analysisSettings.DrilledPile_NcrRock * plateResults.MySL(iStage).RockQu
                            Messages.Add_TwoParameterMultiply(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 58513), TextDecoder.Decode("", 57711), TextDecoder.Decode("", 62844), CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 57976), CStr(Math.Round(analysisSettings.DrilledPile_NcrRock, BinaryResources.GetInt(2))), CStr(Math.Round(plateResults.MySL(iStage).RockQu, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().q)
                        Else
                            ' Formulation 7 first tries an SPT tip value, averaged from Z down to
                            ' Z − D·(resource)·x and corrected to N60 by the record's efficiency
                            ' over a resource constant, then a clay value for zero-friction
                            ' cohesive types. bTipFound starts from a resource-derived value.
                            Dim bTipFound As Boolean = BinaryResources.GetInt(0) <> 0
                            If designSection.SPTindex >= BinaryResources.GetInt(1) AndAlso plateResults.MySL(iStage).FrictionAngle > BinaryResources.GetDouble(8) Then
                                Dim ElBottom As Double = plateResults.Z - plateResults.D * BinaryResources.GetDouble(11) * CountryLookup.GeneralInfo().x
                                plateResults.MyNSPT(iStage) = project.SptRecords(designSection.SPTindex).GetAverageSPTfrom_EL1_To_EL2(boringData, plateResults.Z, ElBottom)
                                Dim iSoilType As Integer = plateResults.MySL(iStage).SoilType
                                If iSoilType = 0 OrElse (iSoilType - BinaryResources.GetInt(3) >= 0 AndAlso iSoilType - BinaryResources.GetInt(3) <= BinaryResources.GetInt(3)) Then
                                    If plateResults.MyNSPT(iStage) > BinaryResources.GetDouble(8) Then
                                        Dim N60 As Double = plateResults.MyNSPT(iStage) * project.SptRecords(designSection.SPTindex).nEfficiency / BinaryResources.GetDouble(98)
                                        Dim QpSPT As Double = Rqn.FHWA_1999_TipResistanceSPT(N60, SvE, plateResults.MySL(iStage), CountryLookup.Project3D.GeneralInfo)
                                        If QpSPT > BinaryResources.GetDouble(8) Then
                                            Fb = QpSPT
                                            bTipFound = BinaryResources.GetInt(1) <> 0
                                        End If
                                    End If
                                End If
                            End If

                            If (plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(0) Or plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(3)) AndAlso plateResults.MySL(iStage).FrictionAngle = BinaryResources.GetDouble(8) Then
                                Dim zRatioClay As Double = Math.Max((helicalPile.Z - plateResults.Z) * CountryLookup.GeneralInfo().z / plateResults.D, BinaryResources.GetDouble(8))
                                Dim QpClay As Double = Rqn.FHWA_1999_qtipClays(zRatioClay, plateResults.MySL(iStage).Cohesion, CountryLookup.Project3D.GeneralInfo)
                                If QpClay > BinaryResources.GetDouble(8) Then
                                    Fb = QpClay
                                    bTipFound = BinaryResources.GetInt(1) <> 0
                                End If
                            End If

                            ' When bTipFound is set, Fb is recomputed from BearingFactorNc and the
                            ' SvE term, and that sum is what is reported. When neither estimate
                            ' gave a positive value, Fb keeps its earlier value, 0 on this path.
                            If bTipFound Then
                                Dim zRatio As Double = Math.Max((helicalPile.Z - plateResults.Z) * CountryLookup.GeneralInfo().z / plateResults.D, BinaryResources.GetDouble(8))
                                Nc_FHWA = Rqn.BearingFactorNc(plateResults.Esoil(iStage), Cu_BaseGeol, zRatio, CountryLookup.Project3D.GeneralInfo)
                                Fb = Nc_FHWA * Cu_BaseGeol + SoilEffects_Multiplier * BetaInteriorNc * SvE

                                Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                                Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                                Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                                Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                                unitsub1(BinaryResources.GetInt(1)) = CStr(Math.Round(Nc_FHWA, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61265)
                                unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                                unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                                unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                                Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 62959))
                            End If
                        End If

                    Case 5
                        ' Formulation 5 sets Fb on this line. The API coefficient and Nc computed
                        ' below for the three listed soil codes are only reported.
                        Fb = BinaryResources.GetDouble(690) * Cu_BaseGeol + SoilEffects_Multiplier * (BetaInteriorNc - BinaryResources.GetDouble(9)) * SvE

                        If plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(1) Or plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(2) Or plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(3) Then
                            Dim Acoef As Double = BinaryResources.GetDouble(9)
                            Messages.Add_SimpleText(TextDecoder.Decode("", 61322))
                            Dim PhiLimit As Double = BinaryResources.GetDouble(97)
                            If plateResults.MySL(iStage).FrictionAngle < PhiLimit Then
                                Messages.Add_SimpleText(TextDecoder.Decode("", 58373))
                            Else
                                Dim zRatio As Double = Math.Max((helicalPile.Z - plateResults.Z) * CountryLookup.GeneralInfo().z / plateResults.D, BinaryResources.GetDouble(8))
                                Messages.Add_TwoParameterFraction(TextDecoder.Decode("", 62955), "", TextDecoder.Decode("", 60674), "", TextDecoder.Decode("", 62912), "", CStr(Math.Round(zRatio, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61811))
                                Dim AdhesionCalc As New PileAdhesionModule.PileCalculator()
                                Dim NcApi As Double = CDbl(AdhesionCalc.getNc(sLayerAtZbase.FrictionAngle))
                                Acoef = CDbl(AdhesionCalc.getAcoefficient(sLayerAtZbase.FrictionAngle, helicalPile))
                                Messages.Add_SimpleEqual(GeometryHelpers.ConfigTextSeven, TextDecoder.Decode("", 59711), CStr(Math.Round(Acoef, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63072))
                                Messages.Add_SimpleEqual(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63229), CStr(Math.Round(NcApi, BinaryResources.GetInt(2))), TextDecoder.Decode("", 63650))
                            End If
                        End If

                    Case 8
                        ' The depth below the ground and the width Bwidth = D·Span drive the depth
                        ' factors through Atan(depth / width). For example, 4 and 2 give Atan(2) ≈
                        ' 1.107.
                        Dim DepthBelowSurface As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                        DepthBelowSurface -= plateResults.Z
                        DepthBelowSurface = Math.Max(DepthBelowSurface, BinaryResources.GetDouble(8))
                        Dim Bwidth As Double = plateResults.D * designSection.ProjectInfo.Span
                        Messages.Add_SimpleEqual(TextDecoder.Decode("", 60697), "", CStr(Math.Round(DepthBelowSurface, BinaryResources.GetInt(2))), designSection.ProjectInfo.Panel & TextDecoder.Decode("", 61882))

                        Dim NqVesic As Double = BinaryResources.GetDouble(446)
                        ' NqVesic is the tan-squared times exponential form when Fr is positive.
                        ' Otherwise it is a resource value, which keeps the divisions in dc and sc
                        ' finite.
                        If Fr > BinaryResources.GetDouble(8) Then
                            NqVesic = Math.Tan(BinaryResources.GetDouble(231) + Fr / BinaryResources.GetDouble(11)) ^ BinaryResources.GetDouble(11) * Math.Exp(BinaryResources.GetDouble(10) * Math.Tan(Fr))
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63728), TextDecoder.Decode("", 59724) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63145) & GeometryHelpers.SecondaryLabel & TextDecoder.Decode("", 59677) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59226) & CStr(Math.Round(NqVesic, BinaryResources.GetInt(2))), TextDecoder.Decode("", 61811))
                        Else
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63728), TextDecoder.Decode("", 59794), TextDecoder.Decode("", 61935))
                        End If

                        Dim dq As Double = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * Math.Tan(Fr) * (BinaryResources.GetDouble(9) - Math.Sin(Fr)) ^ BinaryResources.GetDouble(11) * Math.Atan(DepthBelowSurface / Bwidth)
                        Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 60629), TextDecoder.Decode("", 58441), TextDecoder.Decode("", 58457), "", "", TextDecoder.Decode("", 60874), "", TextDecoder.Decode("", 58474) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60154) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62800), "", TextDecoder.Decode("", 62177), "", TextDecoder.Decode("", 59943), "", "", "", CStr(Math.Round(dq, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60506))

                        ' For positive Fr, dc is built from dq and NqVesic·tan(Fr). For zero Fr,
                        ' it is a resource value plus a resource multiple of the Atan term over
                        ' NqVesic.
                        Dim dc As Double = If(Fr > BinaryResources.GetDouble(8), dq - (BinaryResources.GetDouble(9) - dq) / (NqVesic * Math.Tan(Fr)), BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * Math.Atan(DepthBelowSurface / Bwidth) / NqVesic)
                        Messages.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60629), TextDecoder.Decode("", 60795), TextDecoder.Decode("", 60629), TextDecoder.Decode("", 58441), TextDecoder.Decode("", 61087), TextDecoder.Decode("", 58260), TextDecoder.Decode("", 58441), TextDecoder.Decode("", 57351) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57556), TextDecoder.Decode("", 63728), CStr(Math.Round(dc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62177))
                        Messages.Add_SimpleEqual(TextDecoder.Decode("", 60629), TextDecoder.Decode("", 61393), TextDecoder.Decode("", 58457), TextDecoder.Decode("", 62124))

                        Dim sc As Double = BinaryResources.GetDouble(9) + BetaInteriorNc / NqVesic
                        Dim sq As Double = BinaryResources.GetDouble(9) + Math.Tan(Fr)
                        Messages.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60629), TextDecoder.Decode("", 61667), TextDecoder.Decode("", 58457), "", TextDecoder.Decode("", 60874), TextDecoder.Decode("", 57513), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 61341), TextDecoder.Decode("", 63728), CStr(Math.Round(sc, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62804))
                        Messages.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 60629), TextDecoder.Decode("", 62094), TextDecoder.Decode("", 58457), "", TextDecoder.Decode("", 60874), TextDecoder.Decode("", 59054) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 59810), "", TextDecoder.Decode("", 60674), "", CStr(Math.Round(sq, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58938))

                        ' The cohesion term here multiplies NqVesic, with dc and sc, by Cu. The
                        ' surcharge term uses dq·sq·(BetaInteriorNc − resource)·SvE, and the width
                        ' term is added as in formulation 0.
                        Fb = dc * sc * NqVesic * Cu_BaseGeol + dq * sq * (BetaInteriorNc - BinaryResources.GetDouble(9)) * SvE
                        AdjustedMass *= designSection.ProjectInfo.Gap
                        Dim Term3 As Double = BinaryResources.GetDouble(17) * AdjustedMass * plateResults.D * Ngamma * designSection.ProjectInfo.Span
                        Fb += Term3

#Region "report 8"
                        Dim unitsub1 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub2 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub3 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub4 As String() = New String(BinaryResources.GetInt(16) - 1) {}

                        unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59914)
                        unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                        unitsub1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59679) & GeometryHelpers.ConfigTextFour
                        unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)
                        unitsub1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63741) & GeometryHelpers.ConfigTextNine
                        unitsub2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60242)
                        unitsub1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60697)
                        unitsub2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57545)
                        unitsub1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61752)
                        unitsub2(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextNine

                        Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 60234))
#End Region

                    Case 9
                        If Fr = BinaryResources.GetDouble(8) Then
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 57820), TextDecoder.Decode("", 63005), CStr(BinaryResources.GetInt(1)), TextDecoder.Decode("", 62430) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 63506))
                            BetaInteriorNc = BinaryResources.GetDouble(8)
                        End If

                        Dim Nc_FHWA As Double = BinaryResources.GetDouble(690)
                        Dim Rqn As New PileCapacityMethods.PileCapacity()
                        ' For the cohesive type code with zero Fr, CALTRANS8_Qu_Clays uses Cu and
                        ' cTipave. cTipave is the lower of the boring layer elevation and the
                        ' ground surface, minus plate Z, floored. LayerDB is floored at a resource
                        ' index before boringData.EL is read.
                        If plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(0) And Fr = BinaryResources.GetDouble(8) Then
                            Messages.Add_SimpleText(TextDecoder.Decode("", 60368))
                            Dim Fk As New MOD_Pile_DRILLED.FHWA_DRILLED_PILE_METHODS()

                            Dim LayerDB As Integer = SurfaceLineModule.LayerIndexAtEL(boringData, plateResults.Z)
                            LayerDB = Math.Max(LayerDB, BinaryResources.GetInt(0))

                            Dim ZsurfaceLayer As Double = SurfaceCalculations.Y_SurfaceGeneral(BinaryResources.GetInt(1), plateResults.X, designSection)
                            Dim cTipave As Double = Math.Min(boringData.EL(LayerDB), ZsurfaceLayer) - plateResults.Z
                            cTipave = Math.Max(cTipave, BinaryResources.GetDouble(8))
                            Messages.Add_SimpleEqual(TextDecoder.Decode("", 57805), TextDecoder.Decode("", 61060), CStr(Math.Round(cTipave, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.pan & TextDecoder.Decode("", 57359))

                            Fb = Fk.CALTRANS8_Qu_Clays(Cu_BaseGeol, cTipave, plateResults.D, CountryLookup.Project3D.GeneralInfo, Messages)
                        ElseIf plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(16) And analysisSettings.DrilledPile_QRockMethod = BinaryResources.GetInt(0) Then
                            Fb = analysisSettings.DrilledPile_NcrRock * plateResults.MySL(iStage).RockQu
                            Messages.Add_TwoParameterMultiply(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 58513), TextDecoder.Decode("", 57711), TextDecoder.Decode("", 62844), CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.b & TextDecoder.Decode("", 61785), CStr(Math.Round(analysisSettings.DrilledPile_NcrRock, BinaryResources.GetInt(2))), CStr(Math.Round(plateResults.MySL(iStage).RockQu, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().q)
                        Else
                            Dim zRatio As Double = Math.Max((helicalPile.Z - plateResults.Z) * CountryLookup.GeneralInfo().z / plateResults.D, BinaryResources.GetDouble(8))
                            Nc_FHWA = Rqn.BearingFactorNc(plateResults.Esoil(iStage), Cu_BaseGeol, zRatio, CountryLookup.Project3D.GeneralInfo)
                            Fb = Nc_FHWA * Cu_BaseGeol + SoilEffects_Multiplier * BetaInteriorNc * SvE

                            Dim unitsub1 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub2 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub3 As String() = New String(BinaryResources.GetInt(3) - 1) {}
                            Dim unitsub4 As String() = New String(BinaryResources.GetInt(3) - 1) {}

                            unitsub1(BinaryResources.GetInt(1)) = CStr(Math.Round(Nc_FHWA, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 61265)
                            unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 63005)
                            unitsub1(BinaryResources.GetInt(0)) = GeometryHelpers.ConfigTextFour
                            unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)

                            Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 61962))
                        End If

                    Case 12
                        Dim sc_Shape As Double = BinaryResources.GetDouble(9)
                        Dim sq_Shape As Double = BinaryResources.GetDouble(9)
                        Dim sg_Shape As Double = BinaryResources.GetDouble(9)
                        Dim dc_Depth As Double = BinaryResources.GetDouble(9)
                        Dim dq_Depth As Double = BinaryResources.GetDouble(9)
                        Dim dg_Depth As Double = BinaryResources.GetDouble(9)

                        ' Formulation 12 replaces Nc_Interior with (BetaInteriorNc −
                        ' resource)·cot(Fr) when the friction angle is positive. Otherwise it
                        ' keeps the resource value.
                        Nc_Interior = BinaryResources.GetDouble(690)
                        If sLayerAtZbase.FrictionAngle > BinaryResources.GetDouble(8) Then
                            Nc_Interior = (BetaInteriorNc - BinaryResources.GetDouble(9)) * GeometryHelpers.cot(Fr)
                        End If
                        Messages.Add_SimpleText(TextDecoder.Decode("", 61054))

                        ' The shape factors use the width-to-plug ratio D·Span / PlugLnght. For
                        ' example, a width of 1 and a plug length of 4 give 0.25 in sc, sq and sg.
                        sc_Shape = BinaryResources.GetDouble(9) + BetaInteriorNc / Nc_Interior * (plateResults.D * designSection.ProjectInfo.Span / PlugLnght)
                        Messages.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57837), TextDecoder.Decode("", 63728), TextDecoder.Decode("", 58457), "", TextDecoder.Decode("", 60874), TextDecoder.Decode("", 57513), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 61341), TextDecoder.Decode("", 63728), CStr(Math.Round(sc_Shape, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62688))

                        sq_Shape = BinaryResources.GetDouble(9) + plateResults.D * designSection.ProjectInfo.Span / PlugLnght * Math.Tan(Fr)
                        Messages.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57837), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 58457), "", TextDecoder.Decode("", 60874), TextDecoder.Decode("", 62162), TextDecoder.Decode("", 57825), TextDecoder.Decode("", 61219), "", CStr(Math.Round(sq_Shape, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62688))

                        sg_Shape = BinaryResources.GetDouble(9) - BinaryResources.GetDouble(22) * (plateResults.D * designSection.ProjectInfo.Span / PlugLnght)
                        ' Only sq_Shape is floored. sg_Shape is reported and used as computed, so
                        ' a large width-to-plug ratio can make it negative.
                        sq_Shape = Math.Max(sq_Shape, BinaryResources.GetDouble(8))
                        Messages.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 57837), TextDecoder.Decode("", 60909), TextDecoder.Decode("", 58457), "", TextDecoder.Decode("", 61087), TextDecoder.Decode("", 63679), TextDecoder.Decode("", 57825), TextDecoder.Decode("", 61219), "", CStr(Math.Round(sg_Shape, BinaryResources.GetInt(2))), TextDecoder.Decode("", 62688))

                        ' kDepth is Atan(PlugLnght / width). For example, 4 / 1 gives about 1.33,
                        ' which feeds dc_Depth and dq_Depth. dg_Depth stays at the resource value.
                        Dim kDepth As Double = Math.Atan(PlugLnght / (plateResults.D * designSection.ProjectInfo.Span))
                        Messages.Add_SimpleEqual(TextDecoder.Decode("", 57862), "", TextDecoder.Decode("", 58672) & CStr(Math.Round(kDepth, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58589))

                        dc_Depth = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(22) * kDepth
                        Messages.Add_SimpleEqual(TextDecoder.Decode("", 60657), TextDecoder.Decode("", 63728), TextDecoder.Decode("", 61763) & CStr(Math.Round(dc_Depth, BinaryResources.GetInt(2))), "")

                        dq_Depth = BinaryResources.GetDouble(9) + BinaryResources.GetDouble(11) * kDepth * Math.Tan(Fr) * (BinaryResources.GetDouble(9) - Math.Sin(Fr)) ^ BinaryResources.GetDouble(11)
                        Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 60657), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 58457), "", "", TextDecoder.Decode("", 60874), "", TextDecoder.Decode("", 58474) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 60154) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 62800), "", TextDecoder.Decode("", 62177), "", TextDecoder.Decode("", 59943), "", "", "", CStr(Math.Round(dq_Depth, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60506))

                        dg_Depth = BinaryResources.GetDouble(9)
                        Messages.Add_SimpleEqual(TextDecoder.Decode("", 60657), TextDecoder.Decode("", 60909), TextDecoder.Decode("", 58457), "")

                        Dim NcTerm As Double = Nc_Interior * sc_Shape * dc_Depth
                        Dim NqTerm As Double = BetaInteriorNc * sq_Shape * dq_Depth
                        Dim NgTerm As Double = Ngamma * sg_Shape * dg_Depth
                        Messages.Add_ThreeParameterMultiply(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 60407), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63728), TextDecoder.Decode("", 57837), TextDecoder.Decode("", 63728), TextDecoder.Decode("", 60697), TextDecoder.Decode("", 63728), CStr(Math.Round(NcTerm, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57962))
                        Messages.Add_ThreeParameterMultiply(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 59696), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 57837), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 60697), TextDecoder.Decode("", 63005), CStr(Math.Round(NqTerm, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57962))
                        Messages.Add_ThreeParameterMultiply(TextDecoder.Decode("", 61752), TextDecoder.Decode("", 60350), TextDecoder.Decode("", 61752), TextDecoder.Decode("", 60909), TextDecoder.Decode("", 57837), TextDecoder.Decode("", 60909), TextDecoder.Decode("", 60697), TextDecoder.Decode("", 60909), CStr(Math.Round(NgTerm, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57962))

                        ' The three factor products feed the sum. The surcharge term subtracts a
                        ' resource value from NqTerm, and the width term uses NgTerm with the
                        ' Gap-scaled unit weight.
                        Fb = NcTerm * Cu_BaseGeol + (NqTerm - BinaryResources.GetDouble(9)) * SvE
                        AdjustedMass *= designSection.ProjectInfo.Gap
                        Dim Term3 As Double = BinaryResources.GetDouble(17) * AdjustedMass * plateResults.D * NgTerm * designSection.ProjectInfo.Span
                        Fb += Term3

#Region "report 12"
                        Dim unitsub1 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub2 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub3 As String() = New String(BinaryResources.GetInt(16) - 1) {}
                        Dim unitsub4 As String() = New String(BinaryResources.GetInt(16) - 1) {}

                        unitsub1(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60302)
                        unitsub2(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 59696)
                        unitsub1(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 59679) & GeometryHelpers.ConfigTextFour
                        unitsub2(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 61508)
                        unitsub1(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63741) & GeometryHelpers.ConfigTextNine
                        unitsub2(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 60242)
                        unitsub1(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 60697)
                        unitsub2(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 57545)
                        unitsub1(BinaryResources.GetInt(15)) = TextDecoder.Decode("", 61752)
                        unitsub2(BinaryResources.GetInt(15)) = GeometryHelpers.ConfigTextNine & TextDecoder.Decode("", 62224)

                        Messages.Add_MergeGeneric(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), unitsub3, unitsub1, unitsub2, unitsub4, CStr(Math.Round(Fb, CountryLookup.Project3D.GeneralInfo.RoundingDigits)), CountryLookup.Project3D.GeneralInfo.UnitName & TextDecoder.Decode("", 59623))
#End Region
                End Select

                'limit on the D gamma term
                If analysisSettings.OptionLimitBearingDgamma AndAlso sLayerAtZbase.SoilType <> BinaryResources.GetInt(0) Then
                    ' For non-cohesive type codes, the unit resistance is capped at
                    ' γ'·LimitFactorBearingDgamma·(BetaInteriorNc − resource)·D / scalerI. In
                    ' formulations 0, 8, 10 and 12, γ' has already been scaled by Gap at this
                    ' point.
                    Dim FbLimit As Double = AdjustedMass * analysisSettings.LimitFactorBearingDgamma * (BetaInteriorNc - BinaryResources.GetDouble(9)) * plateResults.D / scalerI
                    Messages.Add_SimpleText(TextDecoder.Decode("", 60513))
                    Messages.Add_ThreeParameterMerge(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 60042), GeometryHelpers.ConfigTextNine, TextDecoder.Decode("", 60242), "", "", "", CStr(analysisSettings.LimitFactorBearingDgamma) & TextDecoder.Decode("", 61580), TextDecoder.Decode("", 63005), "", "", TextDecoder.Decode("", 58648), TextDecoder.Decode("", 57545), "", "", CStr(Math.Round(FbLimit, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)
                    Fb = Math.Min(Fb, FbLimit)
                    Messages.Add_SimpleEqual(TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), CStr(Math.Round(Fb, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.UnitName)
                End If
            End If

            ' FbUnit keeps the unit value for the report. Fb then becomes a force by multiplying
            ' with the plate area, so a unit value of 200 with Ah = 0.5 gives 100.
            Dim FbUnit As Double = Fb
            Fb *= plateResults.Ah
            Messages.Add_TwoParameterMultiply(TextDecoder.Decode("", 57711), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 62169), TextDecoder.Decode("", 57825), CStr(Math.Round(Fb, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.b, CStr(Math.Round(FbUnit, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().c, CStr(Math.Round(plateResults.Ah, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().pan & TextDecoder.Decode("", 62177))

            ' The stored values are the friction angle converted back by the inverse resource
            ' ratio, Cu_BaseGeol after adhesion, the final BetaInteriorNc, and the possibly capped
            ' SvE.
            plateResults.PHI(iStage) = Math.Round(Fr * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
            plateResults.c(iStage) = Cu_BaseGeol
            plateResults.nQ(iStage) = BetaInteriorNc
            plateResults.V_SVE(iStage) = SvE

            'rock tip from unconfined strength
            If analysisSettings.BearingCapEquation = BinaryResources.GetInt(19) Then
                If plateResults.MySL(iStage).SoilType = BinaryResources.GetInt(16) Then
                    Dim QgrossQult As Double = SoilFormulas.BearingFormulas.Fb_RockSalman2024FromQu(plateResults.MySL(iStage), plateResults.MySL(iStage).RQD, plateResults.MySL(iStage).REC, CountryLookup.Project3D.GeneralInfo, Messages, analysisSettings.SalmanDontLimitTCPto2INCH)

                    If QgrossQult >= BinaryResources.GetDouble(8) Then
                        Messages.Add_SimpleText(TextDecoder.Decode("", 63212))
                        Fb = QgrossQult * plateResults.Ah
                        Messages.Add_TwoParameterMultiply(TextDecoder.Decode("", 57711), TextDecoder.Decode("", 59286), TextDecoder.Decode("", 63005), TextDecoder.Decode("", 60579), TextDecoder.Decode("", 62169), TextDecoder.Decode("", 57825), CStr(Math.Round(Fb, BinaryResources.GetInt(2))), CountryLookup.Project3D.GeneralInfo.b, CStr(Math.Round(FbUnit, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().c, CStr(Math.Round(plateResults.Ah, BinaryResources.GetInt(2))) & CountryLookup.GeneralInfo().pan & TextDecoder.Decode("", 62177))
                    Else
                        Messages.Add_SimpleText(TextDecoder.Decode("", 61231))
                    End If
                Else
                    Messages.Add_SimpleText(TextDecoder.Decode("", 59460))
                End If
            End If

            ' iWant selects the outputs: one resource code writes both arrays, another only
            ' compression, and −1 only tension. Other values write neither, while zDf and the
            ' return value always receive Fb.
            If iWant = BinaryResources.GetInt(1) Or iWant = BinaryResources.GetInt(0) Then plateResults.CAPGEOULT(iStage) = Fb
            If iWant = BinaryResources.GetInt(1) Or iWant = -1 Then plateResults.CAPGEOULT_TENS(iStage) = Fb

            ' zDf is ByRef. The dispatcher passes its own tipValue here, so that caller's tipValue
            ' also receives the plate force.
            zDf = Fb

            Return Fb

        End Function

#End Region

    End Class
End Module
