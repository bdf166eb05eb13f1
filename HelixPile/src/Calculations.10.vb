' Restores a Tieback's settings from the child elements of one XML node by matching each child's
' local name against a decoded tag string and converting its inner text into the matching
' property. Properties whose tags are absent keep the values they held before the call, so the
' object is updated rather than reset. Children are handled in document order, which matters where
' two tags set the same property.
Imports System.Xml

Partial Module Calculations

    Partial Public Class Tieback

        ''' <summary>
        ''' XL is only read, never reassigned, so passing it ByRef has no effect on the caller's
        ''' variable.
        ''' </summary>
        Public Sub ReadFromXML(ByRef XL As XmlNode)
            ' Only direct children are examined, and any child whose local name matches no case is
            ' skipped without error; if a tag repeats, the last occurrence wins.
            For Each pp As XmlNode In XL.ChildNodes
                ' Holds the parsed integer for whichever colour tag is being handled in this pass.
                Dim colorArgb As Integer
                Select Case pp.LocalName
                    ' Each label is produced by TextDecoder.Decode with an empty first argument
                    ' and a distinct number, and is compared with the element's local name, so
                    ' namespace prefixes play no part in the match.
                    Case TextDecoder.Decode("", 59088)
                        Name = pp.InnerText
                    Case TextDecoder.Decode("", 60970)
                        colorArgb = CInt(pp.InnerText)
                        ' Color.FromArgb takes the full 32-bit value, so the alpha byte is read
                        ' from the top eight bits of the stored integer.
                        StrandColor = Color.FromArgb(colorArgb)
                    Case TextDecoder.Decode("", 62468)
                        colorArgb = CInt(pp.InnerText)
                        FixColor = Color.FromArgb(colorArgb)
                    Case TextDecoder.Decode("", 59932)
                        ' CDbl parses using the current culture, so the decimal separator in the
                        ' file must match the machine's settings, and non-numeric text throws and
                        ' ends the whole read.
                        Fmax = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 62189)
                        Fall = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61214)
                        FmaxGEO = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 58847)
                        FallGEO = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 57635)
                        GeoSafetyFactor = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61072)
                        ' CBool accepts "True" or "False" in any case, as well as numeric text
                        ' where non-zero means true; any other text throws.
                        UserGeoCap = CBool(pp.InnerText)
                    Case TextDecoder.Decode("", 63522)
                        IsPressured = CBool(pp.InnerText)
                    Case TextDecoder.Decode("", 61454)
                        Pressure = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 60529)
                        Efree = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 58556)
                        ' The strand count is stored as a Double, so fractional text is accepted
                        ' as it stands.
                        Nstrands = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 59450)
                        Dstrand = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 59072)
                        Dinternal = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 60861)
                        Astrand = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 62959)
                        YieldStrength = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61705)
                        Afree = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61311)
                        Efix = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 63368)
                        Afix = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61126)
                        Dfix = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 59824)
                        ConcreteStrength = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 62183)
                        AllSTR = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 57590)
                        UseDFR_mult = CBool(pp.InnerText)
                    Case TextDecoder.Decode("", 58393)
                        DFRmult = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 57958)
                        ' A false value leaves Adhesion_Mode unchanged rather than clearing it,
                        ' and a true value sets it from BinaryResources.GetInt(0).
                        If CBool(pp.InnerText) Then
                            Adhesion_Mode = BinaryResources.GetInt(0)
                        End If
                    Case TextDecoder.Decode("", 62528)
                        Cmult = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 60897)
                        Dim ignoredFlag As Boolean = CBool(pp.InnerText)
                    Case TextDecoder.Decode("", 63474)
                        ' This tag also writes Adhesion_Mode, so whichever of the two adhesion
                        ' tags comes later in the file sets the final mode.
                        Adhesion_Mode = CInt(pp.InnerText)
                    Case TextDecoder.Decode("", 63487)
                        Clim1 = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 63122)
                        AdhesionAtLimit1 = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 58540)
                        Clim2 = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 57465)
                        AdhesionAtLimit2 = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61748)
                        UseWire = CBool(pp.InnerText)
                    Case TextDecoder.Decode("", 62140)
                        UseHelical = CBool(pp.InnerText)
                    Case TextDecoder.Decode("", 61558)
                        ' CInt rounds fractional text to the nearest integer, with halves going to
                        ' the even value, so "2.5" becomes 2; text that is not a number throws.
                        Helical_Index = CInt(pp.InnerText)
                    Case TextDecoder.Decode("", 58701)
                        ConcMatIndex = CInt(pp.InnerText)
                    Case TextDecoder.Decode("", 59623)
                        RebarMatIndex = CInt(pp.InnerText)
                    Case TextDecoder.Decode("", 60574)
                        ' Text fields are copied verbatim, including any surrounding whitespace.
                        BarName = pp.InnerText
                    Case TextDecoder.Decode("", 60733)
                        Manufacturer = pp.InnerText
                    Case TextDecoder.Decode("", 58653)
                        Telephone = pp.InnerText
                    Case TextDecoder.Decode("", 57772)
                        ManWeb = pp.InnerText
                    Case TextDecoder.Decode("", 62157)
                        ManCountry = pp.InnerText
                    Case TextDecoder.Decode("", 63501)
                        Ixx = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 62987)
                        Sxx = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 62245)
                        Zxx = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 58075)
                        MUxx = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61281)
                        VUxx = CDbl(pp.InnerText)
                    Case TextDecoder.Decode("", 61285)
                        ' Type is converted the same way as the other integer tags.
                        Type = CInt(pp.InnerText)
                End Select
            Next
        End Sub
    End Class

End Module
