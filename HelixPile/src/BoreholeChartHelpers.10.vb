' Loads one axis setting from a list of XML nodes by matching each node's local name and copying
' its text into the matching property. Fonts are filled from the node's children by FontFromXML,
' and colours are rebuilt from a packed ARGB integer.
Partial Friend Module BoreholeChartHelpers

    Partial Public Class BoreholeColumnAxisSetting

        Public Sub ReadFromXml(ByRef a As Xml.XmlNodeList)
            ' Nodes with unlisted names are skipped. A repeated name overwrites the earlier value,
            ' so the last one wins.
            For Each b As Xml.XmlNode In a
                Select Case b.LocalName
                    Case "Type"
                        Me.Type = b.InnerText
                    Case "SubType"
                        Me.SubType = b.InnerText
                    Case "AutoScale"
                        ' The text is converted to the property's type implicitly, so text that
                        ' does not parse throws InvalidCastException and the nodes after it are
                        ' not read.
                        Me.AutoScale = b.InnerText
                    Case "ValMin"
                        Me.ValMin = b.InnerText
                    Case "ValMax"
                        Me.ValMax = b.InnerText
                    Case "MajorStep"
                        Me.MajorStep = b.InnerText
                    Case "MinorStepVisible"
                        Me.MinorStepVisible = b.InnerText
                    Case "MinorStep"
                        Me.MinorStep = b.InnerText
                    Case "HeaderTitle"
                        Me.HeaderTitle = b.InnerText
                    Case "HeaderFont"
                        ' The element's child nodes, not its text, are passed along with the
                        ' current HeaderFont.
                        FontFromXML(Me.HeaderFont, b.ChildNodes)
                    Case "MarkerStyle"
                        Me.MarkerStyle = b.InnerText
                    Case "MarkerSize"
                        Me.MarkerSize = b.InnerText
                    Case "BackColor"
                        ' Converting to Integer first makes Color.FromArgb read the value as
                        ' packed ARGB; for example, -16777216 (0xFF000000) gives opaque black.
                        Dim c As Integer = b.InnerText
                        Me.BackColor = Color.FromArgb(c)
                    Case "UseBackColor"
                        Me.UseBackColor = b.InnerText
                    Case "FrontColor"
                        Dim c As Integer = b.InnerText
                        Me.FrontColor = Color.FromArgb(c)
                    Case "ValueFont"
                        FontFromXML(Me.ValueFont, b.ChildNodes)
                    Case "LineIsVisible"
                        Me.LineIsVisible = b.InnerText
                    Case "ShowValue"
                        Me.ShowValue = b.InnerText
                End Select
            Next
        End Sub
    End Class

End Module
