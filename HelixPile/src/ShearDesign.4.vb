Partial Module ShearDesign
    Partial Public Class ShearCalculator
        ''' <summary>
        ''' Appends the input-data block of a single-beam report to report.Formulas as HTML table
        ''' cells, each 65 wide. bl_U9 chooses the content. When it is False, the block gets
        ''' material factors, bar size and spacing, and kt. When it is True, the block instead names
        ''' the two concrete grades. After that, both cases add the same geometry, load and
        ''' material-strength cells. Only the False case adds the closing caption.
        ''' </summary>
        Sub Create_input_data_string_for_Single_beam(ByRef ss As SectionXmlHelper.ConcreteElement, ByRef loadscale As ProjectInfoHelper.ProjectInfo2, ByRef bl_U9 As Boolean, ByRef report As FormulaFormatting.FractionBuilder, ByRef cd As ConcreteCodeDefaults.ConcreteCode)
            ' kt is computed once up front because it is used twice: it is printed in the header
            ' cell, and it is passed to Return_Fcd_with_string for the EC2 design concrete
            ' strength.
            Dim kt As Double = Return_kt(loadscale, cd)
            If bl_U9 = False Then
                ' IsActive is a member of this calculator, not a parameter. When it is False, two
                ' extra caption cells and a row close are written ahead of the common header
                ' cells.
                If IsActive = False Then
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2824) & "</td>")
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2825) & "</td>")
                    report.Formulas.Add("</tr>")
                End If
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2826) & "</td>")
                ' Bar size and spacing come from the calculator's own BarSize and BarSpacing. They
                ' are concatenated between two configuration captions without rounding.
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2827) & Me.BarSize & ReportModule.SelectConfigTextByIndex(2828) & Me.BarSpacing & "</td>")
                ' The EC2 and ACI checks are separate Ifs, not Else branches. A code object
                ' reporting both gets both sets of rows, and one reporting neither gets only the
                ' common cells.
                If cd.IsEC2() Then
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & "ÕCònc = " & cd.gConc & "</td>")
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & "ÕAtens = " & cd.gSteel & "</td>")
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & "ëe = " & cd.TensionStrength & "</td>")
                End If
                If cd.IsACI() Then
                    ' Each ACI allowable stress is rounded to two decimals and labelled with the
                    ' fixed unit text ton/m2, not with the project's unit strings.
                    report.Add_SimpleEqual("Fb = âb*" & GeometryHelpers.ConfigTextTwo, "Fb", CStr(Math.Round(cd.AllowBending, 2)), "ton/m2")
                    report.Add_SimpleEqual("Fc = ïc*" & GeometryHelpers.ConfigTextTwo, "Fc", CStr(Math.Round(cd.AllowCompression, 2)), "ton/m2")
                    report.Add_SimpleEqual("Fd = ïd*" & GeometryHelpers.ConfigTextTwo, "Fd", CStr(Math.Round(cd.AllowFlexureSteel, 2)), "ton/m2")
                    report.Add_SimpleEqual("Fvh = ïv*" & GeometryHelpers.ConfigTextTwo, "Fvh", CStr(Math.Round(cd.AllowShear, 2)), "ton/m2")
                    report.Add_SimpleEqual("l = " & GeometryHelpers.ConfigTextTwelve, "l", "L", "ton/m2")
                End If
                ' kt is joined with VB's default Double-to-string conversion, so it appears
                ' unrounded.
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2829) & kt & "</td>")
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & "ëb = " & cd.MaxStrain & "</td>")
                report.Formulas.Add("</tr>")
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2830) & "</td>")
            End If
            ' This is a separate If on the opposite value, so exactly one of the two grade or
            ' header blocks runs for a given bl_U9.
            If bl_U9 = True Then
                ' Node_index1 and Node_index2 index SectionModule.ConcreteGrades directly, so both
                ' must be valid positions in that collection.
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2831) & SectionModule.ConcreteGrades(ss.Node_index1).Name & ReportModule.SelectConfigTextByIndex(2832) & SectionModule.ConcreteGrades(ss.Node_index2).Name & "</td>")
            End If
            ' Every dimension in the block carries "¶n" followed by loadscale.Panel as its unit
            ' suffix.
            report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2833) & " = " & ss.Length & "¶n" & loadscale.Panel & "</td>")
            ' Only ConcreteSections(1) is described. Section types 0, 1, 2, 3 and 6 each write one
            ' geometry cell, and any other type writes none. Type 0 prints flange width and
            ' height. The other listed types add web thickness and use a type-specific caption.
            Select Case ss.ConcreteSections(1).Type
                Case 0
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & "b<sub>f</sub>" & " = " & ss.ConcreteSections(1).FlangeWidth & "¶n" & loadscale.Panel & "h" & " = " & ss.ConcreteSections(1).Height & "¶n" & loadscale.Panel & "</td>")
                    ' This second type-0 cell repeats the same flange width and height, this time
                    ' under configuration caption 2834.
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2834) & " = " & ss.ConcreteSections(1).FlangeWidth & "¶n" & loadscale.Panel & "h" & " = " & ss.ConcreteSections(1).Height & "¶n" & loadscale.Panel & "</td>")
                Case 1
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2835) & " = " & ss.ConcreteSections(1).FlangeWidth & "¶n" & loadscale.Panel & "t<sub>w</sub>" & " = " & ss.ConcreteSections(1).WebThickness & "¶n" & loadscale.Panel & "h" & " = " & ss.ConcreteSections(1).Height & "¶n" & loadscale.Panel & "</td>")
                Case 2
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2836) & " = " & ss.ConcreteSections(1).FlangeWidth & "¶n" & loadscale.Panel & "t<sub>w</sub>" & " = " & ss.ConcreteSections(1).WebThickness & "¶n" & loadscale.Panel & "h" & " = " & ss.ConcreteSections(1).Height & "¶n" & loadscale.Panel & "</td>")
                Case 3
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2837) & " = " & ss.ConcreteSections(1).FlangeWidth & "¶n" & loadscale.Panel & "t<sub>w</sub>" & " = " & ss.ConcreteSections(1).WebThickness & "¶n" & loadscale.Panel & "h" & " = " & ss.ConcreteSections(1).Height & "¶n" & loadscale.Panel & "</td>")
                Case 6
                    report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2838) & " = " & ss.ConcreteSections(1).FlangeWidth & "¶n" & loadscale.Panel & "t<sub>w</sub>" & " = " & ss.ConcreteSections(1).WebThickness & "¶n" & loadscale.Panel & "h" & " = " & ss.ConcreteSections(1).Height & "¶n" & loadscale.Panel & "</td>")
            End Select
            report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2839) & "</td>")
            ' The three load rows read TopLoads and BottomLoads at indices 1, 0 and 3. Rows 1 and
            ' 3 pair a moment (Packaging unit) with a BottomLoads c value (Material unit). Row 0
            ' shows only its moment.
            report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2840) & " = " & ss.TopLoads(1).Mxx & "¶n" & loadscale.Packaging & "±l<sub>b</sub>" & " = " & ss.BottomLoads(1).c & "¶n" & loadscale.Material & "</td>")
            report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2841) & " = " & ss.TopLoads(0).Mxx & "¶n" & loadscale.Packaging & "</td>")
            report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2842) & " = " & ss.TopLoads(3).Mxx & "¶n" & loadscale.Packaging & "±l<sub>b</sub>" & " = " & ss.BottomLoads(3).c & "¶n" & loadscale.Material & "</td>")
            If cd.IsEC2() Then
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & "Õc = " & ss.ConcreteSections(1).ConcreteStrength & "¶n" & loadscale.Solvent & "</td>")
                ' Both helpers receive section index 1 and the code's partial factors, and write
                ' their own derivation lines into report. The Fcd helper is the only one given kt.
                Return_Fcd_with_string(ss, 1, cd.gConc, cd.AuxStrength, kt, report)

                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & "Õag = " & ss.ConcreteSections(1).SteelYieldStrength & "¶n" & loadscale.Solvent & "</td>")
                Return_Fyd_with_string(cd, ss, 1, cd.gSteel, report, loadscale)
                ' Closes the EC2 strength row. The ACI branch below adds its lines through
                ' Add_SimpleEqual instead.
                report.Formulas.Add("</tr>")
            End If
            If cd.IsACI() Then
                ' ACI strengths are rounded to loadscale.Style decimals and take loadscale.Solvent
                ' as their unit.
                report.Add_SimpleEqual("fc' = ", "l", CStr(Math.Round(ss.ConcreteSections(1).ConcreteStrength, loadscale.Style)), loadscale.Solvent)
                report.Add_SimpleEqual("fc' = ", "Fy", CStr(Math.Round(ss.ConcreteSections(1).SteelYieldStrength, loadscale.Style)), loadscale.Solvent)
            End If
            ' The closing caption belongs only to the full (bl_U9 = False) layout.
            If bl_U9 = False Then
                report.Formulas.Add("<td width = " & Chr(34) & "65" & Chr(34) & ">" & ReportModule.SelectConfigTextByIndex(2843) & "</td>")
            End If
        End Sub
    End Class
End Module
