' Part of the stand-in for the companion link library (DeepExLink): see Geometry.vb.
' This file: the XML helpers the program uses to save, load and copy its data (XmlSerializer), the
' tag list helper and the base of every entity.

Namespace Global.DeepExLink

    ''' <summary>What every model entity has: a tag that names it in the model, and a name.</summary>
    <Serializable>
    Public Class DeepExEntity
        Public Property Tag As String = ""
        Public Property Name As String = ""
        Public Property Transform As New TransformDx()

        ''' <summary>The database that tags are looked up in.</summary>
        Public Shared dbRef As DeepExRefTypeDatabase
    End Class

    Public Class ListManager
        Public Shared Function GetListOfTags(Of T As DeepExEntity)(ByVal items As IEnumerable(Of T)) As List(Of String)
            Return items.Select(Function(i) i.Tag).ToList()
        End Function
    End Class

    Public Class Utilities
        ''' <summary>Writing and reading objects as XML with XmlSerializer.</summary>
        Public Class XML
            Public Shared Function ExportToXMLstring(ByVal obj As Object, Optional ByVal omitDeclaration As Boolean = False) As String
                Dim settings As New Global.System.Xml.XmlWriterSettings With {.OmitXmlDeclaration = omitDeclaration, .Indent = True}
                Using sw As New IO.StringWriter()
                    Using w = Global.System.Xml.XmlWriter.Create(sw, settings)
                        Dim ser As New Global.System.Xml.Serialization.XmlSerializer(obj.GetType())
                        ser.Serialize(w, obj)
                    End Using
                    Return sw.ToString()
                End Using
            End Function

            Public Shared Function ExportToSingleLineXmlString(ByVal obj As Object) As String
                Dim settings As New Global.System.Xml.XmlWriterSettings With {.OmitXmlDeclaration = True, .Indent = False}
                Using sw As New IO.StringWriter()
                    Using w = Global.System.Xml.XmlWriter.Create(sw, settings)
                        Dim ser As New Global.System.Xml.Serialization.XmlSerializer(obj.GetType())
                        ser.Serialize(w, obj)
                    End Using
                    Return sw.ToString()
                End Using
            End Function

            Public Shared Function ExportToXMLstream(ByVal obj As Object) As String
                Return ExportToXMLstring(obj)
            End Function

            Public Shared Function ImportFromXMLString(Of T)(ByVal xmlText As String) As T
                Dim ser As New Global.System.Xml.Serialization.XmlSerializer(GetType(T))
                Using sr As New IO.StringReader(xmlText)
                    Return CType(ser.Deserialize(sr), T)
                End Using
            End Function

            Public Shared Function ImportFromXMLstream(Of T)(ByVal xmlText As String) As T
                Return ImportFromXMLString(Of T)(xmlText)
            End Function

            ''' <summary>Writes the object to a file; False if it cannot be written.</summary>
            Public Shared Function ExportToXML(ByVal obj As Object, ByVal filePath As String) As Boolean
                Try
                    IO.File.WriteAllText(filePath, ExportToXMLstring(obj))
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End Function

            Public Shared Function ImportFromXML(Of T)(ByVal filePath As String) As T
                Return ImportFromXMLString(Of T)(IO.File.ReadAllText(filePath))
            End Function

            ''' <summary>A deep copy made by writing the object out and reading it back.</summary>
            Public Shared Function CloneThroughSerialization(Of T)(ByVal obj As T) As T
                Return ImportFromXMLString(Of T)(ExportToXMLstring(obj))
            End Function
        End Class
    End Class

End Namespace
