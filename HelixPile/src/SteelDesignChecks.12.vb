Imports System.Math

Partial Module SteelDesignChecks
    Partial Public Class BeamChecker

        ''' <summary>
        ''' Runs the LRFD-13 member check. It works out the axial and bending stresses, writes their
        ''' derivation lines to RecordText and classifies the section. It then fills Results with
        ''' the axial capacity, both flexural strengths and the rounded interaction ratio, and
        ''' returns the one-line summary through MaterialName. The order matters: LRFD_13_IsCompact
        ''' stores the compactness flags on Sec before the strength functions run, and
        ''' Check_SteelBeam_LRFD_13 is called last.
        ''' </summary>
        Public Sub LRFD_13_BeamCheck(ByRef Sec As SteelBeamSection, ByRef Fy As SteelCode, ByRef Force As BeamLoad, ByRef Results As BeamCheckData, ByRef MaterialName As String, ByRef RecordText As List(Of String), ByRef lan As ProjectInfoHelper.ProjectInfo2)
            ' TextToAdd holds the current fragment, TextToAdd1 collects the summary and TextToAdd2
            ' holds each derivation line. VALUE is passed ByRef to every strength function, and
            ' each call overwrites it with that function's formula label.
            Dim TextToAdd As String = ""
            Dim TextToAdd1 As String = ""
            Dim TextToAdd2 As String = ""
            Dim VALUE As String = ""

            ' fa keeps its sign because its comparison with GetDouble(8) below picks the
            ' compression or the tension path. A zero area gives an infinite or NaN Double, not an
            ' exception.
            Dim fa As Double = Force.AxialForce / Sec.A
            ' Absolute values are summed so that opposite signs add instead of cancelling. For
            ' example, MomentX = -3 and Offset = 1 give a moment of 4, which is then scaled by
            ' GetDouble(95) and divided by Sxx.
            Dim fbyy As Double = (Abs(Force.MomentX) + Abs(Force.Offset)) * BinaryResources.GetDouble(95) / Sec.Sxx
            Dim fbzz As Double = (Abs(Force.MomentY) + Abs(Force.Spacing)) * BinaryResources.GetDouble(95) / Sec.Syy

            ' The rounding digits and unit suffixes all come from lan, so the derivation lines
            ' follow the project's display settings.
            TextToAdd2 = "fa = P / A = " + CStr(Round(Force.AxialForce, lan.Style)) + " / " + CStr(Round(Sec.A, lan.Precision)) + " = " + CStr(Round(fa, lan.Style)) + lan.Material + " / " + lan.Texture
            RecordText.Add("     " + TextToAdd2 + ".")
            TextToAdd2 = "fbyy = (|Mx| + |Mx'|) / Sxx = (" + CStr(Round(Abs(Force.MomentX), lan.Flags)) + " + " + CStr(Round(Abs(Force.Offset), lan.Flags)) + ") / " + CStr(Round(Sec.Sxx, lan.Decimals)) + lan.Pattern + " = " + CStr(Round(fbyy, lan.Style)) + lan.Material + " / " + lan.Texture
            RecordText.Add("     " + TextToAdd2 + ".")
            TextToAdd2 = "fbzz = (|Myy| + |Myy'|) / Syy = (" + CStr(Round(Abs(Force.MomentY), lan.Flags)) + " + " + CStr(Round(Abs(Force.Spacing), lan.Flags)) + ") / " + CStr(Round(Sec.Syy, lan.Decimals)) + lan.Pattern + " = " + CStr(Round(fbzz, lan.Style)) + lan.Material + " / " + lan.Texture
            RecordText.Add("     " + TextToAdd2 + ".")

            ' Types 0, 1, 2 and 10 each add one label. IsCustom adds its own label independently,
            ' so a custom section can show two. Type 3 adds none here, although it is grouped with
            ' the I-shapes below.
            TextToAdd = "Section " + Sec.DES + "; "
            If Sec.Type = 0 Then
                TextToAdd = TextToAdd + "I-shape "
            End If
            If Sec.Type = 1 Then
                TextToAdd = TextToAdd + "Tubular "
            End If
            If Sec.Type = 2 Then
                TextToAdd = TextToAdd + "Box "
            End If
            If Sec.IsCustom Then
                TextToAdd = TextToAdd + "Custom "
            End If
            If Sec.Type = 10 Then
                TextToAdd = TextToAdd + "Arbitrary doubly symmetric "
            End If
            ' This line goes to RecordText before Sec.Section is appended, so only the summary
            ' carries the section name.
            RecordText.Add("     " + TextToAdd + ".")
            TextToAdd = TextToAdd + Sec.Section + "; "
            TextToAdd1 = TextToAdd1 + TextToAdd + "; "
            ' Offset and Spacing are shown signed and rounded to two decimals, whereas the
            ' stresses above use their absolute values.
            TextToAdd = "Mx' = " + CStr(Round(Force.Offset, 2)) + " t, Myy' = " + CStr(Round(Force.Spacing, 2)) + " t.m"
            RecordText.Add("     " + TextToAdd + ".")
            TextToAdd1 = TextToAdd1 + TextToAdd + "; "
            ' Check_KLR receives Results, and its returned text is appended with no separator of
            ' its own.
            TextToAdd = Check_KLR(Sec, Force, Results)
            TextToAdd1 = TextToAdd1 + TextToAdd
            'Wb , bf/2tf
            LRFD_13_IsCompact(Sec, Max(fa, BinaryResources.GetDouble(8)), Sec.WebIsCompact, Sec.WebIsCompactB, Sec.FlangeIsCompact, Sec.FlangeIsCompactB, RecordText)
            ' Check_SteelBeam_LRFD_13 fills LimitValue ByRef, and it is then stored in
            ' Results.SlendernessRatio, replacing the Mnx value held there. The compactness flags
            ' were just set from fa floored at GetDouble(8) by Max, so a tension member is
            ' classified as if at that floor.
            Dim LimitValue As Double
            ' Types 0, 3, 10 and custom sections report four flags: web and flange, each also for
            ' flexure. Each Select maps 0, 1 and 2 to compact, noncompact and slender; a code
            ' outside that range matches no Case and leaves TextToAdd as it was.
            If Sec.Type = 0 Or Sec.Type = 3 Or Sec.IsCustom Or Sec.Type = 10 Then
                Select Case Sec.WebIsCompact
                    Case 0
                        TextToAdd = "Web: compact "
                    Case 1
                        TextToAdd = "Web: noncompact "
                    Case 2
                        TextToAdd = "Web: slender "
                End Select
                TextToAdd1 = TextToAdd1 + TextToAdd + "; "
                Select Case Sec.WebIsCompactB
                    Case 0
                        TextToAdd = "Web (flexure): compact "
                    Case 1
                        TextToAdd = "Web (flexure): noncompact "
                    Case 2
                        TextToAdd = "Web (flexure): slender "
                End Select
                TextToAdd1 = TextToAdd1 + TextToAdd + "; "
                Select Case Sec.FlangeIsCompact
                    Case 0
                        TextToAdd = "Flange: compact "
                    Case 1
                        TextToAdd = "Flange: noncompact "
                    Case 2
                        TextToAdd = "Flange: slender "
                End Select
                TextToAdd1 = TextToAdd1 + TextToAdd + "; "
                Select Case Sec.FlangeIsCompactB
                    Case 0
                        TextToAdd = "Flange (flexure): compact "
                    Case 1
                        TextToAdd = "Flange (flexure): noncompact "
                    Case 2
                        TextToAdd = "Flange (flexure): slender "
                End Select
                TextToAdd1 = TextToAdd1 + TextToAdd + "; "
            End If
            ' Tubular sections report a single wall class, read from the web flag.
            If Sec.Type = 1 Then
                Select Case Sec.WebIsCompact
                    Case 0
                        TextToAdd = "Wall: compact "
                    Case 1
                        TextToAdd = "Wall: noncompact "
                    Case 2
                        TextToAdd = "Wall: slender "
                End Select
                TextToAdd1 = TextToAdd1 + TextToAdd + "; "
            End If
            ' The text uses Abs(fa), so the sign survives only in the compression or tension
            ' label.
            If fa >= BinaryResources.GetDouble(8) Then
                TextToAdd1 = TextToAdd1 + "fa (compression) = " + CStr(Round(Abs(fa), 2)) + " t/cm²; "
            Else
                TextToAdd1 = TextToAdd1 + "fa (tension) = " + CStr(Round(Abs(fa), 2)) + " t/cm²; "
            End If
            TextToAdd1 = TextToAdd1 + "fbyy = " + CStr(Round(Abs(fbyy), 2)) + " t/cm²; "
            TextToAdd1 = TextToAdd1 + "fbzz = " + CStr(Round(Abs(fbzz), 2)) + " t/cm²; "
            If fa >= BinaryResources.GetDouble(8) Then
                ' The compression function returns a stress, which is kept in Results.ShearDemand
                ' and multiplied by Sec.A to give the force Pa. VALUE now holds its formula label.
                Results.ShearDemand = Fu_Comp_LRFD_13(Sec, Results, Fy, fa, VALUE, RecordText)
                Results.Pa = Results.ShearDemand * Sec.A
                TextToAdd1 = TextToAdd1 + "Pc = " + CStr(Round(Results.Pa, 2)) + " t, Formula: " + VALUE + "; "
                RecordText.Add("     " + GeometryHelpers.ConfigTextTwo + ": Pc = " + CStr(Round(Results.Pa, 2)) + " t.")
            Else
                ' Fu_Tens_LRFD_13 returns Object, so CDbl converts it. Here Pa becomes section Fy
                ' times GetDouble(247) times the area.
                Results.ShearDemand = CDbl(Fu_Tens_LRFD_13(Sec, RecordText))
                Results.Pa = Results.ShearDemand * Sec.A
                TextToAdd1 = TextToAdd1 + "Pt = " + CStr(Round(Results.Pa, 2)) + " t; "
            End If
            ' Results.SlendernessRatio holds Mnx only until LimitValue overwrites it after the
            ' interaction check.
            Results.SlendernessRatio = MuX_LRFD_13(Sec, Results, Fy, VALUE, RecordText)
            TextToAdd1 = TextToAdd1 + "Mnx = " + CStr(Round(Results.SlendernessRatio, 2)) + " t.m, Formula: " + VALUE + "; "
            Results.TorsionalDemand = MinorAxisFlexuralStrength(Sec, Results, Fy, VALUE, RecordText)
            TextToAdd1 = TextToAdd1 + "Mny = " + CStr(Round(Results.TorsionalDemand, 2)) + " t.m, Formula: " + VALUE + "; "
            ' The interaction check gets the same summed absolute moments used for the stresses,
            ' but unscaled. Its result is rounded to three decimals.
            Results.StressCheck = Round(Check_SteelBeam_LRFD_13(Sec, Results, Fy, VALUE, Force.AxialForce, Abs(Force.MomentX) + Abs(Force.Offset), Abs(Force.MomentY) + Abs(Force.Spacing), RecordText, LimitValue), 3)
            Results.SlendernessRatio = LimitValue
            ' Only a ratio strictly above GetDouble(9) is marked as failing; a ratio equal to it
            ' passes.
            If Results.StressCheck > BinaryResources.GetDouble(9) Then
                TextToAdd = "> 1 Not OK"
            Else
                TextToAdd = "< 1 OK"
            End If
            TextToAdd1 = TextToAdd1 + "Stress ratio = " + CStr(Results.StressCheck) + " " + TextToAdd + " - " + VALUE + "; "
            MaterialName = TextToAdd1
        End Sub
    End Class
End Module
