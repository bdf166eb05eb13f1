Imports Microsoft.Office.Interop
Imports System.Data
Imports System.Data.OleDb
Imports DevExpress.XtraReports.UI
Imports System.Math
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.TrackBar
Imports Microsoft.VisualBasic.Devices

Partial Module SteelDesignChecks


    Partial Public Class BeamChecker


        ''' <summary>
        ''' Runs the full beam check. It computes the axial and bending stresses and reports the
        ''' section class. It then fills StressRatio with the axial capacity (Pa, ShearDemand) and
        ''' the moment capacities (SlendernessRatio, TorsionalDemand). Finally it calls
        ''' Check_SteelBeam_AISC_360_16 for the stress ratio. The report is built up in sResult,
        ''' with ' as the separator, and is copied to sFormula at the end. gc.Formulas collects
        ''' formatted formula lines along the way.
        ''' </summary>
        Public Sub AISC_360_22_BeamCheck(ByRef prSection As SteelBeamXml.SteelBeamSection, ByRef plShell As SteelCodes.SteelCode, ByRef ARM As BeamLoadFunctions.BeamLoad, ByRef StressRatio As SteelBeamXml.BeamCheckData, ByRef sFormula As String, ByRef gc As FormulaFormatting.FractionBuilder, ByRef exCLS As ProjectInfoHelper.ProjectInfo2)
            Dim sResult As String
            Dim sStep As String
            ' sPr keeps its sign. Its comparisons with GetDouble(8) below choose both the
            ' interaction text and whether the compression or the tension capacity path runs.
            Dim sPr As Double = ARM.AxialForce / prSection.A
            ' The X demand is |MomentX| + |Offset|, and the same sum is passed as the X moment to
            ' the stress check below. The Y side uses |MomentY| + |Spacing|. Changing one of these
            ' sums without the other would make the report disagree with the check.
            Dim fbx As Double = (Abs(ARM.MomentX) + Abs(ARM.Offset)) * BinaryResources.GetDouble(95) / prSection.Sxx
            Dim fby As Double = (Abs(ARM.MomentY) + Abs(ARM.Spacing)) * BinaryResources.GetDouble(95) / prSection.Syy
            gc.Formulas.Add(TextDecoder.Decode("", 61127) & "Pr=" & Round(ARM.AxialForce, exCLS.Style) & TextDecoder.Decode("", 63590) & Round(prSection.A, exCLS.Precision) & " = " & Round(sPr, exCLS.Style) & exCLS.Material & TextDecoder.Decode("", 63590) & exCLS.Texture & TextDecoder.Decode("", 62415))
            gc.Formulas.Add(TextDecoder.Decode("", 61127) & "fbx=" & Round(Abs(ARM.MomentX), exCLS.Flags) & "+" & Round(Abs(ARM.Offset), exCLS.Flags) & TextDecoder.Decode("", 59586) & Round(prSection.Sxx, exCLS.Decimals) & exCLS.Pattern & " = " & Round(fbx, exCLS.Style) & exCLS.Material & TextDecoder.Decode("", 63590) & exCLS.Texture & TextDecoder.Decode("", 62415))
            gc.Formulas.Add(TextDecoder.Decode("", 61127) & "fby=" & Round(Abs(ARM.MomentY), exCLS.Flags) & "+" & Round(Abs(ARM.Spacing), exCLS.Flags) & TextDecoder.Decode("", 59586) & Round(prSection.Syy, exCLS.Decimals) & exCLS.Pattern & " = " & Round(fby, exCLS.Style) & exCLS.Material & TextDecoder.Decode("", 63590) & exCLS.Texture & TextDecoder.Decode("", 62415))

            Dim shape As String
            shape = TextDecoder.Decode("", 59936) & prSection.DES & " ' "
            ' Each type test is independent, so more than one label can be appended when the tests
            ' overlap.
            If prSection.Type = 0 Then
                shape &= "Rolled-IPE, "
            End If
            If prSection.Type = BinaryResources.GetInt(0) Then
                shape &= "Rolled-H, "
            End If
            If prSection.Type = BinaryResources.GetInt(3) Then
                shape &= "Welded-BI,"
            End If
            If prSection.IsCustom = True Then
                shape = shape & " Custom"
            End If
            gc.Formulas.Add(TextDecoder.Decode("", 61127) & shape & TextDecoder.Decode("", 62415))
            ' sResult starts as Nothing, and & treats it as an empty string.
            shape = shape & prSection.Section & " ' "
            sResult = sResult & shape & " ' "
            ' Offset is rounded to GetInt(3) digits. Spacing uses Round with no digit count, which
            ' rounds to a whole number and sends halves to the even neighbour.
            shape = TextDecoder.Decode("", 63228) & Round(ARM.Offset, BinaryResources.GetInt(3)) & "x" & Round(ARM.Spacing) & TextDecoder.Decode("", 58214)
            gc.Formulas.Add(TextDecoder.Decode("", 61127) & shape & TextDecoder.Decode("", 62415))
            sResult &= shape & " ' "
            shape = Check_KLR(prSection, ARM, StressRatio)
            sResult &= shape
            ' The Select Case blocks below read the same four compactness fields that are passed
            ' to this call.
            AISC_36_16_IsCompact(prSection, prSection.WebIsCompact, prSection.WebIsCompactB, prSection.FlangeIsCompact, prSection.FlangeIsCompactB, gc.Formulas, -1)
            If prSection.Type = BinaryResources.GetInt(1) Or prSection.Type = BinaryResources.GetInt(2) Or prSection.IsCustom = True Then

                ' Only the values 0, 1 and 2 set a label. Any other value leaves shape as it was,
                ' so the Check_KLR text would be appended a second time.
                Select Case prSection.WebIsCompact
                    Case 0 : shape = " Web: Compact "
                    Case 1 : shape = " Web: NonCompact "
                    Case 2 : shape = " Web: Slender "

                End Select
                sResult = sResult & shape & " ' "

                Select Case prSection.WebIsCompactB
                    Case 0 : shape = " WebDiaph: Compact "
                    Case 1 : shape = " WebDiaph: NonCompact "
                    Case 2 : shape = " WebDiaph: Slender "

                End Select
                sResult = sResult & shape & " ' "

                Select Case prSection.FlangeIsCompact
                    Case 0 : shape = " Flange: Compact "
                    Case 1 : shape = " Flange: NonCompact "
                    Case 2 : shape = " Flange: Slender "

                End Select
                sResult = sResult & shape & " ' "

                Select Case prSection.FlangeIsCompactB
                    Case 0 : shape = " FlangeDiaph: Compact "
                    Case 1 : shape = " FlangeDiaph: NonCompact "
                    Case 2 : shape = " FlangeDiaph Slender "

                End Select
                sResult = sResult & shape & " ' "
            End If
            If prSection.Type = BinaryResources.GetInt(0) Then
                Select Case prSection.WebIsCompact
                    Case 0 : shape = TextDecoder.Decode("", 61164)
                    Case 1 : shape = TextDecoder.Decode("", 58473)
                    Case 2 : shape = TextDecoder.Decode("", 62362)
                End Select
                sResult = sResult & shape & " ' "
            End If

            ' Only the magnitude of sPr is shown, rounded to GetInt(3) digits. Its sign only
            ' chooses the formula text.
            If sPr >= BinaryResources.GetDouble(8) Then
                sResult &= "AS=Pr/Pc +(8/9)(fbx/F̂bx + fby/F̂by)=" & Round(Abs(sPr), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58005)
            Else
                sResult &= "AS=Pr/2Pc +(fbx/F̂bx + fby/F̂by)=" & Round(Abs(sPr), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58005)
            End If
            sResult &= " +" & Round(Abs(fbx), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58005)
            sResult &= TextDecoder.Decode("", 62157) & Round(Abs(fby), BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58005)

            '<<<<<<<<<<<<<<<<<<<<<<<--compute Pnt,Pnc --->>
            If sPr >= BinaryResources.GetDouble(8) Then
                ' Both paths leave ShearDemand equal to Pa divided by A. The non-composite path
                ' computes the stress first, and the composite path computes Pa first.
                If prSection.IsComposite = False Then
                    StressRatio.ShearDemand = Fu_Comp_AISC_360_22(prSection, StressRatio, plShell, sStep, gc)
                    StressRatio.Pa = StressRatio.ShearDemand * prSection.A
                Else
                    StressRatio.Pa = AISC_360_22_Pe_Composite(prSection, StressRatio, exCLS, gc, plShell, prSection.WebIsCompact)
                    StressRatio.ShearDemand = StressRatio.Pa / prSection.A
                End If
                sResult = sResult & TextDecoder.Decode("", 59406) & Round(StressRatio.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61196) & sStep & " ' "
                gc.Formulas.Add(TextDecoder.Decode("", 61127) & GeometryHelpers.ConfigTextTwo & TextDecoder.Decode("", 57778) & Round(StressRatio.Pa, BinaryResources.GetInt(3)) & " Compression")
            Else
                StressRatio.ShearDemand = CDbl(Fu_Tens_AISC_360_10(prSection, gc.Formulas, plShell))
                StressRatio.Pa = StressRatio.ShearDemand * prSection.A
                sResult = sResult & "fPnt=" & Round(StressRatio.Pa, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 58004)
            End If
            ' A seismic composite section gets its capacities from AISC_360_Mnuxx_CompositeFilled,
            ' and in that case no moment text is added to sResult.
            If prSection.IsComposite = False Then
                StressRatio.SlendernessRatio = MuX_AISC_360_22(prSection, StressRatio, plShell, sStep, gc)
                sResult = sResult & TextDecoder.Decode("", 59062) & Round(StressRatio.SlendernessRatio, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62077) & sStep & " ' "
                StressRatio.TorsionalDemand = MuY_AISC_360_22(prSection, StressRatio, plShell, sStep, gc)
                sResult = sResult & TextDecoder.Decode("", 60908) & Round(StressRatio.TorsionalDemand, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62077) & sStep & " ' "
            Else
                If prSection.IsSeismic = True Then
                    StressRatio.SlendernessRatio = AISC_360_Mnuxx_CompositeFilled(prSection, prSection.FlangeIsCompactB, exCLS, gc, plShell)
                    StressRatio.TorsionalDemand = AISC_360_Mnuxx_CompositeFilled(prSection, prSection.WebIsCompactB, exCLS, gc, plShell)
                Else
                    StressRatio.SlendernessRatio = MuX_AISC_360_22(prSection, StressRatio, plShell, sStep, gc)
                    sResult = sResult & TextDecoder.Decode("", 59062) & Round(StressRatio.SlendernessRatio, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62077) & sStep & " ' "
                    StressRatio.TorsionalDemand = MuY_AISC_360_22(prSection, StressRatio, plShell, sStep, gc)
                    sResult = sResult & TextDecoder.Decode("", 60908) & Round(StressRatio.TorsionalDemand, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 62077) & sStep & " ' "
                End If

            End If

            '---<<<<compute Pnc, Pnt>>>>'
            '<<<<<<<<<<<<<<<<<<<<<<<Check Beam >>>>>>>>>>>>>>>>>>>>>>>>>>>>>

            Dim Gamma As Double
            ' Receives StressRatio while SlendernessRatio still holds the strong-axis capacity.
            ' The result is rounded to GetInt(2) digits, and Gamma is filled.
            StressRatio.StressCheck = Round(Check_SteelBeam_AISC_360_16(prSection, StressRatio, plShell, sStep, ARM.AxialForce, Abs(ARM.MomentX) + Abs(ARM.Offset), Abs(ARM.MomentY) + Abs(ARM.Spacing), gc, Gamma), BinaryResources.GetInt(2))
            ' From here on SlendernessRatio holds Gamma instead of the moment capacity.
            StressRatio.SlendernessRatio = Gamma
            '<<<<<<<<<<<<<<<<<<<<<<-----output ------------------>>>>>>>>>>>>>>>>>>
            If StressRatio.StressCheck > BinaryResources.GetDouble(9) Then
                shape = " Not Good"
            Else
                shape = " OK"
            End If

            sResult = sResult & " (Check=" & StressRatio.StressCheck & TextDecoder.Decode("", 58690) & shape & " :" & sStep & " ' "
            sFormula = sResult
        End Sub

    End Class

End Module
