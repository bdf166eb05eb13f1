Partial Friend Module SteelDesignChecks
    Partial Public Class BeamChecker

#Region "In_SimpleSection"
        ''' <summary>
        ''' Ranks a flange in pure compression by comparing the ratio C1 with three limits, each a
        ''' stored coefficient times Esi. Every step is written to Res. ϵ is the divisor inside the
        ''' square root that forms Esi.
        ''' </summary>
        Private Function EC7_Classify_FlangeClass_Compression(ByRef Sect As SteelBeamXml.SteelBeamSection, ByRef ϵ As Double,
                                          ByRef Method As Integer, ByRef Res As FormulaFormatting.FractionBuilder) As Integer
            Dim BaseValue As Double = BinaryResources.GetDouble(1017)
            Dim Esi As Double
            Dim FlangeClass As Integer = BinaryResources.GetInt(0)
            Res.Add_SimpleText("")
            ' Any Method other than the reference index rescales BaseValue by a ratio of
            ' MaterialTable factors. This works as in the compression-and-bending check, so Method
            ' must map to a valid table entry.
            If Method <> BinaryResources.GetInt(3) Then
                BaseValue *= UnitConversions.MaterialTable(BinaryResources.GetInt(0)).d / UnitConversions.MaterialTable(Method - BinaryResources.GetInt(0)).d
            End If
            Esi = Math.Sqrt(BaseValue / ϵ)
            Dim Qv1 As Double = BinaryResources.GetDouble(690) * Esi
            Dim Qv2 As Double = BinaryResources.GetDouble(85) * Esi
            Dim Qv3 As Double = BinaryResources.GetDouble(368) * Esi
            Res.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(Qv1, BinaryResources.GetInt(2))), "")
            Res.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(Qv2, BinaryResources.GetInt(2))), "")
            Res.Add_TwoParameterMultiply("", "", "", "", GeometryHelpers.ConfigTextTwelve, "", CStr(Math.Round(Qv3, BinaryResources.GetInt(2))), "")
            Dim C1 As Double
            ' Sect.Type selects the ratio. One type uses bf less (k - tf) and tw directly;
            ' otherwise bf and tw are scaled by a stored factor first. The appended Persian label
            ' names which formula was applied.
            If Sect.Type = BinaryResources.GetInt(2) Then
                C1 = (Sect.bf - (Sect.k - Sect.tf) - Sect.tw) / Sect.tf
                Res.Add_SimpleText("۱-۱-بال اسمی جدول" & Math.Round(C1, BinaryResources.GetInt(2)))
            Else
                C1 = (BinaryResources.GetDouble(17) * Sect.bf - (Sect.k - Sect.tf) - BinaryResources.GetDouble(17) * Sect.tw) / Sect.tf
                Res.Add_SimpleText("۱-۲- عرض بال نصف عضو جوشی" & Math.Round(C1, BinaryResources.GetInt(2)))
            End If
            ' Uses first-match ranking with a 1/0 flag compared to a stored integer. A C1 that
            ' matches no range leaves FlangeClass at its initial value, and only the last message
            ' is written.
            If C1 > Qv1 And If(Not (C1 <= Qv2), 1, 0) = BinaryResources.GetInt(1) Then
                FlangeClass = BinaryResources.GetInt(3)
                Res.Add_SimpleText("مقطع در این وضعیت از دسته سه می باشد.")
            ElseIf C1 > Qv2 And If(Not (C1 <= Qv3), 1, 0) = BinaryResources.GetInt(1) Then
                FlangeClass = BinaryResources.GetInt(2)
                Res.Add_SimpleText("مقطع در این وضعیت از دسته دو می باشد.")
            ElseIf C1 > Qv3 Then
                FlangeClass = BinaryResources.GetInt(15)
                Res.Add_SimpleText("مقطع در این وضعیت از دسته چهار می باشد.")
            Else
                Res.Add_SimpleText("مقطع در این وضعیت از دسته یک می باشد.")
            End If
            Return FlangeClass
        End Function
#End Region
    End Class
End Module
