' Runs an allowable-stress check of a steel member under axial load and bending about both axes,
' adding readable lines to DesignReport and building one summary string that is returned through
' AnchorFbRef. It first computes the actual axial and bending stresses from the section
' properties. It then reports the section shape and compactness. Next it gets allowable stresses
' from Fa_Comp_ASD or Fa_Tens_ASD and from the strong- and weak-axis routines, and stores them on
' Anchor. Check_SteelBeam_ASD gives the combined ratio, which is saved in Anchor.StressCheck.
' ASD_IsCompact runs before the compactness branches read S.WebIsCompact and S.FlangeIsCompact,
' and the Anchor allowables are filled before the capacity lines and the combined check use them.
Partial Module SteelDesignChecks
    Partial Class BeamChecker

        ''' <summary>
        ''' Anchor, DesignReport and AnchorFbRef are changed here: Anchor gets the allowables and
        ''' the ratio, DesignReport gets new lines, and AnchorFbRef is overwritten at the end.
        ''' </summary>
        Public Sub ASD_BeamCheck(ByRef S As SteelBeamXml.SteelBeamSection, ByRef Map As SteelCodes.SteelCode, ByRef Demands As BeamLoadFunctions.BeamLoad, ByRef Anchor As SteelBeamXml.BeamCheckData, ByRef AnchorFbRef As String, ByRef DesignReport As List(Of String), ByRef UnitStrings As ProjectInfoHelper.ProjectInfo2)

            ' Holds the actual weak-axis (Y-Z plane) bending stress worked out below.
            Dim AnchorSpacing As Double
            ' Axial stress with its sign kept; the sign later decides whether compression or
            ' tension rules apply.
            Dim CBPmax As Double
            Dim vDes_max As Double
            Dim ReportLine As String

            Dim FbRef As String = ""
            ' Gathers the summary segments in order and is copied to AnchorFbRef as the last step.
            Dim DesMsg_Fb As String = ""
            Dim DesMsg_Section As String = ""

            '!! Compression loads
            CBPmax = Demands.AxialForce / S.A

            ' CBPmax above is the signed axial force divided by S.A; a zero area gives an infinite
            ' or NaN Double rather than an exception.
            ReportLine = "Pu = " & Math.Round(Demands.AxialForce, UnitStrings.Style) & " " & " > Pa = " & Math.Round(S.A, UnitStrings.Precision) & " Kips  --> Steel Load Ratio = " & Math.Round(CBPmax, UnitStrings.Style) & UnitStrings.Material & " " & UnitStrings.Texture
            DesignReport.Add(TextDecoder.Decode("", 60216) & ReportLine & TextDecoder.Decode("", 62306))

            '!! Bending Moment X-Z Plane
            vDes_max = ((Math.Abs(Demands.MomentX) + Math.Abs(Demands.Offset)) * BinaryResources.GetDouble(95)) / S.Sxx
            ' The bending stress adds the magnitudes of MomentX and Offset so opposite signs do
            ' not cancel, scales the sum by BinaryResources.GetDouble(95), then divides by Sxx;
            ' e.g. 10 and -5 with Sxx 20 give 15 times the factor, divided by 20.
            ReportLine = "Ma = " & Math.Round(Math.Abs(Demands.MomentX), UnitStrings.Flags) & " " & "  Mb = " & Math.Round(Math.Abs(Demands.Offset), UnitStrings.Flags) & " " & "  Sx = " & Math.Round(S.Sxx, UnitStrings.Decimals) & UnitStrings.Pattern & " " & "  --> Bending Stress = " & Math.Round(vDes_max, UnitStrings.Style) & UnitStrings.Material & " " & UnitStrings.Texture
            DesignReport.Add(TextDecoder.Decode("", 60216) & ReportLine & TextDecoder.Decode("", 62306))

            '!! Bending Moment Y-Z Plane
            AnchorSpacing = ((Math.Abs(Demands.MomentY) + Math.Abs(Demands.Spacing)) * BinaryResources.GetDouble(95)) / S.Syy
            ' Same method as the strong axis, but uses MomentY and Spacing over Syy.
            ReportLine = "Ma = " & Math.Round(Math.Abs(Demands.MomentY), UnitStrings.Flags) & " " & "  Mb = " & Math.Round(Math.Abs(Demands.Spacing), UnitStrings.Flags) & " " & "  Sx = " & Math.Round(S.Syy, UnitStrings.Decimals) & UnitStrings.Pattern & " " & "  --> Bending Stress = " & Math.Round(AnchorSpacing, UnitStrings.Style) & UnitStrings.Material & " " & UnitStrings.Texture
            DesignReport.Add(TextDecoder.Decode("", 60216) & ReportLine & TextDecoder.Decode("", 62306))

            '!! Shape of Compression Flange
            DesMsg_Section = "W" & S.DES & "--> "
            ' Only Type codes 0, 1, 2 and 10 add a shape label, so any other type shows just the
            ' prefix; IsCustom adds its tag no matter which type it is.
            If S.Type = 0 Then DesMsg_Section = DesMsg_Section & "Column Wide Flange "
            If S.Type = 1 Then DesMsg_Section = DesMsg_Section & "Beam Wide Flange "
            If S.Type = 2 Then DesMsg_Section = DesMsg_Section & "Pipe Round "
            If S.Type = 10 Then DesMsg_Section = DesMsg_Section & "Pipe Polygon "
            If S.IsCustom Then DesMsg_Section = DesMsg_Section & "(customized) "
            ' The report line is written before S.Section is appended, so the section name appears
            ' only in the summary string.
            DesignReport.Add("Section Shape = " & DesMsg_Section & TextDecoder.Decode("", 62306))
            DesMsg_Section = DesMsg_Section & S.Section & "--> "
            DesMsg_Fb = DesMsg_Fb & DesMsg_Section & "--> "

            ' d and bf come from Demands.Offset and Demands.Spacing; Math.Round with no digit
            ' count rounds bf to an integer, with ties going to even.
            DesMsg_Section = "d = " & Math.Round(Demands.Offset, 2) & " " & "  bf = " & Math.Round(Demands.Spacing) & TextDecoder.Decode("", 62087)
            DesMsg_Fb = DesMsg_Fb & DesMsg_Section & "--> "

            ' Math.Max raises any axial stress below BinaryResources.GetDouble(8) to that value,
            ' so tension is passed to the compactness check as the threshold.
            Call ASD_IsCompact(S, Math.Max(CBPmax, BinaryResources.GetDouble(8)), S.WebIsCompact, S.FlangeIsCompact, DesignReport)
            Dim Fb_Prime As Double


            ' A custom section enters here whatever its Type, so a custom Type 1 or Type 2 section
            ' also enters its own block below and is reported twice.
            If S.Type = 0 Or S.Type = 3 Or S.IsCustom Or S.Type = 10 Then

                'Web Compact ?
                Select Case S.WebIsCompact
                    Case 0
                        DesMsg_Section = "Not Compact"
                    Case 1
                        DesMsg_Section = "Compact"
                    Case 2
                        DesMsg_Section = "d = "
                End Select
                ' If WebIsCompact is not 0, 1 or 2, DesMsg_Section still holds the d/bf text, and
                ' that text is what gets reported.
                DesignReport.Add("Web Compact ?  -->  " & DesMsg_Section & TextDecoder.Decode("", 62306))
                DesMsg_Fb = DesMsg_Fb & DesMsg_Section & "--> "

                'Flange Compact ?
                Select Case S.FlangeIsCompact
                    Case 0
                        DesMsg_Section = "Not Compact"
                    Case 1
                        DesMsg_Section = "Compact"
                    Case 2
                        DesMsg_Section = "Same as Shear Stud Spacing (S.Spac.)"
                End Select
                ' A value outside 0 to 2 leaves the web message in place, and that message is
                ' repeated here.
                DesignReport.Add("Flange Compact ?  --> " & DesMsg_Section & TextDecoder.Decode("", 62306))
                DesMsg_Fb = DesMsg_Fb & DesMsg_Section & "--> "
            End If

            ' Type 1 reports only the web state, using decoded messages, and writes no flange
            ' line.
            If S.Type = 1 Then

                Select Case S.WebIsCompact
                    Case 0
                        DesMsg_Section = TextDecoder.Decode("", 58394)
                    Case 1
                        DesMsg_Section = TextDecoder.Decode("", 62980)
                    Case 2
                        DesMsg_Section = TextDecoder.Decode("", 58856)
                End Select
                DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))
                DesMsg_Fb = DesMsg_Fb & DesMsg_Section & "--> "
            End If

            ' For pipes, the one compactness value is read from WebIsCompact.
            If S.Type = 2 Then

                Select Case S.WebIsCompact
                    Case 0
                        DesMsg_Section = "Not Compact"
                    Case 1
                        DesMsg_Section = "Compact"
                    Case 2
                        DesMsg_Section = "Same as S.Spac."
                End Select
                DesignReport.Add("Pipe Compact ?  --> " & DesMsg_Section & TextDecoder.Decode("", 62306))
                DesMsg_Fb = DesMsg_Fb & DesMsg_Section & "--> "
            End If

            DesMsg_Section = Check_KLR(S, Demands, Anchor)

            DesMsg_Fb = DesMsg_Fb & DesMsg_Section

            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))

            ' A stress at or above BinaryResources.GetDouble(8) counts as compression; the same
            ' test chooses the allowable routine further down.
            If CBPmax >= BinaryResources.GetDouble(8) Then
                DesMsg_Section = "Compression Stress, Fa = " & Math.Round(Math.Abs(CBPmax), 2) & " " & "Kips/In²"
            Else
                DesMsg_Section = "Tension Stress, Ft = " & Math.Round(Math.Abs(CBPmax), 2) & " " & "kips/In²"
            End If
            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))

            DesMsg_Fb = DesMsg_Fb & DesMsg_Section & " --> "
            DesMsg_Fb = DesMsg_Fb & "Bending Stress, Fb-XX = " & Math.Round(Math.Abs(vDes_max), 2) & " " & "kips/In²"
            DesMsg_Fb = DesMsg_Fb & "    " & "Fb-YY = " & Math.Round(Math.Abs(AnchorSpacing), 2) & " " & "kips/In²"


            ' Anchor.ShearDemand stores the allowable axial stress; only the compression routine
            ' receives FbRef.
            If CBPmax >= BinaryResources.GetDouble(8) Then
                Anchor.ShearDemand = CDbl(Fa_Comp_ASD(S, Anchor, Map, FbRef, DesignReport))
                DesMsg_Section = "Fa = " & Math.Round(Anchor.ShearDemand, 2) & " " & "Kips/In²" & " " & FbRef
            Else
                Anchor.ShearDemand = CDbl(Fa_Tens_ASD(S, Anchor, Map))
                DesMsg_Section = "Ft = " & Math.Round(Anchor.ShearDemand, 2) & " " & "Kips/In²" & " "

            End If
            DesMsg_Fb = DesMsg_Fb & DesMsg_Section & " --> "
            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))

            ' Allowable axial load is the allowable stress times the area, e.g. 20 ksi × 10 in² =
            ' 200 kips; the absolute value keeps it positive in either branch.
            Anchor.Pa = Math.Abs((Anchor.ShearDemand * S.A))
            DesMsg_Section = "PaX = " & Math.Round(Anchor.ShearDemand, 2) & " " & "Kips" & " = Fa" &
                                      " * " & "A = " & Math.Round(S.A, 2) & " " & "Inch^2" & Math.Round(Anchor.Pa, 3) & TextDecoder.Decode("", 58037)
            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))

            ' Anchor.MomentDemand stores the strong-axis allowable bending stress.
            Anchor.MomentDemand = CDbl(ComputeStrongAxisAllowableStress(S, Anchor, Map, FbRef))
            DesMsg_Section = "MaxFb_XX = " & Math.Round(Anchor.MomentDemand, 2) & " " & "Kips/In²" & " " & FbRef
            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))
            DesMsg_Fb = DesMsg_Fb & DesMsg_Section & " --> "

            ' Anchor.AxialDemand stores the weak-axis allowable bending stress.
            Anchor.AxialDemand = CDbl(ComputeWeakAxisAllowableStress(S, Anchor, Map, FbRef))
            DesMsg_Section = "MaxFb_YY = " & Math.Round(Anchor.AxialDemand, 2) & " " & "Kips/In²" & " " & FbRef
            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))
            DesMsg_Fb = DesMsg_Fb & DesMsg_Section & " --> "

            ' This reverses the scaling used for the actual stress: capacity = Fb × Sxx / factor,
            ' e.g. 30 × 20 = 600, divided by the factor. The value lasts only until Fb_Prime
            ' replaces it.
            Anchor.SlendernessRatio = (Anchor.MomentDemand * S.Sxx) / BinaryResources.GetDouble(95)
            DesMsg_Section = "MxX = " & Math.Round(Anchor.MomentDemand, 2) & " " & "Kips" & " = Fb " &
                                      " * " & "Sx= " & Math.Round(S.Sxx, 2) & " " & "Inch^3" & " --> " & "Mx= " & Math.Round(Anchor.SlendernessRatio, 2) & TextDecoder.Decode("", 62087)
            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))

            ' Weak-axis moment capacity, worked the same way with Syy; it stays in
            ' TorsionalDemand.
            Anchor.TorsionalDemand = (Anchor.AxialDemand * S.Syy) / BinaryResources.GetDouble(95)
            DesMsg_Section = "MyY = " & Math.Round(Anchor.AxialDemand, 2) & " " & "Kips" & " = Fb " &
                                      " * " & "Sy= " & Math.Round(S.Syy, 2) & " " & "Inch^3" & " --> " & "My= " & Math.Round(Anchor.TorsionalDemand, 2) & TextDecoder.Decode("", 62087)
            DesignReport.Add(TextDecoder.Decode("", 60216) & DesMsg_Section & TextDecoder.Decode("", 62306))


            ' The combined check gets the signed axial force and the same summed moment magnitudes
            ' used for the actual stresses. It also fills Fb_Prime, which otherwise keeps its
            ' default of zero, and the ratio is rounded to 3 places.
            Anchor.StressCheck = Math.Round(Check_SteelBeam_ASD(S, Anchor, Map, FbRef, Demands.AxialForce, Math.Abs(Demands.MomentX) + Math.Abs(Demands.Offset), Math.Abs(Demands.MomentY) + Math.Abs(Demands.Spacing), DesignReport, Fb_Prime), 3)

            Anchor.SlendernessRatio = Fb_Prime

            ' A ratio exactly equal to BinaryResources.GetDouble(9) still gets the " <<" marker.
            If Anchor.StressCheck > BinaryResources.GetDouble(9) Then
                DesMsg_Section = " >>"
            Else
                DesMsg_Section = " <<"
            End If

            ' The marker and FbRef go only into the summary; the report line below shows the
            ' rounded ratio and the limit text.
            DesMsg_Section = "Check_SteelBeam_DES = " & Anchor.StressCheck & "    " & DesMsg_Section & "    (0.909 " & FbRef
            DesMsg_Fb = DesMsg_Fb & DesMsg_Section & " --> "
            DesignReport.Add("Check_SteelBeam_DES = " & Math.Round(Anchor.StressCheck, 3) & " <= 0.909")
            AnchorFbRef = DesMsg_Fb

        End Sub


    End Class

End Module
