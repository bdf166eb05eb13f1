Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Runs the AISC 360-10 counterpart of the LRFD-13 check: the same stresses, section
        ''' labels, compactness flags, axial and flexural strengths and interaction ratio, with
        ''' report text produced by TextDecoder. Derivation lines go to Report_DC_MPreview, numeric
        ''' results to SteelCheck and the one-line summary to Report. AISC_36_10_IsCompact must run
        ''' before the strength functions because it writes the flags they read from BeamSec.
        ''' </summary>
        Public Sub AISC_360_10_BeamCheck(ByRef BeamSec As SteelBeamXml.SteelBeamSection, ByRef SteelDesignData As SteelCodes.SteelCode, ByRef LoadComb As BeamLoadFunctions.BeamLoad, ByRef SteelCheck As SteelBeamXml.BeamCheckData, ByRef Report As String, ByRef Report_DC_MPreview As List(Of String), ByRef ReportSetting As ProjectInfoHelper.ProjectInfo2)
            ' fa keeps its sign, since its comparison with GetDouble(8) below chooses the
            ' compression or the tension branch.
            Dim fa As Double = LoadComb.AxialForce / BeamSec.A
            ' Each strength function and the interaction check fill GramK ByRef with their formula
            ' label, and it is appended to the summary right after each call.
            Dim GramK As String
            Dim GramReportDES As String
            ' Rep2 starts as Nothing. VB's & and &= treat Nothing as an empty string, so the first
            ' append simply starts the summary.
            Dim Rep2 As String

            ' Absolute moments are summed so that opposite signs add. They are then scaled by
            ' GetDouble(95) before division by the section modulus, as in the LRFD version.
            Dim fbx As Double = (Math.Abs(LoadComb.MomentX) + Math.Abs(LoadComb.Offset)) * BinaryResources.GetDouble(95) / BeamSec.Sxx
            Dim fby As Double = (Math.Abs(LoadComb.MomentY) + Math.Abs(LoadComb.Spacing)) * BinaryResources.GetDouble(95) / BeamSec.Syy

            Dim GramLine As String = TextDecoder.Decode("", 61281) & Math.Round(LoadComb.AxialForce, ReportSetting.Style) & TextDecoder.Decode("", 60412) _
                               & Math.Round(BeamSec.A, ReportSetting.Precision) & TextDecoder.Decode("", 57781) _
                               & Math.Round(fa, ReportSetting.Style) & ReportSetting.Material & TextDecoder.Decode("", 60412) & ReportSetting.Texture
            ' Each derivation line is wrapped in the same decoded prefix and suffix before it is
            ' added to the preview list.
            Report_DC_MPreview.Add(TextDecoder.Decode("", 58563) & GramLine & TextDecoder.Decode("", 59813))
            GramLine = TextDecoder.Decode("", 59116) & Math.Round(Math.Abs(LoadComb.MomentX), ReportSetting.Flags) & TextDecoder.Decode("", 59138) _
                                & Math.Round(Math.Abs(LoadComb.Offset), ReportSetting.Flags) & TextDecoder.Decode("", 61584) _
                                & Math.Round(BeamSec.Sxx, ReportSetting.Decimals) & ReportSetting.Pattern & TextDecoder.Decode("", 57781) _
                                & Math.Round(fbx, ReportSetting.Style) & ReportSetting.Material & TextDecoder.Decode("", 60412) & ReportSetting.Texture
            Report_DC_MPreview.Add(TextDecoder.Decode("", 58563) & GramLine & TextDecoder.Decode("", 59813))
            GramLine = TextDecoder.Decode("", 61293) & Math.Round(Math.Abs(LoadComb.MomentY), ReportSetting.Flags) & TextDecoder.Decode("", 59138) _
                                & Math.Round(Math.Abs(LoadComb.Spacing), ReportSetting.Flags) & TextDecoder.Decode("", 61584) _
                                & Math.Round(BeamSec.Syy, ReportSetting.Decimals) & ReportSetting.Pattern & TextDecoder.Decode("", 57781) _
                                & Math.Round(fby, ReportSetting.Style) & ReportSetting.Material & TextDecoder.Decode("", 60412) & ReportSetting.Texture
            Report_DC_MPreview.Add(TextDecoder.Decode("", 58563) & GramLine & TextDecoder.Decode("", 59813))
            ' Type 0 is compared with a literal, while the other type tests use GetInt lookups.
            ' IsCustom adds its label independently of the type.
            GramReportDES = TextDecoder.Decode("", 62715) & BeamSec.DES & TextDecoder.Decode("", 62305)
            If BeamSec.Type = 0 Then
                GramReportDES &= TextDecoder.Decode("", 58915)
            End If
            If BeamSec.Type = BinaryResources.GetInt(0) Then
                GramReportDES &= TextDecoder.Decode("", 60585)
            End If
            If BeamSec.Type = BinaryResources.GetInt(3) Then
                GramReportDES &= TextDecoder.Decode("", 59789)
            End If
            If BeamSec.IsCustom = True Then
                GramReportDES &= TextDecoder.Decode("", 60688)
            End If
            ' The preview line is added before BeamSec.Section is appended, so only Rep2 receives
            ' the section name.
            Report_DC_MPreview.Add(TextDecoder.Decode("", 58563) & GramReportDES & TextDecoder.Decode("", 59813))
            GramReportDES &= BeamSec.Section & TextDecoder.Decode("", 62305)

            Rep2 &= GramReportDES & TextDecoder.Decode("", 62305)
            ' Offset is rounded to GetInt(3) digits. Spacing goes through Math.Round with no
            ' digits argument, which rounds it to the nearest whole number, with midpoints going
            ' to the even number.
            GramReportDES = TextDecoder.Decode("", 61939) & Math.Round(LoadComb.Offset, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59360) _
                                & Math.Round(LoadComb.Spacing) & TextDecoder.Decode("", 61329)
            Report_DC_MPreview.Add(TextDecoder.Decode("", 58563) & GramReportDES & TextDecoder.Decode("", 59813))

            Rep2 &= GramReportDES & TextDecoder.Decode("", 62305)

            'Check slenderness of  member Flange and web
            GramReportDES = Check_KLR(BeamSec, LoadComb, SteelCheck)
            ' Check_KLR may update SteelCheck, and its text is appended without an added
            ' separator.
            Rep2 &= GramReportDES

            ' The flags are computed from fa floored at GetDouble(8) with Max, so a tensile fa is
            ' classified at that floor value, not at its own.
            Call AISC_36_10_IsCompact(BeamSec, Math.Max(fa, BinaryResources.GetDouble(8)), BeamSec.WebIsCompact, BeamSec.WebIsCompactB, BeamSec.FlangeIsCompact, BeamSec.FlangeIsCompactB, Report_DC_MPreview)
            ' The interaction check fills PMx ByRef, and PMx then replaces the Mnx value stored in
            ' SteelCheck.SlendernessRatio.
            Dim PMx As Double

            ' Section types found through GetInt(1), GetInt(2) and GetInt(21), plus custom
            ' sections, report all four flags. A flag outside 0 to 2 leaves GramReportDES holding
            ' its previous text.
            If BeamSec.Type = BinaryResources.GetInt(1) Or BeamSec.Type = BinaryResources.GetInt(2) Or BeamSec.IsCustom = True Or BeamSec.Type = BinaryResources.GetInt(21) Then
                Select Case BeamSec.WebIsCompact
                    Case 0
                        GramReportDES = TextDecoder.Decode("", 59447)
                    Case 1
                        GramReportDES = TextDecoder.Decode("", 63372)
                    Case 2
                        GramReportDES = TextDecoder.Decode("", 57714)
                End Select
                Rep2 &= (GramReportDES & TextDecoder.Decode("", 62305))
                Select Case BeamSec.WebIsCompactB
                    Case 0
                        GramReportDES = TextDecoder.Decode("", 57506)
                    Case 1
                        GramReportDES = TextDecoder.Decode("", 61027)
                    Case 2
                        GramReportDES = TextDecoder.Decode("", 60823)
                End Select
                Rep2 &= (GramReportDES & TextDecoder.Decode("", 62305))
                Select Case BeamSec.FlangeIsCompact
                    Case 0
                        GramReportDES = TextDecoder.Decode("", 60706)
                    Case 1
                        GramReportDES = TextDecoder.Decode("", 58580)
                    Case 2
                        GramReportDES = TextDecoder.Decode("", 58966)
                End Select
                Rep2 &= (GramReportDES & TextDecoder.Decode("", 62305))
                Select Case BeamSec.FlangeIsCompactB
                    Case 0
                        GramReportDES = TextDecoder.Decode("", 62748)
                    Case 1
                        GramReportDES = TextDecoder.Decode("", 61458)
                    Case 2
                        GramReportDES = TextDecoder.Decode("", 63288)
                End Select
                Rep2 &= (GramReportDES & TextDecoder.Decode("", 62305))
            End If

            ' The section type given by GetInt(0) reports only the web flag, as a single class.
            If BeamSec.Type = BinaryResources.GetInt(0) Then
                Select Case BeamSec.WebIsCompact
                    Case 0
                        GramReportDES = TextDecoder.Decode("", 62166)
                    Case 1
                        GramReportDES = TextDecoder.Decode("", 61266)
                    Case 2
                        GramReportDES = TextDecoder.Decode("", 62714)
                End Select
                Rep2 &= (GramReportDES & TextDecoder.Decode("", 62305))
            End If

            ' Abs(fa) is printed, so only the branch label records whether the member is in
            ' compression or tension.
            If fa >= BinaryResources.GetDouble(8) Then
                Rep2 &= TextDecoder.Decode("", 57483) & Math.Round(Math.Abs(fa), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61540)
            Else
                Rep2 &= TextDecoder.Decode("", 60767) & Math.Round(Math.Abs(fa), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61540)
            End If

            Rep2 &= TextDecoder.Decode("", 61045) & Math.Round(Math.Abs(fbx), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61540)

            Rep2 &= TextDecoder.Decode("", 62973) & Math.Round(Math.Abs(fby), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61540)

            If fa >= BinaryResources.GetDouble(8) Then
                ' The compression function returns a stress, kept in SteelCheck.ShearDemand.
                ' Multiplying it by BeamSec.A gives the force Pa shown in both outputs.
                SteelCheck.ShearDemand = Fu_Comp_AISC_360_10(BeamSec, SteelCheck, SteelDesignData, fa, GramK, Report_DC_MPreview)
                SteelCheck.Pa = SteelCheck.ShearDemand * BeamSec.A
                Rep2 &= TextDecoder.Decode("", 59707) & Math.Round(SteelCheck.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58347) & GramK & TextDecoder.Decode("", 62305)
                Report_DC_MPreview.Add(TextDecoder.Decode("", 58563) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 58343) & Math.Round(SteelCheck.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62245))
            Else
                ' Fu_Tens_AISC_360_10 returns Object, which CDbl converts. It yields section Fy
                ' times the code's Yield, and the area turns that into the tensile force.
                SteelCheck.ShearDemand = CDbl(Fu_Tens_AISC_360_10(BeamSec, Report_DC_MPreview, SteelDesignData))
                SteelCheck.Pa = SteelCheck.ShearDemand * BeamSec.A
                Rep2 &= TextDecoder.Decode("", 61095) & Math.Round(SteelCheck.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59461)
            End If

            'Caculate Mx 
            SteelCheck.SlendernessRatio = MuX_AISC_360_10(BeamSec, SteelCheck, SteelDesignData, GramK, Report_DC_MPreview)
            ' SteelCheck.SlendernessRatio carries Mnx only until PMx overwrites it after the
            ' interaction check.
            Rep2 &= TextDecoder.Decode("", 60328) & Math.Round(SteelCheck.SlendernessRatio, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63393) & GramK & TextDecoder.Decode("", 62305)
            'Caculate My
            SteelCheck.TorsionalDemand = MuY_AISC_360_10(BeamSec, SteelCheck, SteelDesignData, GramK, Report_DC_MPreview)
            ' SteelCheck.TorsionalDemand holds the minor-axis strength from MuY_AISC_360_10, and
            ' GramK now holds its formula label.
            Rep2 &= TextDecoder.Decode("", 58386) & Math.Round(SteelCheck.TorsionalDemand, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 63393) & GramK & TextDecoder.Decode("", 62305)

            ' The check is given the axial force and the same summed absolute moments, unscaled.
            ' Its ratio is rounded to GetInt(2) digits.
            SteelCheck.StressCheck = Math.Round(Check_SteelBeam_AISC_360_10(BeamSec, SteelCheck, SteelDesignData, GramK, LoadComb.AxialForce, Math.Abs(LoadComb.MomentX) _
                                                              + Math.Abs(LoadComb.Offset), Math.Abs(LoadComb.MomentY) + Math.Abs(LoadComb.Spacing), Report_DC_MPreview, PMx), BinaryResources.GetInt(2))
            SteelCheck.SlendernessRatio = PMx
            ' Only a ratio strictly above GetDouble(9) selects the failing text; a ratio equal to
            ' it passes.
            If SteelCheck.StressCheck > BinaryResources.GetDouble(9) Then
                GramReportDES = TextDecoder.Decode("", 58336)
            Else
                GramReportDES = TextDecoder.Decode("", 60975)
            End If
            ' Report receives the full summary. It ends with the ratio, its verdict and the
            ' formula label the interaction check left in GramK.
            Report = Rep2 & TextDecoder.Decode("", 57718) & SteelCheck.StressCheck & TextDecoder.Decode("", 60703) & GramReportDES & TextDecoder.Decode("", 63494) & GramK & TextDecoder.Decode("", 62305)
        End Sub
    End Class
End Module
