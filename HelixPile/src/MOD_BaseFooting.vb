''' <summary>
''' Holds a footing's Width and T values, copies them into a new independent object, and writes and
''' reads them as XML. WriteToXML emits one element carrying an ID attribute and two child elements,
''' and ReadXML takes those child nodes back.
''' </summary>
Module MOD_BaseFooting

    Public Class BaseFooting
        Public Width As Double
        Public T As Double

        Public Function Clone() As BaseFooting
            Dim N As New BaseFooting
            N.Width = Width
            N.T = T

            Return N
        End Function

        ''' <summary>
        ''' Write BaseFooting Data To XML
        ''' </summary>
        ''' <param name="w"></param>
        ''' <param name="ID"></param>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByVal ID As String, Optional GENNAME As String = "BaseFooting")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            ' Doubles are passed where strings are expected, so Visual Basic converts them using
            ' the current culture's number format.
            w.WriteElementString("Width", Width)
            w.WriteElementString("T", T)

            w.WriteEndElement()


        End Sub
        Public Sub ReadXML(ByRef wn As Xml.XmlNodeList)
            For Each w As Xml.XmlNode In wn
                Select Case w.LocalName
                    Case "Width"
                        ' Unmatched node names are ignored, so a list without Width or T leaves
                        ' that field unchanged.
                        Width = w.InnerText
                    Case "T"
                        T = w.InnerText

                End Select
            Next
        End Sub
    End Class
End Module
