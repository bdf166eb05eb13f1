' Adjusts soil properties and shaft friction at each pile stress point from in-situ test records
' (SPT, DCP and CPT), then works out corrosion thickness losses and scales structural capacities
' to match. The CPT shaft-friction dispatcher sends each call to one of seven per-method routines,
' and each routine writes STRP.tf_shaft point by point. CalculateCorrosionThickness fills
' RES.TlossSteel and RES.TlossProtect for a stage. CalculateCapacityDueToCorrosion and
' AdjustPlateSTR_ForCorrosionLoss then read those arrays, so the thickness routine must run first
' for the same stage index.
Imports DeepEx
Imports VB = Microsoft.VisualBasic
Imports System.Math
Imports DeepDiaph.MODdefSECTION
Imports HelixVB.MODsoil


Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

#Region "Adjust spt going by section and factors"

        ''' <summary>
        ''' Runs only when the settings ask for properties estimated from field tests; each stress
        ''' point's soil layer is then updated in place from the SPT boring at that point's
        ''' elevation, in the project's unit system.
        ''' </summary>
        Public Sub AdjustStressPointsLateralAnalysisParameters(ByRef MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MySPT As SptAnalysis.BoringRecord, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

            If HA.LateralAssume.EstimatePropertiesFromSPTOrCPT = True Then
                For i = 0 To STRP.SL.GetUpperBound(0)
                    MySPT.SetLateralAnalysisParametersAtElevation(STRP.SL(i), MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Next
            End If
        End Sub


        ''' <summary>
        ''' Works the same way as the SPT version, but takes its values from a DCP record.
        ''' </summary>
        Public Sub AdjustStressPointsLateralAnalysisParametersDCP(ByRef MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyDCP As MOD_DCP.DCP_Record, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

            If HA.LateralAssume.EstimatePropertiesFromSPTOrCPT = True Then
                For i = 0 To STRP.SL.GetUpperBound(0)
                    MyDCP.SetLateralAnalysisParametersAtElevation(STRP.SL(i), MOD_3D_Project.Project3D.GeneralInfo.UnitSystem)
                Next
            End If
        End Sub


        ''' <summary>
        ''' Rewrites friction angle and cohesion at each stress point from the CPT log, then applies
        ''' the code's partial factors. A point is changed only when its depth lies inside the log
        ''' and the log's SBTn there is at least 1; all other points keep their values.
        ''' </summary>
        Public Sub AdjustStressPointsFromCPTlog(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef EQ_TYPE As Integer, ByRef HP As Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef P3 As CountryLookup.ProjectModel)

            Dim i1 As Integer = STRP.fr.GetUpperBound(0)
            ' Uses the first active stage of the pile; if no stage is active, the caller's MyN1 is
            ' kept.
            Dim MyN As Integer = MyN1
            For i = 0 To HP.IsActive.GetUpperBound(0)
                If HP.IsActive(i) = True Then
                    MyN = i
                    Exit For
                End If
            Next
            Dim EL_surf As Double = ModMain.Y_SurfaceGeneral(MyN, HP.X, DS)
            ' Depth below ground is measured from the elevation of the boring's first layer, so
            ' the result of the line above is replaced.
            EL_surf = P3.Borings(DS.BoringIndex).Layers(1).EL

            Dim DepthSample As Double
            Dim j As Integer
            For i = 0 To i1
                ' Z is an elevation, so depth is surface minus Z. For example, a surface at 100
                ' and Z of 92 give a depth of 8.
                DepthSample = EL_surf - STRP.Z(i)
                ' A negative index means the depth is outside the sounding, and the point is left
                ' as it is.
                j = MyCPT.FindIndexAtDepth(DepthSample)
                If j >= 0 Then

                    If MyCPT.LogPoints(j).SBTn >= 1 Then
                        STRP.SL(i).Cohesion = 0.0#
                        STRP.SL(i).Cohesion = STRP.c(i)  'save this for later if we have
                        STRP.SL(i).UndrainedShearStrength = STRP.SL(i).Cohesion
                        MyCPT.AdjustSoilAtDepth(STRP.SL(i), DepthSample, DS.ProjectInfo, False, HA.Soil_EstimateE_FromSPT, HA.Soil_EstimateOCR_FromSPT)
                        STRP.fr(i) = STRP.SL(i).FrictionAngle
                        If STRP.SL(i).SoilType = MODsoils.SoilType.CLAY Then STRP.c(i) = STRP.SL(i).UndrainedShearStrength
                        ' Reduces friction on the tangent, not on the angle. For example, 30° with
                        ' F_Fr = 1.25 gives tan 30° = 0.577, divided by 1.25 gives 0.462, and atan
                        ' gives 24.8°. A factor of 0 or below, or exactly 1, leaves the angle
                        ' alone.
                        If tempUserCode.Cases(0).F_Fr <> 1.0# And tempUserCode.Cases(0).F_Fr > 0 Then
                            Dim PHI As Double = STRP.fr(i)
                            Dim FACTOR As Double = 1.0#
                            PHI = STRP.fr(i) * PI / 180.0#
                            FACTOR = 180.0# / PI
                            STRP.fr(i) = Atan(Tan(PHI) / tempUserCode.Cases(0).F_Fr) * FACTOR
                            STRP.SL(i).FrictionAngle = STRP.fr(i)
                        End If

                        If STRP.SL(i).SoilType = MODsoils.SoilType.CLAY Then
                            ' In an undrained stage, clay is given zero friction and takes its
                            ' strength from Su alone, before the Su factor is applied.
                            If DS.Stages(MyN).UndrainedAnalysis > 0 Then
                                STRP.fr(i) = 0.0#
                                STRP.c(i) = STRP.SL(i).UndrainedShearStrength
                            End If

                            ' Clay strength is divided by F_Su and non-clay cohesion by F_C, so a
                            ' factor of 2 halves c. A factor of exactly 1 skips the division.
                            If tempUserCode.Cases(0).F_Su <> 1.0# Then
                                STRP.c(i) *= (1.0# / tempUserCode.Cases(0).F_Su)
                            End If
                        Else 'sand
                            If tempUserCode.Cases(0).F_C <> 1.0# Then
                                STRP.c(i) *= (1.0# / tempUserCode.Cases(0).F_C)
                            End If
                        End If

                    End If
                End If
            Next
        End Sub

        ''' <summary>
        ''' Chooses the unit shaft friction method by MyMethodSide, from 1 to 7. Any other value
        ''' leaves STRP.tf_shaft untouched. Only method 7 uses the plugging, inner-friction and
        ''' service-value flags.
        ''' </summary>
        Public Sub AdjustStressPointDesignShearFromCPTlog(ByRef MyMethodSide As Integer, ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PercentP As Double, ByRef HP As Helical_Pile, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef HRES As MOD_HelicalPileResults.HelicalPileResults, ByRef IsPlugged As Boolean, Optional ByVal IsInnerSkinFriction As Boolean = False, Optional ByVal IsServiceValue As Boolean = False)
            Select Case MyMethodSide
                Case 1  'LPC
                    AdjustStressDesignShearCPT_LPCmethod(MyN1, DS, MyCPT, tempUserCode, STRP)

                Case 2  'FHWA 
                    AdjustStressDesignShearCPT_FHWA_GEC8method(MyN1, DS, MyCPT, tempUserCode, STRP, PercentP)

                Case 3  '2015 EC7
                    AdjustStressDesignShearCPT_EC7(MyN1, DS, MyCPT, tempUserCode, STRP, PercentP, HP)

                Case 4
                    AdjustStressDesignShearCPT_LCPC_method(MyN1, DS, MyCPT, tempUserCode, STRP, HP)

                Case 5
                    AdjustStressDesignShearCPT_ElsamiFellenius_method(MyN1, DS, MyCPT, tempUserCode, STRP, HA)

                Case 6
                    AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(MyN1, DS, MyCPT, tempUserCode, STRP, HA)

                Case 7
                    AdjustStressDesignShearCPT_GermanMethod(MyN1, DS, MyCPT, tempUserCode, STRP, HP.PileInstallMethod, IsPlugged, IsInnerSkinFriction, IsServiceValue)

            End Select
        End Sub

        ''' <summary>
        ''' Each routine below skips points whose qC is negative, so those points keep their earlier
        ''' tf_shaft.
        ''' </summary>
        Public Sub AdjustStressDesignShearCPT_LPCmethod(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint)
            Dim MyLPC As New CPT_LPC_method
            For i = 0 To STRP.SL.GetUpperBound(0)
                If STRP.SL(i).qC >= 0 Then

                    Dim MyCSect As concreteSection
                    ' The pile type is read per point from the non-helical section at that point,
                    ' so a pile whose section changes along its length can get a different
                    ' friction rule at each depth.
                    MyCSect = ModMain.NonHelicalSections(STRP.NHsectionID(i)).getConcreteSection
                    Dim Ptype As Integer = MyCSect.Type

                    STRP.tf_shaft(i) = (MyLPC.Return_fs(Ptype, STRP.SL(i).qC, STRP.SL(i), DS.ProjectInfo))

                End If
            Next
        End Sub


        Public Sub AdjustStressDesignShearCPT_FHWA_GEC8method(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PercentP As Double)
            Dim MyFHW As New CPT_FHWA_GE8
            For i = 0 To STRP.SL.GetUpperBound(0)
                If STRP.SL(i).qC >= 0 Then
                    Dim MyCSect As concreteSection
                    MyCSect = ModMain.NonHelicalSections(STRP.NHsectionID(i)).getConcreteSection
                    Dim Ptype As Integer = MyCSect.Type

                    ' Friction depends only on qC, soil type and PercentP; the section type found
                    ' above does not enter the call.
                    STRP.tf_shaft(i) = MyFHW.Return_fsBase_FHWA(STRP.SL(i).qC, STRP.SL(i).SoilType, DS.ProjectInfo, PercentP)

                End If
            Next
        End Sub

        Public Sub AdjustStressDesignShearCPT_EC7(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PercentP As Double, ByRef HP As Helical_Pile)
            Dim MyEC7 As New CPT_EC7_Method
            For i = 0 To STRP.SL.GetUpperBound(0)
                If STRP.SL(i).qC >= 0 Then
                    ' Uses the pile's install method, together with soil type and qC, to pick the
                    ' friction value.
                    STRP.tf_shaft(i) = MyEC7.Return_Sidefs(STRP.SL(i).SoilType, HP.PileInstallMethod, STRP.SL(i).qC, DS.ProjectInfo)
                End If
            Next
        End Sub

        Public Sub AdjustStressDesignShearCPT_LCPC_method(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile)
            Dim MyLCC As New CPT_LCPC_Method_1982
            For i = 0 To STRP.SL.GetUpperBound(0)

                If STRP.SL(i).qC >= 0 Then
                    Dim MyCSect As concreteSection
                    MyCSect = ModMain.NonHelicalSections(STRP.NHsectionID(i)).getConcreteSection
                    ' Ptype starts at 0 and becomes 2 when the section has an external casing, or
                    ' when it is of the listed steel type with no concrete fill.
                    Dim Ptype As Integer = 0
                    If MyCSect.HasExternalCasing = True Then Ptype = 2
                    If MyCSect.Type = BinaryResources.GetInt(20) Then
                        If MyCSect.SteelSecHasConc = False Then Ptype = 2
                    End If
                    ' The larger of the shaft diameter and the fin diameter at the point is passed
                    ' as the pile size.
                    STRP.tf_shaft(i) = MyLCC.Return_fs(HP.PileInstallMethod, Ptype, Max(STRP.D_Shaft(i), STRP.D_FINS(i)), STRP.SL(i).qC, STRP.SL(i).SoilType, DS.ProjectInfo)
                End If
            Next
        End Sub

        Public Sub AdjustStressDesignShearCPT_ElsamiFellenius_method(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Dim MyELF As New CPT_Elsami_Fellenious_Method
            ' The pile diameter is taken once from the first point's section and converted with
            ' ConvDX, so every depth uses the same size.
            Dim Dpile As Double = ModMain.NonHelicalSections(STRP.NHsectionID(0)).getD
            Dim topvert As Integer
            Dim DEPTHCPT As Double
            For i = 1 To STRP.SVeff.GetUpperBound(0)
                If STRP.SVeff(i) > 0 Then
                    topvert = i - 1
                    Exit For
                End If
            Next

            Dpile *= DS.ProjectInfo.ConvDX
            For i = 0 To STRP.SL.GetUpperBound(0)
                If STRP.SL(i).qC >= 0 Then
                    DEPTHCPT = ModMain.Y_SurfaceGeneral(MyN1, STRP.X(i), DS) - STRP.Z(i)
                    ' Points above the ground surface at their own X give a negative depth and are
                    ' skipped.
                    If DEPTHCPT >= 0 Then
                        STRP.tf_shaft(i) = MyELF.Returnfs(STRP.SL(i).qS, STRP.SL(i).qC, DS.ProjectInfo, HA.CPT_fs_PercentToUpper, DEPTHCPT, Dpile)
                    End If
                End If
            Next

        End Sub

        Public Sub AdjustStressDesignShearCPT_DUCTILE_DRIVEN_TRM(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
            Dim MyDRIV As New CPT_DIP_TRM_Piles
            ' Diameter and depth are handled as in the Elsami-Fellenius routine; the friction also
            ' uses the point's effective vertical stress.
            Dim Dpile As Double = ModMain.NonHelicalSections(STRP.NHsectionID(0)).getD
            Dim topvert As Integer
            Dim DEPTHCPT As Double
            For i = 1 To STRP.SVeff.GetUpperBound(0)
                If STRP.SVeff(i) > 0 Then
                    topvert = i - 1
                    Exit For
                End If
            Next

            Dpile *= DS.ProjectInfo.ConvDX
            For i = 0 To STRP.SL.GetUpperBound(0)
                If STRP.SL(i).qC >= 0 Then
                    DEPTHCPT = ModMain.Y_SurfaceGeneral(MyN1, STRP.X(i), DS) - STRP.Z(i)
                    If DEPTHCPT >= 0 Then

                        STRP.tf_shaft(i) = MyDRIV.Returnfs(STRP.SL(i).SoilType, STRP.SL(i).qC, DS.ProjectInfo, HA.CPT_fs_PercentToUpper, DEPTHCPT, STRP.SL(i).SVeff)
                    End If
                End If
            Next

        End Sub

        Public Sub AdjustStressDesignShearCPT_GermanMethod(ByVal MyN1 As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef MyCPT As CptAnalysis.CptSounding, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef MyPileInstallMethod As Integer, ByRef IsPlugged As Boolean, Optional ByVal IsInnerPlug As Boolean = False, Optional ByVal IsServiceValue As Boolean = False)
            For i = 0 To STRP.SL.GetUpperBound(0)
                If STRP.SL(i).qC >= 0 Then
                    Dim MyCSect As concreteSection
                    MyCSect = ModMain.NonHelicalSections(STRP.NHsectionID(i)).getConcreteSection
                    Dim Ptype As Integer = MyCSect.Type
                    Dim MySu As Double = STRP.SL(i).UndrainedShearStrength
                    ' Depth is measured from the ground surface at the point's own X in stage
                    ' MyN1. The CPT log is then searched at that depth.
                    Dim DEpthc As Double = ModMain.Y_SurfaceGeneral(MyN1, STRP.X(i), DS) - STRP.Z(i)
                    Dim indxI As Integer = MyCPT.FindIndexAtDepth(DEpthc)
                    Dim IsClay As Boolean = False
                    ' When the log covers the depth, its mean Su replaces the layer Su, and the
                    ' point counts as clay only if that Su is positive. When the log does not
                    ' cover it, the layer's soil type decides.
                    If indxI >= 0 Then
                        MySu = MyCPT.LogPoints(indxI).MeanSu
                        If MySu > 0 Then IsClay = True
                    Else
                        If STRP.SL(i).SoilType = MODsoils.SoilType.CLAY Then IsClay = True
                    End If
                    STRP.tf_shaft(i) = CPT_GermanCode.Return_fs(MyPileInstallMethod, STRP.SL(i).qC, IsClay, DS.ProjectInfo, DS.Stages(MyN1).GeneralInfo.CPT_fs_PercentToUpper, IsPlugged, IsInnerPlug, MySu, IsServiceValue)
                End If
            Next
        End Sub

#End Region

#Region "Handle Galvanized Capacities of Helical As Necessary"
        ''' <summary>
        ''' Stores, for stage MyN, the steel thickness loss and the loss of the protective coating,
        ''' using the chosen corrosion approach (0, 1 or 2) and the design time.
        ''' </summary>
        Public Sub CalculateCorrosionThickness(ByRef MyN As Integer, ByRef H As Helical_Anchor, ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef SP As Helical_Pile, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)
            Dim TGALV As Double = SP.Tgalvanize
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
                TGALV *= 0.001
            Else
                TGALV *= 0.1 * UnitConvert(1).Dx / UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).Dx
            End If

            Dim LOSSGAL As Double
            Dim LOSSSTEEL As Double
            Dim TIMEV As Double
            Dim TIMEN As Double


            Select Case HA.CorrosionApproach
                Case 0  'ICC-AC358

                    ' With galvanizing and protection type 0, zinc is lost first. Once the loss
                    ' passes 2 × TGALV, it is capped there, and the design time left over is
                    ' charged to steel at the type 1 rate.
                    If SP.Tgalvanize > 0 AndAlso SP.ProtectionType = 0 Then
                        LOSSGAL = ThicknessLoss_ICC_AC358(SP.ProtectionType, HA.TimeDesign, MOD_3D_Project.Project3D.GeneralInfo)
                        If LOSSGAL > TGALV * 2 Then
                            LOSSGAL = TGALV * 2
                            TIMEV = HA.TimeDesign - TimeFrom_ThicknessLoss_ICC_AC358(SP.ProtectionType, TGALV * 2, MOD_3D_Project.Project3D.GeneralInfo)
                            LOSSSTEEL = ThicknessLoss_ICC_AC358(1, TIMEV, MOD_3D_Project.Project3D.GeneralInfo)
                        End If
                        'add both the upper and lower plates
                        LOSSGAL *= 0.5
                    End If
                    ' Protection types 1 and 2, and an ungalvanized pile, lose steel over the
                    ' whole design time at the rate for that type.
                    If SP.ProtectionType = 1 Or SP.Tgalvanize = 0 Or SP.ProtectionType = 2 Then
                        LOSSSTEEL = ThicknessLoss_ICC_AC358(SP.ProtectionType, HA.TimeDesign, MOD_3D_Project.Project3D.GeneralInfo)
                    Else

                    End If

                Case 1  '1997 AASHTO method
                    If SP.Tgalvanize > 0 AndAlso SP.ProtectionType = 0 Then
                        LOSSGAL = ThicknessLoss_AASHTO_Galvanizing(HA.TimeDesign, MOD_3D_Project.Project3D.GeneralInfo)
                        ' Once zinc loss passes 2 × TGALV, the time remaining after 2 × TGALV of
                        ' zinc counts as bare steel loss, taken times two.
                        If LOSSGAL > TGALV * 2 Then
                            TIMEV = HA.TimeDesign - TimeFrom_ThicknessLossGalvanizing_AASHTO(TGALV * 2, MOD_3D_Project.Project3D.GeneralInfo)
                            LOSSSTEEL = ThicknessLoss_AASHTO_BareSteel(TIMEV, MOD_3D_Project.Project3D.GeneralInfo) * 2
                        End If

                    End If
                    ' Here type 2 protection delays bare steel loss by 16. For example, a design
                    ' time of 50 gives 34, and a time below 16 gives 0.
                    If SP.ProtectionType = 1 Or SP.Tgalvanize = 0 Or SP.ProtectionType = 2 Then
                        TIMEN = HA.TimeDesign
                        If SP.ProtectionType = 2 Then
                            TIMEN = Max(0.0#, TIMEN - 16)
                        End If
                        LOSSSTEEL = ThicknessLoss_AASHTO_BareSteel(TIMEN, MOD_3D_Project.Project3D.GeneralInfo) * 2
                    Else

                    End If


                Case 2 ' 2159-2009
                    ' Uses a single rate per exposure class; no coating loss is counted.
                    LOSSSTEEL = ThicknessLoss_AS_2159_2009(HA.ExposureClassification, HA.TimeDesign, MOD_3D_Project.Project3D.GeneralInfo)
            End Select
            ' Section type 1 keeps half the computed steel loss.
            If H.SectionType = 1 Then LOSSSTEEL *= 0.5

            'COnvert everything to unit preference of lengths
            If MOD_3D_Project.GeneralInfo.UnitSystem = 1 Then
                LOSSGAL *= 1000
            Else
                LOSSGAL *= 10 * UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).Dx / UnitConvert(1).Dx
            End If

            RES.TlossSteel(MyN) = LOSSSTEEL
            RES.TlossProtect(MyN) = LOSSGAL
        End Sub

        ''' <summary>
        ''' Shrinks the ultimate and design structural capacities of stage MyN by the ratio of
        ''' corroded to original section area, and writes each step to MyXL. It scales RES values in
        ''' place, so calling it twice compounds the reduction.
        ''' </summary>
        Public Sub CalculateCapacityDueToCorrosion(ByRef MyN As Integer, ByRef H As Helical_Anchor, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef RES As MOD_HelicalPileResults.HelicalPileResults)
            Dim TP As Double = H.Tp
            Dim DP As Double = H.Dp
            MyXL.Add_SimpleText("Examine capacity loss due to corrosion")
            ' The diameter loses half of the stored steel loss. For example, Dp = 10 and
            ' TlossSteel = 0.4 give DP = 9.8.
            DP -= RES.TlossSteel(MyN) * 0.5
            MyXL.Add_SimpleEqual("Initial pile size D", "pile", CStr(Round(H.Dp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)), MOD_3D_Project.Project3D.GeneralInfo.UnitD)
            MyXL.Add_TwoParameterSubtract("D", "new", "D", "pile", "0.5 T", "loss.steel", CStr(Round(DP, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)), MOD_3D_Project.Project3D.GeneralInfo.UnitD & " effective pile size.")
            If H.SectionType = 1 Then
                ' For section type 1 the thickness is taken as half the reduced diameter, so only
                ' the diameter loss counts.
                TP = DP / 2
            Else
                TP -= RES.TlossSteel(MyN)
                MyXL.Add_SimpleEqual("Initial pile section thickness T", "pile", CStr(Round(H.Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)), MOD_3D_Project.Project3D.GeneralInfo.UnitD)
                MyXL.Add_TwoParameterSubtract("T", "new", "T", "pile", "T", "loss.steel", CStr(Round(TP, MOD_3D_Project.Project3D.GeneralInfo.RoundDX)), MOD_3D_Project.Project3D.GeneralInfo.UnitD & " effective pile thickness.")
            End If
            ' A section worn through leaves zero capacity, and the method returns before the area
            ' ratio.
            If TP <= 0 Then
                RES.PultSTR(MyN) = 0.0#
                RES.PallSTR(MyN) = 0.0#
                Exit Sub
            End If

            Dim RAT As Double

            ' Other section types leave RAT at 0, which zeroes both capacities.
            Select Case H.SectionType
                Case 1
                    ' Continuing the example, (9.8 / 10)^2 = 0.9604, so both capacities fall by
                    ' about 4%.
                    RAT = (DP / H.Dp) ^ 2
                    MyXL.Add_TwoParameterFractionExtended("RAT", "areas", "D", "new", "2", "D", "pile", "2", CStr(Round(RAT, 3)), " approximate area ratio")

                Case 0
                    RAT = Max(PipeA(DP, TP, 6), 0.0#) / H.A
                    MyXL.Add_TwoParameterFractionExtended("RAT", "areas", "A", "new", "", "A", "initial", "", CStr(Round(RAT, 3)), " approximate area ratio")

                Case 2
                    RAT = Max(DP ^ 2 - (DP - 2 * TP) ^ 2, 0.0#) / H.A
                    MyXL.Add_TwoParameterFractionExtended("RAT", "areas", "A", "new", "", "A", "initial", "", CStr(Round(RAT, 3)), " approximate area ratio")
            End Select

            Dim PP As Double = RES.PultSTR(MyN)
            Dim PA As Double = RES.PallSTR(MyN)

            RES.PultSTR(MyN) *= RAT
            RES.PallSTR(MyN) *= RAT
            MyXL.Add_TwoParameterMultiply("P", "CAP.STR.ULT", "RAT", "areas", "P", "CAP.STR.ULT.NoCorrosion", CStr(Round(RES.PultSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.GeneralInfo.UnitF, CStr(Round(RAT, 3)), (CStr(Round(PP, MOD_3D_Project.Project3D.GeneralInfo.RoundF)) & MOD_3D_Project.GeneralInfo.UnitF))
            MyXL.Add_TwoParameterMultiply("P", "CAP.STR.DES", "RAT", "areas", "P", "CAP.STR.DES.NoCorrosion", CStr(Round(RES.PallSTR(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF)), MOD_3D_Project.GeneralInfo.UnitF & " (design structural capacity)", CStr(Round(RAT, 3)), (CStr(Round(PA, MOD_3D_Project.Project3D.GeneralInfo.RoundF)) & MOD_3D_Project.GeneralInfo.UnitF))
        End Sub

#End Region

#Region "Corrosion Loss Formulas"
        ''' <summary>
        ''' Works out a power-law loss for protection types 0, 1 and 2 and converts it to project
        ''' length units. Any other type gives 0. For example, type 0 at time 50 gives 25 × 50^0.65
        ''' ≈ 318 before conversion.
        ''' </summary>
        Public Function ThicknessLoss_ICC_AC358(ByRef TYP As Integer, ByRef timeDes As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FINALOSS As Double 'ft or m loss
            Select Case TYP
                Case 0
                    FINALOSS = 25 * timeDes ^ 0.65
                Case 1
                    FINALOSS = 40 * timeDes ^ 0.8
                Case 2 ' see notes from DEVELOP STEEL SECTION PROPERTIES
                    ' Type 2 delays the power law by 16. A design time below 16 gives no loss.
                    FINALOSS = 40 * Max(0.0#, timeDes - 16) ^ 0.8
            End Select
            FINALOSS *= ConvertFactorThicknessLossToProperUnits(MyI)
            Return FINALOSS
        End Function
        ''' <summary>
        ''' Inverts ThicknessLoss_ICC_AC358 for the same type: the loss is converted back to formula
        ''' units and the power law is undone. Type 2 adds back the 16 offset. Any other type
        ''' returns 0.
        ''' </summary>
        Public Function TimeFrom_ThicknessLoss_ICC_AC358(ByRef TYP As Integer, ByRef TH1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim T1 As Double = TH1
            T1 *= 1.0# / ConvertFactorThicknessLossToProperUnits(MyI)
            Select Case TYP
                Case 0
                    Return (T1 / 25) ^ (1 / 0.65)
                Case 1
                    Return (T1 / 40) ^ (1 / 0.8)
                Case 2
                    Return (T1 / 40) ^ (1 / 0.8) + 16
            End Select
        End Function
        ''' <summary>
        ''' Inverts ThicknessLoss_AASHTO_Galvanizing. A loss up to 0.3 lies on the first segment,
        ''' which has slope 0.15. Above that, time is 2 plus the excess divided by 0.04. For
        ''' example, 0.62 gives 2 + 0.32 / 0.04 = 10.
        ''' </summary>
        Public Function TimeFrom_ThicknessLossGalvanizing_AASHTO(ByRef TH1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim T1 As Double = TH1
            T1 *= 1.0# / ConvertFactorThicknessLossToProperUnits(MyI)
            Dim TH_20 = 0.3
            If T1 <= TH_20 Then
                Return T1 / 0.15
            Else
                Return 2 + (T1 - TH_20) / 0.04
            End If
        End Function
        ''' <summary>
        ''' Inverts ThicknessLoss_AASHTO_BareSteel by dividing the unconverted loss by its rate of
        ''' 12.
        ''' </summary>
        Public Function TimeFrom_ThicknessLossSteel_AASHTO(ByRef TH1 As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim T1 As Double = TH1
            T1 *= (1.0# / ConvertFactorThicknessLossToProperUnits(MyI))
            Return T1 / 12
        End Function


        ''' <summary>
        ''' Piecewise linear: 0.15 per unit of time up to time 2, where the loss reaches 0.3, and
        ''' 0.04 per unit of time after that. The two parts meet at time 2. For example, time 10
        ''' gives 0.3 + 0.04 × 8 = 0.62 before conversion.
        ''' </summary>
        Public Function ThicknessLoss_AASHTO_Galvanizing(ByRef timeDes As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FINALOSS As Double
            If timeDes <= 2 Then
                FINALOSS = 0.15 * timeDes
            Else
                Dim TH_20 = 0.3
                FINALOSS = TH_20
                FINALOSS += 0.04 * (timeDes - 2)
            End If
            FINALOSS *= ConvertFactorThicknessLossToProperUnits(MyI)
            Return FINALOSS
        End Function

        Public Function ThicknessLoss_AASHTO_BareSteel(ByRef timeDes As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FINALOSS As Double
            FINALOSS = 12 * timeDes
            FINALOSS *= ConvertFactorThicknessLossToProperUnits(MyI)
            Return FINALOSS
        End Function
        ''' <summary>
        ''' Every loss formula except the AS 2159 one shares this factor: 0.0001 times the ratio of
        ''' the length scales of unit set 1 to the project's set. When UnitSystem is 2 it equals
        ''' 0.0001.
        ''' </summary>
        Public Function ConvertFactorThicknessLossToProperUnits(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Return 0.0001 * UnitConvert(1).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
        End Function


        ''' <summary>
        ''' The loss rate grows with exposure class from 0 to 3, and any other class gives 0. A
        ''' negative time counts as 0. For example, class 2 over 50 gives 0.04 × 50 = 2, then 0.2
        ''' after the 0.1 scaling.
        ''' </summary>
        Public Function ThicknessLoss_AS_2159_2009(ByRef EXP_CLASS As Integer, ByRef timeDes As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim FINALOSS As Double 'mm lost
            Select Case EXP_CLASS
                Case 0
                    FINALOSS = 0.01
                Case 1
                    FINALOSS = 0.02
                Case 2
                    FINALOSS = 0.04
                Case 3
                    FINALOSS = 0.1
            End Select
            FINALOSS *= Max(timeDes, 0.0#)
            FINALOSS *= 0.1   'mm to cm

            ' SI results are returned unconverted; other systems are scaled by the converter
            ' between unit sets.
            If MyI.UnitSystem = UnitConversions.UnitConversion.enumUnitSystem.SI Then
            Else
                Dim UC As UnitConversions.UnitConversion = ModMain.DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyI.UnitSystem - 1))
                FINALOSS *= (UC.Dx)
            End If
            Return FINALOSS


        End Function

#End Region


        ''' <summary>
        ''' Returns the fraction of plate thickness left after steel loss, clamped at 0. For
        ''' example, Th = 0.5 and a loss of 0.1 give 0.8. With no recorded loss the factor stays 1.
        ''' </summary>
        Public Function AdjustPlateSTR_ForCorrosionLoss(ByRef myN As Integer, ByRef H As MOD_HelicalPileResults.HelicalPileResults, ByRef HPL As Helical_Plate) As Double
            Dim PLoss = 1.0#
            If H.TlossSteel(myN) > 0 Then
                PLoss = (HPL.Th - H.TlossSteel(myN)) / HPL.Th
            End If
            PLoss = Max(PLoss, 0.0#)
            Return PLoss

        End Function


    End Class

End Module
