Partial Friend Module PileAnalysisModule3
    Partial Public Class PileAnalysisSettings

        ''' <summary>
        ''' Returns True when either of two code sets applies: the stage's selected soil code, or
        ''' its temporary user code when multiple codes are used. A set applies when its IsActive6
        ''' is False and its chosen case is not a service case. The soil-code check runs first and
        ''' jumps straight to the return when it passes, so the multiple-code branch only runs when
        ''' that check fails.
        ''' </summary>
        Function UsesEC7pileRfactors(ByRef I_Stage As Integer, ByRef SF As SummaryTableBuilder.DesignSection, ByRef Index As Integer, ByRef Options As PileAnalysisSettings) As Boolean

            Dim b2 As Boolean

            ' First test: the column picked by SoilCode_Index and its case picked by
            ' SoilCode_Case.
            If SF.Stages(I_Stage).SoilCode_Use = True Then
                If SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).IsActive6 = False Then
                    If Not SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).Cases(SF.Stages(I_Stage).SoilCode_Case).IsService Then
                        b2 = 1
                        GoTo DN
                    End If
                End If
            End If

            ' Second test: df is reset with ResetCases(0) and passed to Return_TempUserCode with
            ' the stage and the index J. Only its first case is then inspected.
            If SF.Stages(I_Stage).UseMultipleCodes Then
                Dim J As Integer = SF.Return_UserCodeIndex
                Dim df As New SoilCodeDefaults.SoilCodeSet
                df.ResetCases(0)
                SF.Return_TempUserCode(I_Stage, J, df)
                If df.IsActive6 = False Then
                    If Not df.Cases(0).IsService Then
                        b2 = 1
                        GoTo DN
                    End If
                End If
            End If
            ' Reached only when neither test returned early.
            b2 = False
DN:
            Return b2

        End Function

        ''' <summary>
        ''' Appends label/value pairs to saHz: row 0 holds the label, row 1 the value, and CHz is
        ''' the last filled column, raised before each write. The pairs list the shaft, skin
        ''' friction and bearing factors. They come from the stage's soil code, the temporary user
        ''' code, or both, each only when that set's IsActive6 is False. Any exception is swallowed,
        ''' so a failure partway keeps the pairs already added and CHz as advanced.
        ''' </summary>
        Public Sub Set_FS_Shaft(ByRef I_Stage As Integer, ByRef SF As SummaryTableBuilder.DesignSection, ByRef Index As Integer, ByRef Options As PileAnalysisSettings, ByRef saHz(,) As String, ByRef CHz As Integer)

            Dim FSmat As Double = Math.Max(BinaryResources.GetDouble(9), Options.FS_HelicalShaft)
            ' I_ll selects an entry of PileResistanceCases. It starts at 2, and each Select remaps
            ' it from Index: 5 or 6 give 2; -1, 1, 3 or 4 give 1; 2 gives 0. Any other Index keeps
            ' the current value. Example: Index = 3 reads PileResistanceCases(1).
            Dim I_ll As Integer = 2
            Try

                If SF.Stages(I_Stage).SoilCode_Use = True Then
                    If SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).IsActive6 = False Then
                        Select Case Index
                            Case 5, 6
                                I_ll = 2
                            Case -1, 1, 3, 4
                                I_ll = 1
                            Case 2
                                I_ll = 0
                        End Select

                        ' S is the case's RcombPiles. It picks which element of the GammaS,
                        ' GammaST and GammaB arrays is reported.
                        Dim S As Integer = SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).Cases(SF.Stages(I_Stage).SoilCode_Case).RcombPiles


                        ' Each value is rounded to three decimals and stored as text in the String
                        ' array.
                        CHz = CHz + 1 : saHz(0, CHz) = "FS;  (Helical Shaft - Cohesive)"
                        saHz(1, CHz) = Math.Round(SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).PileResistanceCases(I_ll).GammaS(S), 3)

                        CHz = CHz + 1 : saHz(0, CHz) = "FS;  (Helical Shaft - Cohesionless) - Gammas"
                        saHz(1, CHz) = Math.Round(SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).PileResistanceCases(I_ll).GammaST(S), 3)

                        CHz = CHz + 1 : saHz(0, CHz) = "Skin Friction - f(pile sleeve)"
                        saHz(1, CHz) = Math.Round(SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).Cases(SF.Stages(I_Stage).SoilCode_Case).F_Qskin, 3)

                        CHz = CHz + 1 : saHz(0, CHz) = "FS;  (Helical Bearing) - Gammab"
                        saHz(1, CHz) = Math.Round(SoilCodeDefaults.Columns(SF.Stages(I_Stage).SoilCode_Index).PileResistanceCases(I_ll).GammaB(S), 3)

                    End If
                End If

                ' Same four pairs for the temporary user code, but read at element 0 instead of
                ' RcombPiles. When both branches apply, eight pairs are added.
                If SF.Stages(I_Stage).UseMultipleCodes Then
                    Dim J As Integer = SF.Return_UserCodeIndex
                    Dim df As New SoilCodeDefaults.SoilCodeSet
                    df.ResetCases(0)
                    SF.Return_TempUserCode(I_Stage, J, df)
                    If df.IsActive6 = False Then
                        Select Case Index
                            Case 5, 6
                                I_ll = 2
                            Case -1, 1, 3, 4
                                I_ll = 1
                            Case 2
                                I_ll = 0
                        End Select
                        CHz = CHz + 1 : saHz(0, CHz) = "FS;  (Helical Shaft - Cohesive)"
                        saHz(1, CHz) = Math.Round(df.PileResistanceCases(I_ll).GammaS(0), 3)

                        CHz = CHz + 1 : saHz(0, CHz) = "FS;  (Helical Shaft - Cohesionless) - Gammas"
                        saHz(1, CHz) = Math.Round(df.PileResistanceCases(I_ll).GammaST(0), 3)

                        CHz = CHz + 1 : saHz(0, CHz) = "Skin Friction - f(pile sleeve)"
                        saHz(1, CHz) = Math.Round(df.Cases(0).F_Qskin, 3)

                        CHz = CHz + 1 : saHz(0, CHz) = "FS;  (Helical Bearing) - Gammab"
                        saHz(1, CHz) = Math.Round(df.PileResistanceCases(I_ll).GammaB(0), 3)

                    End If
                End If

            Catch ex As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Appends the helical anchor's description to saHz, with the anchor found by Z.Index in
        ''' CountryLookup.HelicalAnchors. Lookups inside Try write "N/A" or "Unknown" on failure and
        ''' continue. The SectionType, external pipe, RC section, mechanical connection, grout and
        ''' protection blocks are not wrapped, so an exception there reaches the caller with CHz
        ''' already advanced.
        ''' </summary>
        Public Sub UpdateSectionInfoHelical(ByRef I_Stage As Integer, ByRef saHz(,) As String, ByRef CHz As Integer, ByRef Z As CodeTables.PileModel)

            CHz = CHz + 1 : saHz(0, CHz) = "Helical Shaft - Type"
            Try
                ' A failed manufacturer lookup still leaves the label written and CHz advanced.
                saHz(1, CHz) = CountryLookup.HelicalAnchors(Z.Index).Manufacturer
            Catch ex As Exception
                saHz(1, CHz) = "N/A"
            End Try

            CHz = CHz + 1 : saHz(0, CHz) = "Name"
            Try
                saHz(1, CHz) = CountryLookup.HelicalAnchors(Z.Index).Name
            Catch ex As Exception
                saHz(1, CHz) = "Unknown"
            End Try


            ' The label defaults to "Configuration" and is overwritten when SectionType is
            ' nonzero. The value below is written in both cases.
            CHz = CHz + 1 : saHz(0, CHz) = "Configuration"

            If CountryLookup.HelicalAnchors(Z.Index).SectionType <> 0 Then 'Solid
                saHz(0, CHz) = "Hollow/Pipe Pile"
            End If
            Try
                ' Values join a rounded number, literal text and a suffix from GeneralInfo. The
                ' rounding digits come from Project3D.GeneralInfo: Res_Dia for diameters, plus
                ' Precision, RoundingDigits and Res_StructStress elsewhere.
                saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).PipeDiameter, CountryLookup.Project3D.GeneralInfo.Res_Dia) & "N/A" & CountryLookup.GeneralInfo.Finish
            Catch ex As Exception
                saHz(1, CHz) = "Unknown"
            End Try

            ' The helix summary text is taken as returned by Return_HelixStringSummary.
            CHz = CHz + 1 : saHz(0, CHz) = "Helixes - dimensions" : Try : saHz(1, CHz) = CountryLookup.HelicalAnchors(Z.Index).Return_HelixStringSummary : Catch ex As Exception : saHz(1, CHz) = "N/A" : End Try

            CHz = CHz + 1 : saHz(0, CHz) = "Cross-sectional area - As"
            Try
                saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).CrossSectionArea, CountryLookup.Project3D.GeneralInfo.Precision) & "N/A" & CountryLookup.GeneralInfo.Texture
            Catch ex As Exception
                saHz(1, CHz) = "Unknown"
            End Try

            ' Shows the outer diameter and wall thickness, both rounded with Res_Dia, followed by
            ' Z.Lexternal to three decimals.
            If CountryLookup.HelicalAnchors(Z.Index).HasExternalPipe = True Then
                CHz = CHz + 1 : saHz(0, CHz) = "Pipe - Diameter"
                saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).ExternalPipe.OuterDiameter, CountryLookup.Project3D.GeneralInfo.Res_Dia) & "N/A" & CountryLookup.GeneralInfo.Finish & " / " & Math.Round(CountryLookup.HelicalAnchors(Z.Index).ExternalPipe.WallThickness, CountryLookup.Project3D.GeneralInfo.Res_Dia) & "N/A" & CountryLookup.GeneralInfo.Finish
                saHz(1, CHz) = saHz(1, CHz) & "   Height = " & Math.Round(Z.Lexternal, 3) & CountryLookup.GeneralInfo.Panel
            End If

            ' Reuses Z.Lexternal as the height. The "(rc from" note is appended only when LrcONLY
            ' exceeds the value from BinaryResources.GetDouble(8).
            If CountryLookup.HelicalAnchors(Z.Index).HasExternalRC = True Then
                CHz = CHz + 1 : saHz(0, CHz) = "Reinforced Concrete - Section" : saHz(1, CHz) = CountryLookup.HelicalAnchors(Z.Index).ConcreteSection.ReturnQuickDescribeShape
                saHz(1, CHz) = saHz(1, CHz) & "   Height = " & Math.Round(Z.Lexternal, 3) & CountryLookup.GeneralInfo.Panel
                If Z.LrcONLY > BinaryResources.GetDouble(8) Then
                    saHz(1, CHz) = saHz(1, CHz) & "   (rc from " & Math.Round(Z.LrcONLY, 3) & CountryLookup.GeneralInfo.Panel
                End If
            End If

            ' The shaft capacity, mechanical connection and tip rows all round with
            ' RoundingDigits.
            CHz = CHz + 1 : saHz(0, CHz) = "Cross-sectional Shaft Capacity - Qshaft" : Try : saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).ShaftCapacity, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & "N/A" & CountryLookup.GeneralInfo.Material : Catch ex As Exception : saHz(1, CHz) = "N/A" : End Try

            If CountryLookup.HelicalAnchors(Z.Index).HasMechanicalConnection = True Then
                CHz = CHz + 1 : saHz(0, CHz) = "Mechanical connection, Qy" : Try : saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).QyMechanical, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & "N/A" & CountryLookup.GeneralInfo.Material : Catch ex As Exception : saHz(1, CHz) = "N/A" : End Try
            End If

            CHz = CHz + 1 : saHz(0, CHz) = "Shear strength, QuT" : Try : saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).TipCapacity, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & "N/A" & CountryLookup.GeneralInfo.Material : Catch ex As Exception : saHz(1, CHz) = "N/A" : End Try

            ' The grout diameter needs a grouted shaft. The modulus row also needs the
            ' module-level PerformSettlementAnalysis flag and a SectionType other than 1.
            If Z.ShaftIsGrouted = True Then
                CHz = CHz + 1 : saHz(0, CHz) = "Diameter of grout" : saHz(1, CHz) = Math.Round(Z.ShaftGroutDiameter, CountryLookup.Project3D.GeneralInfo.Res_Dia) & "N/A" & CountryLookup.GeneralInfo.Finish
                If PerformSettlementAnalysis = True Then
                    If CountryLookup.HelicalAnchors(Z.Index).SectionType <> 1 Then
                        CHz = CHz + 1 : saHz(0, CHz) = "Modulus of Elasticity, Ec" : saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).ConcreteModulus, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & "N/A" & CountryLookup.GeneralInfo.Hardener
                    End If
                End If
            End If

            Dim A As String
            Dim B As String
            ' A and B hold the value and label of one protection pair. A stays "N/A" except for
            ' type 0, which gives the zinc thickness: unit text "mm" for UnitSystem 1 and "in"
            ' otherwise.
            If Z.UseProtection = True Then
                CHz = CHz + 1
                A = "N/A"
                Select Case Z.ProtectionType
                    Case 0
                        B = "hotDip Galvanised (Tested)"
                        If CountryLookup.GeneralInfo.UnitSystem = 1 Then : A = Math.Round(Z.Tgalvanize, CountryLookup.Project3D.GeneralInfo.Res_Dia) & " zinc coating (mm)" : Else : A = Math.Round(Z.Tgalvanize, CountryLookup.Project3D.GeneralInfo.Res_Dia) & " zinc coating (in)" : End If
                    Case 2
                        B = "Epoxy Coated"
                    Case 1
                        B = "Sacrificial Steel"
                End Select
                saHz(0, CHz) = B
                saHz(1, CHz) = A
            End If

            CHz = CHz + 1 : A = "N/A"
            ' Always the last pair: YieldTorque rounded with Res_StructStress digits.
            saHz(0, CHz) = "Yield strength, Ty = As * min(fy, Sy)" : saHz(1, CHz) = Math.Round(CountryLookup.HelicalAnchors(Z.Index).YieldTorque, CountryLookup.Project3D.GeneralInfo.Res_StructStress) & "N/A" & CountryLookup.GeneralInfo.Packaging


        End Sub

        Public Function ReturnTestingDescribe() As String
            ' Describes this instance's PileTestingMethod through the shared mapping below.
            Return ReturnTestDescribe(PileTestingMethod)
        End Function
        ''' <summary>
        ''' Maps a testing-method code to its label. 0 and any unlisted code give "None". The codes
        ''' match those in ReturnAS2159_PHI_tf.
        ''' </summary>
        Public Shared Function ReturnTestDescribe(ByRef A As Integer) As String

            Select Case A
                Case 0
                    Return "None"
                Case 6
                    Return "Field Test"
                Case 5
                    Return "High energy dynamic"
                Case 4
                    Return "Pre-production static"
                Case 3
                    Return "Post-production static"
                Case 1
                    Return "DEEP Method"
                Case 2
                    Return "Low energy dynamic"
                Case Else
                    Return "None"
            End Select

        End Function
        Public Function ReturnTestingPercentDescribe() As String

            ' Only methods above 1 get a percentage. 0 and 1 give an empty string. Example: method
            ' 4 with PercentTestedPiles 12.3456 gives "12.346 % of piles tested".
            If PileTestingMethod > 1 Then
                Return Math.Round(PercentTestedPiles, 3) & " % of piles tested"
            Else
                Return ""
            End If

        End Function
        ''' <summary>
        ''' Codes 0 to 3 map to labels. Any other code falls through to an empty string.
        ''' </summary>
        Public Shared Function ReturnExposureClassDescribe(ByRef A As Integer) As String

            Select Case A
                Case 0
                    Return "Permanent"
                Case 1
                    Return "Temporary"
                Case 2
                    Return "Near Sea"
                Case 3
                    Return "In the Sea"
                Case Else

            End Select
            Return ""

        End Function
        ''' <summary>
        ''' Returns the testing factor for PileTestingMethod. Methods 2 to 6 replace the input with
        ''' a fixed value from BinaryResources. Method 0, method 1 and unlisted codes return the
        ''' input unchanged.
        ''' </summary>
        Function ReturnAS2159_PHI_tf(ByRef x_PHI_tf As Double) As Double

            Dim P0 As Double = x_PHI_tf

            Select Case PileTestingMethod
                Case 0 'None
                    P0 = P0
                Case 6 'Field Test
                    P0 = BinaryResources.GetDouble(251)
                Case 5 'High Energy Dynamic
                    P0 = BinaryResources.GetDouble(234)
                Case 4 'Pre-production static
                    P0 = BinaryResources.GetDouble(155)
                Case 3 'Post-production static
                    P0 = BinaryResources.GetDouble(2)
                Case 2 'Low Energy Dynamic
                    P0 = BinaryResources.GetDouble(247)
            End Select

            Return P0

        End Function

        ''' <summary>
        ''' Weight for blending toward the testing factor: C = pz * p / (p + k), where p is the
        ''' argument and k a constant. The caller passes the percentage of piles tested. pz takes
        ''' another constant for methods 4 and 5, and the result is capped at GetDouble(9). C rises
        ''' with p, and p = 0 makes the numerator zero.
        ''' </summary>
        Function Return_KtestingAS2159(ByRef x_PHI_tf As Double) As Double

            Dim PTM As Double = x_PHI_tf

            Dim pz As Double = BinaryResources.GetDouble(250)

            If PileTestingMethod = 5 Or PileTestingMethod = 4 Then
                pz = BinaryResources.GetDouble(1032)
            End If

            Dim C As Double = pz * PTM / (PTM + BinaryResources.GetDouble(2734))

            Return (Math.Min(C, BinaryResources.GetDouble(9)))

        End Function

        ''' <summary>
        ''' Chooses phi_g by risk method. 1 runs the AS 2159 calculation; 0 and any other code
        ''' return the constant from GetDouble(8). A non-negative OverideCode replaces
        ''' cnTemp.RiskMethod, and the default -1 keeps it.
        ''' </summary>
        Public Function Return_PHI_g_ULT(ByRef cnTemp As PileRiskModule.PileRiskRating, Optional ByVal OverideCode As Integer = -1) As Double

            Dim aaa As Integer = cnTemp.RiskMethod
            If OverideCode >= 0 Then aaa = OverideCode
            Select Case aaa
                Case 0 'Manual select
                    Return BinaryResources.GetDouble(8)
                Case 1 'AS 2159-2005
                    Return Return_PHI_g_AS2159_ULT(cnTemp.IsHighRedundancy)
                Case Else
                    Return BinaryResources.GetDouble(8)
            End Select

        End Function
        ''' <summary>
        ''' The base factor comes from the average AS 2159 risk rating and redundancy. It is then
        ''' moved toward the testing factor by the weight: C = base + (test - base) * K. Example:
        ''' base 0.5, test 0.8 and K 0.25 give 0.575.
        ''' </summary>
        Public Function Return_PHI_g_AS2159_ULT(ByRef IsHighRed As Boolean) As Double


            Dim XP0 As Double = PileRiskRating.Return_AverageRiskRating_AS2159_Code

            Dim XpHI_tfNEW As Double = PileRiskModule.PileRiskRating.PHI_gb_AS2159(XP0, IsHighRed)
            Dim pTEMP As Double = ReturnAS2159_PHI_tf(XpHI_tfNEW)
            Dim KT_ As Double = Return_KtestingAS2159(PercentTestedPiles)

            Dim C As Double = XpHI_tfNEW + (pTEMP - XpHI_tfNEW) * KT_

            ' Math.Max keeps phi_g at or above the base when the testing factor is lower. Method 0
            ' makes test equal to base, so C = base.
            Return Math.Max(C, XpHI_tfNEW)

        End Function
        ''' <summary>
        ''' True as soon as any one SPT-based option, or the RQD-from-record option, is on.
        ''' </summary>
        Public Function UsesSPTestimations() As Boolean

            If SoilFrictionFromSPT > 0 Then Return True
            If Soil_EstimateE_FromSPT = True Then Return True
            If Soil_EstimateOCR_FromSPT = True Then Return True
            If Soil_EstimateRQD_FromRecord <> 0 Then Return True
            If Soil_EstimateSu_FromSPT = True Then Return True

            Return False

        End Function
    End Class
    Partial Public Class DepthMultiplierTable
        Public Const ModeUndefined As Integer = -1
        Public Const ModeZero As Integer = 0
        Public Const ModeOne As Integer = 1
        Public Const ModeTwo As Integer = 2
        Public Const ModeThree As Integer = 3
        Public Const ModeFour As Integer = 4
        Public IncludePdeltaEffects As Boolean
        Public HeadIsFixedForRotation As Boolean
        Public AnalysisType As Integer
        ''' <summary>
        ''' Takes the unit settings from CountryLookup.GeneralInfo, then fills DX and PYmult with
        ''' defaults. The Integer 0 assigned to Boolean fields converts to False.
        ''' </summary>
        Public Sub New()

            AnalysisType = 0
            UsePYmultipliers = 0
            NoCycles = BinaryResources.GetInt(2258)
            NonLinearPile = 0
            IgnoreGeorgiadisCorrect = 0
            ConsiderGroupEffect = 0
            IncludePdeltaEffects = 0

            Dim xx As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo
            SetDefaultPY(xx)

            SetDefaultPYmult()

        End Sub
        Public NonLinearPile As Boolean
        Public IsCyclicLoading As Boolean
        Public UseDefaultCurves As Boolean = 0
        Public MultipliersLoaded As Boolean = 0
        Public NoCycles As Integer
        Public UsePYmultipliers As Boolean
        ''' <summary>
        ''' DX holds the lateral displacement levels. PYmult rows pair a diameter with push force
        ''' and push displacement, and SortPYmult orders them by diameter.
        ''' </summary>
        Public DX() As Double
        Public PYmult() As PileResultCopier.PushOverPoint

        Public ConsiderGroupEffect As Boolean
        Public ReportAtDXlevel As Boolean
        Public DXreport As Double

        ''' <summary>
        ''' Default lateral displacement steps: metres as given for unit system 1, otherwise the steps
        ''' scaled by ConvLD.
        ''' </summary>
        Public Sub SetDefaultDX(ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Select Case MyI.UnitSystem
                Case 1
                    DX = {0.0#, 0.1, 0.25, 0.375, 0.5, 0.75, 1.0, 1.5, 2.0, 4.0, 10}
                Case Else
                    ' Example: with ConvLD = 1000, the step 0.005 becomes 5.
                    DX = {0.0#, 0.002, 0.005, 0.01, 0.015, 0.02, 0.03, 0.05, 0.07, 0.1, 0.3}
                    For I As Integer = 0 To DX.GetUpperBound(0)
                        DX(I) *= MyI.ConvLD
                    Next
            End Select
        End Sub

        Public IgnoreGeorgiadisCorrect As Boolean
        Public ConvergenceMode As Integer = 0
        Public UseCustomTolerance As Boolean
        ''' <summary>
        ''' Tolerance and dynamic defaults are read from BinaryResources when an instance is
        ''' created. Copy does not transfer DYN_dt or DYN_N.
        ''' </summary>
        Public CustomTolerancePercent As Double = BinaryResources.GetDouble(16)

        Public DYN_dt As Double = BinaryResources.GetDouble(241)
        Public DYN_N As Integer = BinaryResources.GetInt(45)


        Public UseOriginalPY As Boolean = 1
        Public ExtraLoadCount As Integer = BinaryResources.GetInt(21)
        ''' <summary>
        ''' UseOriginalPY, ExtraLoadCount and ExtraLoadValues are neither copied by Copy nor written
        ''' by WriteToXML. ExtraLoadValues starts empty.
        ''' </summary>
        Public ExtraLoadValues As List(Of Double) = New List(Of Double)

        ''' <summary>
        ''' Both directions default to 1 and are copied and saved to XML.
        ''' </summary>
        Public MomentDirectionXX As Integer = 1
        Public MomentDirectionYY As Integer = 1
    End Class
End Module
