Imports System.Xml

Module FootingHelpers
    Public Class BaseFooting
        ''' <summary>
        ''' Represents the footing width in m. 
        ''' </summary>
        Public Width As Double

        ''' <summary>
        ''' Represents the footing thickness in m
        ''' </summary>
        Public Thickness As Double

        ''' <summary>
        ''' Creates a new instance of a rectangular basefounding 
        ''' with no extension
        ''' </summary>
        Public Sub New()
            'no default size
        End Sub

        Public Function Clone() As BaseFooting
            Dim out As New BaseFooting
            out.Width = Me.Width
            out.Thickness = Me.Thickness

            Return out
        End Function

        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByVal ID As String, Optional ByVal GENNAME As String = "BaseFooting")
            w.WriteStartElement(GENNAME)

            w.WriteAttributeString(TextDecoder.Decode("", 58141), ID)
            w.WriteElementString(TextDecoder.Decode("", 58879), CStr(Width))
            w.WriteElementString(TextDecoder.Decode("", 62142), CStr(Thickness))
            w.WriteEndElement()
        End Sub

        Sub ReadXML(ByRef N As XmlNodeList)
            For Each xe As XmlNode In N
                Select Case xe.LocalName
                    Case TextDecoder.Decode("", 61488)
                        Width = CDbl(xe.InnerText)
                    Case TextDecoder.Decode("", 57852)
                        Thickness = CDbl(xe.InnerText)

                End Select
            Next
        End Sub

    End Class
End Module
