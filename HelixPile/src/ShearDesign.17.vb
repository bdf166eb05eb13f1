Partial Module ShearDesign

    Partial Public Class ShearCalculator

        ''' <summary>
        ''' These slot numbers are public constants of the class and play no part in the routine
        ''' below.
        ''' </summary>
        Public Const SlotIndex14 As Integer = 14
        Public Const SlotIndex24 As Integer = 24
        Public Const SlotIndex25 As Integer = 25
        Public Const SlotIndex26 As Integer = 26
        Public Const SlotIndex27 As Integer = 27
        Public Const SlotIndex28 As Integer = 28

        ''' <summary>
        ''' Appends the input-data section for one column to builder.Formulas, strictly in the order
        ''' the Add calls run. kt comes from Return_kt once and is reused in both the printed kt
        ''' line and the Fcd step. useNodes picks between two layouts: False gives a full header
        ''' with design-code parameters and a closing line, and True replaces that header with the
        ''' two node concrete grade names.
        ''' </summary>
        Public Sub Create_input_data_string_for_Single_Column(ByRef element As SectionXmlHelper.ConcreteElement, ByRef info As ProjectInfoHelper.ProjectInfo2, ByRef useNodes As Boolean, ByRef builder As FormulaFormatting.FractionBuilder, ByRef code As ConcreteCodeDefaults.ConcreteCode)
            Dim kt As Double = Return_kt(info, code)

            ' The whole parameter header is written only when node grades are not being shown.
            If Not useNodes Then
                ' These three opening lines appear only when IsActive is False, so the active and
                ' inactive reports differ in how they begin.
                If Not IsActive Then
                    builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2824)) & "")
                    builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2825)) & "")
                    builder.Formulas.Add("")
                End If
                builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2884)) & "")
                builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2827)) & BarSize & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2828)) & BarSpacing & "")

                ' The EC2 and ACI tests are two separate Ifs rather than an ElseIf. A code that
                ' reports both prints both blocks, and a code that reports neither prints no
                ' material factors.
                If code.IsEC2() Then
                    builder.Formulas.Add("" & CStr(code.gConc) & "")
                    builder.Formulas.Add("" & CStr(code.gSteel) & "")
                    builder.Formulas.Add("" & CStr(code.TensionStrength) & "")
                End If

                If code.IsACI() Then
                    ' ACI allowable values are rounded to the number of decimals returned by
                    ' BinaryResources.GetInt(2). Add_SimpleEqual is given the label, the value
                    ' text and two empty strings.
                    builder.Add_SimpleEqual("" & GeometryHelpers.ConfigTextTwo, "", CStr(Math.Round(code.AllowBending, BinaryResources.GetInt(2))), "")
                    builder.Add_SimpleEqual("" & GeometryHelpers.ConfigTextTwo, "", CStr(Math.Round(code.AllowCompression, BinaryResources.GetInt(2))), "")
                    builder.Add_SimpleEqual("" & GeometryHelpers.ConfigTextTwo, "", CStr(Math.Round(code.AllowFlexureSteel, BinaryResources.GetInt(2))), "")
                    builder.Add_SimpleEqual("" & GeometryHelpers.ConfigTextTwo, "", CStr(Math.Round(code.AllowShear, BinaryResources.GetInt(2))), "")
                    builder.Add_SimpleEqual("" & GeometryHelpers.ConfigTextTwelve, "", "", "")
                End If

                builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2829)) & CStr(kt) & "")
                builder.Formulas.Add("" & CStr(code.MaxStrain) & "")
                builder.Formulas.Add("")
                builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2830)) & "")
            End If

            If useNodes Then
                ' Node_index1 and Node_index2 index SectionModule.ConcreteGrades directly, so both
                ' must fall inside that collection or this line throws.
                builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2885)) & SectionModule.ConcreteGrades(element.Node_index1).Name & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2886)) & SectionModule.ConcreteGrades(element.Node_index2).Name & "")
            End If

            builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2887)) & "" & CStr(element.Length) & "" & info.Panel & "")

            ' Only the first concrete section decides the dimension line. Type 0 prints
            ' FlangeWidth then Height, and the GetInt(15) type prints Height alone. Any other type
            ' adds no dimension line at all.
            Select Case element.ConcreteSections(BinaryResources.GetInt(1)).Type
                Case 0
                    builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2888)) & "" & CStr(element.ConcreteSections(BinaryResources.GetInt(1)).FlangeWidth) & "" & info.Panel & "" & CStr(element.ConcreteSections(BinaryResources.GetInt(1)).Height) & "" & info.Panel & "")
                Case BinaryResources.GetInt(15)
                    builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2889)) & "" & CStr(element.ConcreteSections(BinaryResources.GetInt(1)).Height) & "" & info.Panel & "")
            End Select

            builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2890)) & "")
            ' This line and the next read TopLoads(GetInt(0)) and TopLoads(GetInt(1)), so the
            ' element must hold both load entries. Moment values are followed by info.Packaging,
            ' and the other force values by info.Material.
            builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2891)) & "" & CStr(element.TopLoads(BinaryResources.GetInt(0)).Myy) & "" & info.Packaging & "" & CStr(element.TopLoads(BinaryResources.GetInt(0)).Mxx) & "" & info.Packaging & "" & CStr(element.TopLoads(BinaryResources.GetInt(0)).c) & "" & info.Material & "" & CStr(element.TopLoads(BinaryResources.GetInt(0)).odj) & "" & info.Material & "" & CStr(element.TopLoads(BinaryResources.GetInt(0)).N) & "" & info.Material & "")
            builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2892)) & "" & CStr(element.TopLoads(BinaryResources.GetInt(1)).Myy) & "" & info.Packaging & "" & CStr(element.TopLoads(BinaryResources.GetInt(1)).Mxx) & "" & info.Packaging & "" & CStr(element.TopLoads(BinaryResources.GetInt(1)).c) & "" & info.Material & "" & CStr(element.TopLoads(BinaryResources.GetInt(1)).odj) & "" & info.Material & "" & CStr(element.TopLoads(BinaryResources.GetInt(1)).N) & "" & info.Material & "")

            If code.IsEC2() Then
                builder.Formulas.Add("" & CStr(element.ConcreteSections(BinaryResources.GetInt(1)).ConcreteStrength) & "")
                ' Return_Fcd_with_string and Return_Fyd_with_string are called as statements, so
                ' any value they return is discarded. Here they only add their lines to builder,
                ' each placed right after the strength it relates to.
                Return_Fcd_with_string(element, BinaryResources.GetInt(1), code.gConc, code.TensionStrength, kt, builder)
                builder.Formulas.Add("" & CStr(element.ConcreteSections(BinaryResources.GetInt(1)).SteelYieldStrength) & "")
                Return_Fyd_with_string(code, element, BinaryResources.GetInt(1), code.gSteel, builder, info)
            End If

            If code.IsACI() Then
                ' For ACI, strengths are rounded to info.Style decimals and info.Solvent is passed
                ' as the last argument of each row.
                builder.Add_SimpleEqual("", "", CStr(Math.Round(element.ConcreteSections(BinaryResources.GetInt(1)).ConcreteStrength, info.Style)), info.Solvent)
                builder.Add_SimpleEqual("", "", CStr(Math.Round(element.ConcreteSections(BinaryResources.GetInt(1)).SteelYieldStrength, info.Style)), info.Solvent)
            End If

            builder.Formulas.Add("")

            ' The closing line mirrors the header condition, so node-mode output gets neither the
            ' header nor this footer.
            If Not useNodes Then
                builder.Formulas.Add("" & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2843)) & "")
            End If
        End Sub

    End Class

End Module
