Partial Module SteelDesignChecks
    Partial Public Class BeamChecker
        ''' <summary>
        ''' Appends a compression web-slenderness check to lines: a header, the web ratio, the
        ''' limit, and a verdict line chosen by ratio &lt;= limit. The ratio takes D less a
        ''' BinaryResources multiple of k and divides by tw. The limit scales a BinaryResources
        ''' power of E/Fy. Rounding applies only to the displayed numbers; the comparison uses full
        ''' precision. Being Shared, it can be called without a BeamChecker instance, as
        ''' GussetPlatePu_AISC_360_16 does.
        ''' </summary>
        Public Shared Function AISC_36_16_WebIsCompactCompression(ByRef section As SteelBeamXml.SteelBeamSection, ByRef lines As List(Of String)) As Integer

            Dim text As String = TextDecoder.Decode("", 62660)


            lines.Add(TextDecoder.Decode("", 58255) & text & TextDecoder.Decode("", 59425))


            ' Same ratio expression as the flexure check below, so both classify a section on the
            ' same web measure. With tw of zero the ratio becomes infinite or NaN, and either one
            ' fails ratio <= limit and takes the Else branch.
            Dim ratio As Double = (section.D - section.k * BinaryResources.GetDouble(11)) / section.tw
            Dim limit As Double = BinaryResources.GetDouble(969) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)

            text = TextDecoder.Decode("", 59040) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60690) & Math.Round(ratio, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 61053)
            lines.Add(TextDecoder.Decode("", 63310) & text & TextDecoder.Decode("", 57623))

            lines.Add(TextDecoder.Decode("", 58255) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 57708) & Math.Round(limit, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62014))

            ' A ratio exactly equal to the limit passes, since the test is <=.
            If ratio <= limit Then
                text = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61064) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59366)
            Else
                text = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58836) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58670)
            End If
            lines.Add(TextDecoder.Decode("", 58255) & text & TextDecoder.Decode("", 59425))

        End Function
        ''' <summary>
        ''' Flexure classification against two limits, limitP and limitR, built from the same E/Fy
        ''' power with different BinaryResources multipliers. The result is returned by assigning to
        ''' the function name: one integer code per band, each read from BinaryResources. Unlike the
        ''' compression check, it writes only the two limits to lines.
        ''' </summary>
        Public Function AISC_36_16_WebIsCompactFlexure(ByRef section As SteelBeamXml.SteelBeamSection, ByRef lines As List(Of String)) As Integer
            Dim text As String = TextDecoder.Decode("", 61741)


            lines.Add(TextDecoder.Decode("", 63404) & text & TextDecoder.Decode("", 59463))

            Dim ratio As Double = (section.D - section.k * BinaryResources.GetDouble(11)) / section.tw
            Dim limitR As Double = BinaryResources.GetDouble(445) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)
            Dim limitP As Double = BinaryResources.GetDouble(973) * (section.E / section.Fy) ^ BinaryResources.GetDouble(17)


            lines.Add(TextDecoder.Decode("", 63404) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59752) & Math.Round(limitP, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57636))

            lines.Add(TextDecoder.Decode("", 63404) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59706) & Math.Round(limitR, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57636))


            ' Bands: ratio <= limitP gives the first code, limitP < ratio <= limitR the second,
            ' and ratio > limitR the third. A NaN ratio fails all three tests, and the function
            ' returns Integer's default 0.
            If ratio <= limitP Then
                AISC_36_16_WebIsCompactFlexure = BinaryResources.GetInt(1)
                text = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59147) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 62535)
            ElseIf ratio > limitP And ratio <= limitR Then
                AISC_36_16_WebIsCompactFlexure = BinaryResources.GetInt(0)

                text = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 59147) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60815) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 58050)
            ElseIf ratio > limitR Then
                AISC_36_16_WebIsCompactFlexure = BinaryResources.GetInt(3)
                text = GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 61297) & GeometryHelpers.ConfigTextOne & TextDecoder.Decode("", 60064)
            End If

        End Function

    End Class

End Module
