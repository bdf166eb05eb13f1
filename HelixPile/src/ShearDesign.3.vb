Partial Module ShearDesign


    Partial Public Class ShearCalculator

        ''' <summary>
        ''' Computes a nominal minimum area as the GetDouble(1863) factor times the width from
        ''' Return_b times the depth from Return_D, rounded to GetInt(2) decimals. The ByRef text b
        ''' gets a suffix and is then rebuilt around the result and c.Texture, so the caller sees
        ''' the extended text.
        ''' </summary>
        Public Function Return_As_min_nom(ByRef a As SectionModule.ConcreteSection, ByRef b As String, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As FormulaFormatting.FractionBuilder, ByRef e As Boolean) As Double


            Dim result, x, height As Double

            x = Return_b(a, e)
            height = Return_D(a)

            result = BinaryResources.GetDouble(1863) * x * height

            result = Math.Round(result, BinaryResources.GetInt(2))

            b = b & TextDecoder.Decode("", 60720)

            ' The slots are filled through GetInt indices, but String.Concat joins them in array
            ' order. The text order therefore follows the index values, not the order of these
            ' lines. Slots that are never assigned stay Nothing and add no text.
            Dim parts(BinaryResources.GetInt(IndexSeventeen) - 1) As String
            parts(BinaryResources.GetInt(1)) = b
            parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 60446)
            parts(BinaryResources.GetInt(3)) = CStr(result)
            parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 61399)
            parts(BinaryResources.GetInt(IndexFifteen)) = c.Texture
            parts(BinaryResources.GetInt(IndexSixteen)) = TextDecoder.Decode("", 62511)
            b = String.Concat(parts)

            ' Report lines are added only when IsActive is set; the returned value does not depend
            ' on it.
            If IsActive Then

                d.Formulas.Add(TextDecoder.Decode("", 63509) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2821)) & TextDecoder.Decode("", 63298))
                d.Formulas.Add(TextDecoder.Decode("", 61891) & CStr(result) & TextDecoder.Decode("", 58447))

            End If

            Return result


        End Function
        ''' <summary>
        ''' Returns the larger of the nominal and calculated minimum areas, rounded to c.Precision.
        ''' Return_As_min_nom runs first and already extends b, so Return_As_min_calc receives that
        ''' extended text and this method appends to it again. For example, a nominal 2.4 and a
        ''' calculated 3.1 give 3.1.
        ''' </summary>
        Public Function EC2_Return_As_min(ByRef a As SectionModule.ConcreteSection, ByRef b As String, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As FormulaFormatting.FractionBuilder, ByRef e As Boolean) As Double

            Dim result, y As Double

            y = Return_As_min_nom(a, b, c, d, e)

            result = Math.Max(Return_As_min_calc(a, b, c, d, e), y)

            result = Math.Round(result, c.Precision)


            b = b & TextDecoder.Decode("", 63536)

            Dim parts(BinaryResources.GetInt(IndexSeventeen) - 1) As String
            parts(BinaryResources.GetInt(1)) = b
            parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62303)
            parts(BinaryResources.GetInt(3)) = CStr(result)
            parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 59942)
            parts(BinaryResources.GetInt(IndexFifteen)) = c.Texture
            parts(BinaryResources.GetInt(IndexSixteen)) = TextDecoder.Decode("", 61853)
            b = String.Concat(parts)

            If IsActive Then

                d.Formulas.Add(TextDecoder.Decode("", 59522) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2822)) & TextDecoder.Decode("", 60967))
                d.Formulas.Add(TextDecoder.Decode("", 58594) & CStr(result) & TextDecoder.Decode("", 61002))

            End If

            Return result
        End Function
        ''' <summary>
        ''' Follows the same pattern as the nominal minimum, using the GetDouble(1043) factor
        ''' instead.
        ''' </summary>
        Public Function EC2_Return_As_max(ByRef a As SectionModule.ConcreteSection, ByRef b As String, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As FormulaFormatting.FractionBuilder, ByRef e As Boolean) As Double
            'EN 1992-1-1:2004      9.2.1.1(3)

            Dim result, x, height As Double

            x = Return_b(a, e)
            height = Return_D(a)

            result = BinaryResources.GetDouble(1043) * x * height

            result = Math.Round(result, BinaryResources.GetInt(2))


            b = b & TextDecoder.Decode("", 57835)

            Dim parts(BinaryResources.GetInt(IndexSeventeen) - 1) As String
            parts(BinaryResources.GetInt(1)) = b
            parts(BinaryResources.GetInt(0)) = TextDecoder.Decode("", 62062)
            parts(BinaryResources.GetInt(3)) = CStr(result)
            parts(BinaryResources.GetInt(2)) = TextDecoder.Decode("", 63288)
            parts(BinaryResources.GetInt(IndexFifteen)) = c.Texture
            parts(BinaryResources.GetInt(IndexSixteen)) = TextDecoder.Decode("", 59089)
            b = String.Concat(parts)

            If IsActive Then

                d.Formulas.Add(TextDecoder.Decode("", 59159) & ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(2823)) & TextDecoder.Decode("", 61645))

                ' The second report line is assembled like b, but with c.Finish in place of
                ' c.Texture.
                Dim reportParts(BinaryResources.GetInt(IndexSixteen) - 1) As String
                reportParts(BinaryResources.GetInt(1)) = TextDecoder.Decode("", 60679)
                reportParts(BinaryResources.GetInt(0)) = CStr(result)
                reportParts(BinaryResources.GetInt(3)) = TextDecoder.Decode("", 63288)
                reportParts(BinaryResources.GetInt(2)) = c.Finish
                reportParts(BinaryResources.GetInt(IndexFifteen)) = TextDecoder.Decode("", 61875)
                d.Formulas.Add(String.Concat(reportParts))

            End If

            Return result


        End Function
        Public Function EC2_Return_As_minSlab(ByRef a As SectionModule.ConcreteSection, ByRef b As String, ByRef c As ProjectInfoHelper.ProjectInfo2, ByRef d As FormulaFormatting.FractionBuilder, ByRef e As Boolean) As Double
            ' The slab minimum is the ratio from Return_pmin_slab times the full section area. b
            ' is passed on without further text being added here.
            Return Return_pmin_slab(a, b, c, d) * a.Area

        End Function


    End Class


End Module
