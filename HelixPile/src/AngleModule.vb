''' <summary>
''' DistributionAngleSettings picks a distribution angle from one of two resource values or from its
''' own StoredAngle, according to AngleMode. It also writes AngleMode and StoredAngle as child
''' elements of a single XML element, and ReadXML reads matching child nodes back into those fields.
''' </summary>
Module AngleModule
    Public Class DistributionAngleSettings
        ''' <summary>
        ''' Only 0, 1 and 2 have named cases; any other value falls back to the same resource value
        ''' as ModeDefault.
        ''' </summary>
        Public AngleMode As Integer
        Public Const ModeDefault As Integer = 0
        Public Const ModeAlternate As Integer = 1
        Public Const ModeStored As Integer = 2
        ''' <summary>
        ''' Returned only when AngleMode is ModeStored, and replaced by ReadXML when a matching node
        ''' is present.
        ''' </summary>
        Public StoredAngle As Double = BinaryResources.GetDouble(98)

        Function ReturnDistributionAngleForDX() As Double
            Dim epistr As Double
            Dim ang1 As Double = BinaryResources.GetDouble(8)
            Select Case AngleMode
                Case ModeDefault
                    epistr = BinaryResources.GetDouble(8)
                Case ModeAlternate
                    epistr = BinaryResources.GetDouble(98)
                Case ModeStored
                    epistr = StoredAngle
                Case Else
                    epistr = ang1
            End Select

            Return epistr
        End Function

        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "GlobalSettlementAnalysisOptions")
            ' Each call writes one element named GENNAME, carrying ID as an attribute, with both
            ' settings as text children.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 60959), ID)
            w.WriteElementString(TextDecoder.Decode("", 59058), CStr(AngleMode))
            w.WriteElementString(TextDecoder.Decode("", 62154), CStr(StoredAngle))

            w.WriteEndElement()
        End Sub

        Public Sub ReadXML(ByRef a As Xml.XmlNodeList)
            ' Nodes with unmatched names are skipped; non-numeric text makes CInt or CDbl throw,
            ' leaving fields set by earlier nodes unchanged.
            For Each xmlnode As Xml.XmlNode In a
                Select Case xmlnode.LocalName
                    Case TextDecoder.Decode("", 59058)
                        AngleMode = CInt(xmlnode.InnerText)
                    Case TextDecoder.Decode("", 62245)
                        StoredAngle = CDbl(xmlnode.InnerText)
                End Select
            Next
        End Sub

    End Class
End Module
