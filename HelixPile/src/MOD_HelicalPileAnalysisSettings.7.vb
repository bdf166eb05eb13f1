' Builds the label/value rows that report a helical pile design and works out the factors behind
' them: EC7 partial resistance factors, section and coating details, pile test and exposure
' descriptions, and the AS2159 geotechnical reduction factor. Each row writer takes a two-column
' string table and a row counter by reference. It raises the counter before writing, so the
' counter always names the last filled row and callers can chain writers. The phi_g chain runs
' from the average risk rating to phi_gb, then to the test-method phi_tf, then to the
' testing-ratio K, and reads the PileTestingMethod and PercentTestedPiles fields.
' LateralPileAnalysisAssumptions sets default lateral options and deflection steps for the
' project's unit system, and it copies, rescales and writes those options to XML.
Imports System.Xml
Imports HelixPile.MOD_HelicalPileResults
Partial Module MOD_HelicalPileAnalysisSettings
    ' Project unit systems counted from 1 (UnitConvert(UnitSystem - 1)): 1 imperial, 2 the metric
    ' system whose deflections are in cm; SetDefaultPY rescales the later ones from it.
    Private Enum UnitTypes
        imperial = 1
        metric_cm = 2
    End Enum
    ' Helical_Pile.ProtectionType as the corrosion loss reads it: 0 zinc galvanising (with
    ' Tgalvanize), 1 bare steel, 2 powder coated (no loss for the first 16 years).
    Private Enum Pile_ProtectionMethods
        GalvanisingZinc = 0
        BareSteel = 1
        PowderCoated = 2
    End Enum

    Partial Class Helical_Analysis_Settings
        '''''Piles==

        '''''Lateral==


        Public Function UsesEC7pileRfactors(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef PILE_TYPE As Integer,
                                        ByRef HA As Helical_Analysis_Settings) As Boolean

            UsesEC7pileRfactors = False

            ' Returns True when the stage's own soil code is not IsActive6 and its selected case
            ' is not a service case. The multiple-code check below is only reached if this first
            ' test does not already return True.
            If DS.Stages(MyN).SoilCode_Use Then
                If SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).IsActive6 = False Then
                    If SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).IsService = False Then
                        Return True
                    End If
                End If
            End If
            ' For multiple codes, a new SoilCodeSet is reset and filled by Return_TempUserCode for
            ' this stage, and only its first case is tested.
            If DS.Stages(MyN).UseMultipleCodes Then
                Dim mycode As Integer = DS.Return_UserCodeIndex
                Dim SCO As New SoilCodeDefaults.SoilCodeSet
                SCO.ResetCases()
                DS.Return_TempUserCode(MyN, mycode, SCO)
                If SCO.IsActive6 = False Then
                    If SCO.Cases(0).IsService = False Then
                        Return True
                    End If
                End If
            End If

            Return False

        End Function

        ''' <summary>
        ''' Appends EC7 shaft, shaft-tension, bond and bearing factor rows to s, taking them from
        ''' the stage's soil code and/or its multiple-code set. The rows are written only where that
        ''' code is not IsActive6.
        ''' </summary>
        Sub Set_FS_Shaft(ByRef MyN As Integer, ByRef DS As SummaryTableBuilder.DesignSection, ByRef PILE_TYPE As Integer,
                                       ByRef HA As Helical_Analysis_Settings, ByRef s(,) As String, ByRef i As Integer)
            Dim Rcomb As Integer
            Dim fsHV As Double
            fsHV = Math.Max(1.0, HA.FS_HelicalShaft)
            ' The default of 2 applies to any PILE_TYPE not listed in the Select blocks below, so
            ' unlisted types read the same resistance case as types 5 and 6.
            Dim RFind As Integer = 2

            ' Any exception ends the writing silently. Rows already added, and their increments of
            ' i, stay in the table.
            Try
                If DS.Stages(MyN).SoilCode_Use Then

                    If SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).IsActive6 = False Then
                        ' Maps the pile type to a PileResistanceCases index: types 5 and 6 go to
                        ' 2; types 1, 3, 4 and -1 go to 1; type 2 goes to 0.
                        Select Case PILE_TYPE
                            Case Is = 5, 6
                                RFind = 2
                            Case Is = 3, 4, 1, -1
                                RFind = 1
                            Case Is = 2
                                RFind = 0
                        End Select
                        ' Rcomb picks the resistance combination of the selected case, and it
                        ' indexes the GammaS, GammaST and GammaB arrays below.
                        Rcomb = SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).RcombPiles
                        ' i is raised before each write, so on entry it must point at the last row
                        ' the caller filled.
                        i += 1
                        s(0, i) = "EC7 R.shaft"
                        s(1, i) = Math.Round(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(RFind).GammaS(Rcomb), 3)
                        i += 1
                        s(0, i) = "EC7 R.shaft.Tens"
                        s(1, i) = Math.Round(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(RFind).GammaST(Rcomb), 3)
                        i += 1
                        s(0, i) = "EC7 R.bond"
                        ' The bond factor comes from the case's F_Qskin, not from the pile
                        ' resistance table.
                        s(1, i) = Math.Round(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).Cases(DS.Stages(MyN).SoilCode_Case).F_Qskin, 3)
                        i += 1
                        s(0, i) = "EC7 R.bearing"
                        s(1, i) = Math.Round(SoilCodeDefaults.Columns(DS.Stages(MyN).SoilCode_Index).PileResistanceCases(RFind).GammaB(Rcomb), 3)

                    End If
                End If

                ' This block runs independently of the one above, so a stage using both paths gets
                ' the four labels twice.
                If DS.Stages(MyN).UseMultipleCodes Then
                    Dim mycode As Integer = DS.Return_UserCodeIndex
                    Dim SC As New SoilCodeDefaults.SoilCodeSet
                    SC.ResetCases()
                    DS.Return_TempUserCode(MyN, mycode, SC)
                    If SC.IsActive6 = False Then
                        Select Case PILE_TYPE
                            Case Is = 5, 6
                                RFind = 2
                            Case Is = 3, 4, 1, -1
                                RFind = 1
                            Case Is = 2
                                RFind = 0
                        End Select

                        i += 1
                        s(0, i) = "EC7 R.shaft"
                        ' A temporary multiple-code set is read at combination 0 and case 0 only.
                        s(1, i) = Math.Round(SC.PileResistanceCases(RFind).GammaS(0), 3)
                        i += 1
                        s(0, i) = "EC7 R.shaft.Tens"
                        s(1, i) = Math.Round(SC.PileResistanceCases(RFind).GammaST(0), 3)
                        i += 1
                        s(0, i) = "EC7 R.bond"
                        s(1, i) = Math.Round(SC.Cases(0).F_Qskin, 3)
                        i += 1
                        s(0, i) = "EC7 R.bearing"
                        s(1, i) = Math.Round(SC.PileResistanceCases(RFind).GammaB(0), 3)
                    End If
                End If


            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Appends section rows for the pile's catalogue entry
        ''' ModMain.HelicalAnchors(MyPile.Index), with values rounded to project precision and
        ''' followed by unit labels. Only some cell lookups are wrapped in Try, so the index must be
        ''' valid for the unguarded rows.
        ''' </summary>
        Sub UpdateSectionInfoHelical(ByRef MyN As Integer, ByRef S(,) As String, ByRef i As Integer, ByRef MyPile As Helical_Pile)
            Dim SectionDescribe As String
            Dim StrengthDescribe As String

            i += 1
            S(0, i) = "Manufacturer"
            Try
                S(1, i) = ModMain.HelicalAnchors(MyPile.Index).MAN
            Catch ex As Exception
                S(1, i) = " "
            End Try

            i += 1
            S(0, i) = "Helical pile"
            Try
                S(1, i) = ModMain.HelicalAnchors(MyPile.Index).Name
            Catch ex As Exception
                S(1, i) = "Innapropriate section"
            End Try

            i += 1
            S(0, i) = "Pile diameter O.D."
            ' A section that is not a pipe is reported as a square size, while the value still
            ' comes from Dp.
            If ModMain.HelicalAnchors(MyPile.Index).SectionType <> MOD_Helical.Helical_Anchor.SectionType_PIPE Then
                S(0, i) = "Square size D"
            End If
            Try
                S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).Dp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & " " & MOD_3D_Project.GeneralInfo.UnitD
            Catch ex As Exception
                S(1, i) = "Innapropriate section"
            End Try

            i += 1
            S(0, i) = "Helical plates"
            Try
                S(1, i) = ModMain.HelicalAnchors(MyPile.Index).Return_HelixStringSummary
            Catch ex As Exception
                S(1, i) = " "
            End Try


            i += 1
            S(0, i) = "Pile steel Area As"
            Try
                S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).A, MOD_3D_Project.Project3D.GeneralInfo.RoundA) & " " & MOD_3D_Project.GeneralInfo.UnitA
            Catch ex As Exception
                S(1, i) = "Innapropriate section"
            End Try

            ' The casing row reads as diameter x thickness, then its length. For example, a casing
            ' with Dp 4.5, Tp 0.25 and Lexternal 10 reads "4.5 in x 0.25 in, L= 10" followed by
            ' the length unit.
            If ModMain.HelicalAnchors(MyPile.Index).HasExternalPipe Then
                i += 1
                S(0, i) = "External casing"
                S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).ExternalPipe.Dp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & " " & MOD_3D_Project.GeneralInfo.UnitD

                S(1, i) = S(1, i) & " x " & Math.Round(ModMain.HelicalAnchors(MyPile.Index).ExternalPipe.Tp, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & " " & MOD_3D_Project.GeneralInfo.UnitD
                S(1, i) = S(1, i) & ", L= " & Math.Round(MyPile.Lexternal, 3) & MOD_3D_Project.GeneralInfo.UnitL
            End If


            If ModMain.HelicalAnchors(MyPile.Index).HasExternalRC Then
                i += 1
                S(0, i) = "External RC"
                S(1, i) = ModMain.HelicalAnchors(MyPile.Index).RC.ReturnQuickDescribeShape()
                S(1, i) = S(1, i) & ", L= " & Math.Round(MyPile.Lexternal, 3) & MOD_3D_Project.GeneralInfo.UnitL
                ' The offset length is added only when LrcONLY is positive, so a zero offset
                ' leaves the row without it.
                If MyPile.LrcONLY > 0 Then
                    S(1, i) = S(1, i) & ", Loff= " & Math.Round(MyPile.LrcONLY, 3) & MOD_3D_Project.GeneralInfo.UnitL
                End If
            End If

            i += 1
            S(0, i) = "Yield strength shaft"
            Try
                S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).Qshaft, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
            Catch ex As Exception
                S(1, i) = "N/A"
            End Try
            ' The mechanical connection row appears only for anchors that have one, so the number
            ' of rows varies between piles.
            If ModMain.HelicalAnchors(MyPile.Index).HasMechanicalConnection Then
                i += 1
                S(0, i) = "Mech. connection strength"
                Try
                    S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).QyMechanical, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
                Catch ex As Exception
                    S(1, i) = "N/A"
                End Try
            End If
            i += 1
            S(0, i) = "Ultimate strength shaft"
            Try
                S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).QuT, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitF
            Catch ex As Exception
                S(1, i) = "N/A"
            End Try
            If MyPile.ShaftIsGrouted Then
                i += 1
                S(0, i) = "Grout diameter"
                S(1, i) = Math.Round(MyPile.ShaftGroutDiameter, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & " " & MOD_3D_Project.GeneralInfo.UnitD
                ' Grout Ec is reported only when settlement analysis is on and the section is not
                ' a pipe.
                If PerformSettlementAnalysis AndAlso ModMain.HelicalAnchors(MyPile.Index).SectionType <> MOD_Helical.Helical_Anchor.SectionType_PIPE Then
                    i += 1
                    S(0, i) = "Grout fill Ec"
                    S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).Ec, MOD_3D_Project.Project3D.GeneralInfo.RoundF) & " " & MOD_3D_Project.GeneralInfo.UnitE
                End If
            End If

            ' The label is set only for the three protection types of Pile_ProtectionMethods. Only
            ' zinc coating has a thickness value; the others show "N/A".
            If MyPile.UseProtection Then
                i += 1
                StrengthDescribe = "N/A"
                Select Case MyPile.ProtectionType
                    Case Is = Pile_ProtectionMethods.GalvanisingZinc
                        SectionDescribe = "Zinc coated"
                        ' Galvanising thickness is shown in mils for imperial projects and in mm
                        ' for all other unit systems.
                        If MOD_3D_Project.GeneralInfo.UnitSystem = UnitTypes.imperial Then
                            StrengthDescribe = Math.Round(MyPile.Tgalvanize, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & " mils"
                        Else
                            StrengthDescribe = Math.Round(MyPile.Tgalvanize, MOD_3D_Project.Project3D.GeneralInfo.RoundDX) & " mm"
                        End If
                    Case Is = Pile_ProtectionMethods.PowderCoated
                        SectionDescribe = "Powder coated"
                    Case Is = Pile_ProtectionMethods.BareSteel
                        SectionDescribe = "Bare steel"
                End Select
                S(0, i) = SectionDescribe
                S(1, i) = StrengthDescribe
            End If
            i += 1
            StrengthDescribe = "N/A"
            S(0, i) = "Torque cap. (yield)"
            ' The torque row is the last row written, and it has no Try around it.
            S(1, i) = Math.Round(ModMain.HelicalAnchors(MyPile.Index).Ty, MOD_3D_Project.Project3D.GeneralInfo.RoundM) & " " & MOD_3D_Project.GeneralInfo.UnitM


        End Sub

        Public Function ReturnTestingDescribe() As String
            Return ReturnTestDescribe(PileTestingMethod)
        End Function
        ''' <summary>
        ''' Turns a test-method code into its report text. Code 0 and any value outside 0 to 6 give
        ''' "Not defined", while 1 means no testing.
        ''' </summary>
        Public Shared Function ReturnTestDescribe(ByRef PileTestMethod As Integer) As String
            Select Case PileTestMethod
                Case Is = 0
                    Return "Not defined"
                Case Is = 6
                    Return "Bi-directional"
                Case Is = 5
                    Return "Dynamic of non preformed piles"
                Case Is = 4
                    Return "Dynamic of preformed piles"
                Case Is = 3
                    Return "Rapid"
                Case Is = 1
                    Return "No testing"
                Case Is = 2
                    Return "Static"
                Case Else
                    Return "Not defined"
            End Select
        End Function
        Public Function ReturnTestingPercentDescribe() As String
            ' Without a real test method (codes 0 and 1) no percentage is shown; otherwise 12.5
            ' tested gives "@12.5%".
            If PileTestingMethod <= 1 Then Return ""
            Return "@" & Math.Round(PercentTestedPiles, 3) & "%"
        End Function

        ''' <summary>
        ''' Code 0 to 3 text includes the corrosion rate in mm per year, and any other code returns
        ''' an empty string.
        ''' </summary>
        Public Shared Function ReturnExposureClassDescribe(ByRef EXPOSURE_CLASS As Integer) As String

            Select Case EXPOSURE_CLASS
                Case 0
                    Return "Non-agressive 0.01mm/yr"
                Case 1
                    Return "Mild 0.02mm/yr"
                Case 2
                    Return "Moderate 0.04mm/yr"
                Case 3
                    Return "Sever 0.1mm/yr"
                Case Else
                    Return ""
            End Select
        End Function

        Function ReturnAS2159_PHI_tf(ByRef PHI_gb As Double) As Double
            Dim PHI_gt As Double = PHI_gb

            ' Code 0, code 1 (no testing) and any unlisted code keep phi_gb. Because phi_tf then
            ' equals phi_gb, the later blend returns phi_gb whatever K is.
            Select Case PileTestingMethod
                Case 0
                    PHI_gt = PHI_gt
                Case 6 'bi dirction similar to static
                    PHI_gt = 0.85
                Case 5
                    PHI_gt = 0.75
                Case 4 'dynamic
                    PHI_gt = 0.8
                Case 3 'rapid
                    PHI_gt = 0.7
                Case 2
                    PHI_gt = 0.9
            End Select

            Return PHI_gt
        End Function
        Function Return_KtestingAS2159(ByRef percent As Double) As Double
            Dim Rpiles As Double = percent
            Dim KtestingMAX As Double = 1.33
            ' Test methods 4 and 5 use a 1.13 ceiling. With it, 10% gives K = 1.13*10/13.3 = 0.85,
            ' and the 1.0 cap binds only from about 25.4% upwards.
            If (PileTestingMethod = 5 Or PileTestingMethod = 4) Then KtestingMAX = 1.13
            ' Percent is 0 to 100 and is used directly as Rpiles. Zero percent gives K = 0, so phi_g
            ' stays at phi_gb. With the 1.33 ceiling the 1.0 cap binds from 10% upwards.
            Return Math.Min(KtestingMAX * Rpiles / (Rpiles + 3.3), 1.0)
        End Function
        Function Return_PHI_g_ULT(ByRef r As MOD_RiskRatingClass.PileRiskRating, Optional ByVal OverrideRiskMethod As Integer = -1) As Double
            Dim riskM As Integer = r.RiskMethod
            ' Any non-negative override replaces the rating's own risk method; the default of -1
            ' keeps it.
            If OverrideRiskMethod >= 0 Then
                riskM = OverrideRiskMethod
            End If
            ' Only the AS2159 2009 method yields a factor, and every other method returns 0.
            Select Case riskM
                Case MOD_RiskRatingClass.PileRiskRating.RiskMethod_None
                    Return 0.0
                Case MOD_RiskRatingClass.PileRiskRating.Risk_Method_AS2159_2009
                    Return Return_PHI_g_AS2159_ULT(r.IsHighRedundancy)
            End Select
            Return 0.0
        End Function
        Function Return_PHI_g_AS2159_ULT(ByRef OptIsHighRedundancy As Boolean) As Double
            ' phi_gb is taken from the project-wide average risk rating, not from the rating
            ' object passed to Return_PHI_g_ULT. Only its high-redundancy flag reaches this
            ' method.
            Dim rating As Double = RiskSettings.Return_AverageRiskRating_AS2159_Code()
            Dim phi_gb As Double = MOD_RiskRatingClass.PileRiskRating.PHI_gb_AS2159(rating, OptIsHighRedundancy)

            Dim PHI_gt As Double = ReturnAS2159_PHI_tf(phi_gb)
            Dim ktes As Double = Return_KtestingAS2159(PercentTestedPiles)


            ' AS2159 blend: phi_g = phi_gb + (phi_tf - phi_gb) * K, never below phi_gb. For
            ' example, static testing (phi_tf 0.9) on 10% of piles with phi_gb 0.5 gives K =
            ' 1.33*10/13.3 = 1.0 and phi_g = 0.5 + 0.4*1.0 = 0.9.
            Return Math.Max(phi_gb + (PHI_gt - phi_gb) * ktes, phi_gb)
        End Function

        '''''Piles==
        '''Settlement
        Function UsesSPTestimations() As Boolean

            ' Returns True as soon as any soil property is set to be estimated from SPT data or
            ' the rock record, so callers can find out whether SPT estimation is in use.
            ' SoilFrictionFromSPT counts when it is a positive choice.
            If SoilFrictionFromSPT > 0 Then Return True
            If Soil_EstimateE_FromSPT Then Return True
            If Soil_EstimateOCR_FromSPT Then Return True
            If Soil_EstimateRQD_FromRecord Then Return True
            If Soil_EstimateSu_FromSPT Then Return True

            Return False

        End Function
        '''''Piles==


    End Class
    '''''Lateral
    Partial Public Class LateralPileAnalysisAssumptions
        ''' <summary>
        ''' Values for AnalysisType, which is written to XML as this integer.
        ''' </summary>
        Public Const AnalysisType_SingleLoad As Integer = 0
        Public Const AnalysisType_PushOver As Integer = 1
        Public Const AnalysisType_Dynamic As Integer = 2
        Public Const AnalysisType_Consolidation As Integer = 3

        Public IncludePdeltaEffects As Boolean

        Public HeadIsFixedForRotation As Boolean

        Public AnalysisType As Integer
        Public IgnoreWaveLoads As Boolean = False
        Public IgnoreLateralAnalysisSinglepiles As Boolean = False

        Public NonLinearPile As Boolean 'preformed SUB of efficient py curves
        Public IsCyclicLoading As Boolean
        Public NoCycles As Integer

        Public UsePYmultipliers As Boolean
        Public DX() As Double
        ''' <summary>
        ''' Each PYmult entry holds a depth D and multipliers P and y. ModifyUnits rescales only D.
        ''' </summary>
        Public PYmult() As LateralPYmult

        Public EstimatePropertiesFromSPTOrCPT As Boolean

        Public ReportAtDXlevel As Boolean
        Public DXreport As Double

        Public IgnoreGeorgiadisCorrect As Boolean

        Public PushoverDOF As Integer = 0

        Public UseCustomTolerance As Boolean
        ''' <summary>
        ''' Holds a percentage, so the default 0.1 means one tenth of a percent.
        ''' </summary>
        Public CustomTolerancePercent As Double = 0.1

        Public DYN_dt As Double = 0.01
        Public DYN_N As Integer = 100

        Public RunEigenAnalysis As Boolean = True
        Public NumModes As Integer = 10

        Public Periods As New List(Of Double)
        Public MomentDirectionXX As Integer = 1
        Public MomentDirectionYY As Integer = 1


        ''' <summary>
        ''' The defaults depend on the current project's unit system, because SetDefaultPY reads it
        ''' from GeneralInfo.
        ''' </summary>
        Public Sub New()
            AnalysisType = AnalysisType_SingleLoad
            UsePYmultipliers = False
            NoCycles = 5000
            NonLinearPile = False
            IgnoreGeorgiadisCorrect = False
            EstimatePropertiesFromSPTOrCPT = False
            IncludePdeltaEffects = False
            Dim MyI As ProjectInfoHelper.ProjectInfo2 = MOD_3D_Project.GeneralInfo()
            SetDefaultPY(MyI)
            SetDefaultPYmult()
        End Sub
        Public Sub Copy(ByRef P2 As LateralPileAnalysisAssumptions)
            ' P2 is ByRef, so a caller that passes Nothing gets back the new instance filled here.
            If P2 Is Nothing Then P2 = New LateralPileAnalysisAssumptions
            ' Periods, IgnoreWaveLoads and IgnoreLateralAnalysisSinglepiles are not assigned here,
            ' so P2 keeps its own values of them.
            P2.HeadIsFixedForRotation = HeadIsFixedForRotation
            P2.AnalysisType = AnalysisType
            P2.IsCyclicLoading = IsCyclicLoading
            P2.NoCycles = NoCycles

            P2.NonLinearPile = NonLinearPile
            P2.UsePYmultipliers = UsePYmultipliers
            P2.EstimatePropertiesFromSPTOrCPT = EstimatePropertiesFromSPTOrCPT
            P2.IgnoreGeorgiadisCorrect = IgnoreGeorgiadisCorrect
            P2.IncludePdeltaEffects = IncludePdeltaEffects
            P2.UseCustomTolerance = UseCustomTolerance

            P2.CustomTolerancePercent = CustomTolerancePercent

            P2.ReportAtDXlevel = ReportAtDXlevel
            P2.DXreport = DXreport
            P2.DYN_dt = DYN_dt
            P2.DYN_N = DYN_N
            P2.PushoverDOF = PushoverDOF
            P2.RunEigenAnalysis = RunEigenAnalysis
            P2.NumModes = NumModes

            Array_Copy(DX, P2.DX, -1.0)

            P2.MomentDirectionXX = MomentDirectionXX
            P2.MomentDirectionYY = MomentDirectionYY

            If PYmult Is Nothing Then
                P2.PYmult = Nothing
            Else
                ' P2 gets a new array with the same upper bound, and D, P and y are copied entry
                ' by entry.
                Dim u As Integer = PYmult.GetUpperBound(0)

                ReDim P2.PYmult(u)
                For i As Integer = 0 To u
                    P2.PYmult(i).D = PYmult(i).D
                    P2.PYmult(i).P = PYmult(i).P
                    P2.PYmult(i).y = PYmult(i).y
                Next
            End If

        End Sub
        Public Sub SetDefaultPY(ByRef MyI As ProjectInfoHelper.ProjectInfo2)

            ' Nine deflection steps are made in project units: inches for imperial, and
            ' centimetres for the cm metric system.
            ReDim DX(8)
            If MyI.UnitSystem = UnitTypes.imperial Then
                DX(0) = 0 '0.0
                DX(1) = 1.0 / 8.0 'inches .125
                DX(2) = 2.0 / 8.0 'inches .25
                DX(3) = 3.0 / 8.0 'inches .375
                DX(4) = 4.0 / 8.0 '.5
                DX(5) = 6.0 / 8.0 '.75
                DX(6) = 1.0 '1.00
                DX(7) = 1.5 '1.5
                DX(8) = 2.0 '2.00
            Else
                DX(0) = 0 '0.0
                DX(1) = 0.25 '0.25
                DX(2) = 0.5 '0.5
                DX(3) = 1.0 '1.0
                DX(4) = 1.5 '1.5
                DX(5) = 2.0 '2.0
                DX(6) = 2.5 '2.5
                DX(7) = 3.5 '3.5
                DX(8) = 5.0 '5.0

                ' Later unit systems are scaled from the cm values.
                ' UnitConvert(UnitTypes.imperial) reads entry 1, which under the UnitSystem - 1
                ' numbering belongs to the cm system, so the ratio converts centimetres into the
                ' project's deflection unit.
                If MyI.UnitSystem > UnitTypes.metric_cm Then
                    Dim xscale As Double = UnitConvert(UnitTypes.imperial).Dx / UnitConvert(MyI.UnitSystem - 1).Dx
                    For i As Integer = 0 To DX.GetUpperBound(0)
                        DX(i) *= xscale
                    Next

                End If

            End If
            ' The report level defaults to the fourth step: 0.375 in for imperial, or 1.0 cm
            ' before any scaling. Reporting at that level starts off.
            DXreport = DX(3)
            ReportAtDXlevel = False

        End Sub
        ''' <summary>
        ''' Converts stored lengths after a unit change. DX is scaled by U.Dx, and multiplier depths
        ''' are scaled by U.L. The P and y multipliers are left as they are.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef DoRound As Boolean)

            If DX IsNot Nothing Then
                For i As Integer = 0 To DX.GetUpperBound(0)
                    DX(i) *= U.Dx
                Next
                ' Rounding is applied after scaling, to U.j decimals for deflections and to U.h
                ' decimals for depths. This keeps converted defaults from carrying long fractions.
                If DoRound Then
                    For i As Integer = 0 To DX.GetUpperBound(0)

                        DX(i) = Math.Round(DX(i), U.j)

                    Next
                End If
            End If

            If PYmult IsNot Nothing Then
                For i As Integer = 0 To PYmult.GetUpperBound(0)
                    PYmult(i).D *= U.L
                Next
                If DoRound Then
                    For i As Integer = 0 To PYmult.GetUpperBound(0)
                        PYmult(i).D = Math.Round(PYmult(i).D, U.h)
                    Next
                End If
            End If

        End Sub
        Public Sub WriteToXML(ByRef x As XmlWriter, ByVal ID As String)
            ' Writes one element tagged with the given ID, in which each value is implicitly
            ' converted to text, so Booleans appear as True or False.
            x.WriteStartElement("LateralPileAnalysisSettings")
            x.WriteAttributeString("ID", ID)

            x.WriteElementString("AnalysisType", AnalysisType)
            x.WriteElementString("HeadIsFixedForRotation", HeadIsFixedForRotation)

            x.WriteElementString("IsCyclicLoading", IsCyclicLoading)
            x.WriteElementString("NoCycles", NoCycles)

            x.WriteElementString("NonLinearPile", NonLinearPile)
            ' The element name is spelled with lowercase "or", unlike the field, so any reader
            ' must match that spelling.
            x.WriteElementString("EstimatePropertiesFromSPTorCPT", EstimatePropertiesFromSPTOrCPT)
            WriteDoubleArrayToXM(x, "DX", DX, "PUSHOVER")
            x.WriteElementString("UsePYmultipliers", UsePYmultipliers)
            x.WriteElementString("ReportAtDXlevel", ReportAtDXlevel)
            x.WriteElementString("DXreport", DXreport)
            x.WriteElementString("IgnoreGeorgiadisCorrect", IgnoreGeorgiadisCorrect)
            x.WriteElementString("IncludePdeltaEffects", IncludePdeltaEffects)

            x.WriteElementString("UseCustomTolerance", UseCustomTolerance)

            x.WriteElementString("CustomTolerancePercent", CustomTolerancePercent)

            x.WriteElementString("DYN_dt", DYN_dt)
            x.WriteElementString("DYN_N", DYN_N)
            x.WriteElementString("MomentDirectionXX", MomentDirectionXX)
            x.WriteElementString("MomentDirectionYY", MomentDirectionYY)
            ' The multipliers are written before WriteEndElement, so they sit inside this settings
            ' element.
            WritePYmultToXM(x, "ID")
            x.WriteEndElement()
        End Sub

    End Class
    '''''Lateral==

End Module
