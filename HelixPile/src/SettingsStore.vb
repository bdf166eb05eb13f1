''' <summary>
''' Persists one integer setting to an XML file and reads it back, with Current as the shared
''' instance. Saving writes a Project_Data element stamped with the application version, holding a
''' Project_Settings element whose Earthquake child carries Value. The parameterless save and
''' SetFileExists build the same path from the documents folder, UnitConversions.FileNameZ and
''' _fileName, so the two must change together.
''' </summary>
Friend Module SettingsStore

    Public _fileName As String = "XML_CT.xml"
    Public Current As New XmlSettings
    Public Class XmlSettings
        Public Value As Integer
        Sub SaveXMLFile()
            Dim FilePath As String = GetDeepEXDocumentsFolder() & "\CT_Temp" & UnitConversions.FileNameZ & _fileName
            SaveXMLFile(FilePath)
        End Sub
        Sub SaveXMLFile(ByVal FilePath As String)
            ' A failed delete, such as for a missing file, is ignored, and the writer then creates
            ' the file.
            Try
                My.Computer.FileSystem.DeleteFile((FilePath))
            Catch ex As Exception

            End Try
            Dim oXmlTextWriter As New System.Xml.XmlTextWriter((FilePath), System.Text.Encoding.UTF8)

            oXmlTextWriter.WriteStartDocument(True)

            WriteToXML(oXmlTextWriter, "XML_Settings")
            oXmlTextWriter.WriteEndDocument()
            oXmlTextWriter.Close()

        End Sub
        Sub GetFromXML(ByRef FilePath As String)
            ' Cleared before reading, whether or not any settings node is found.
            UnitConversions.IsCalculated = False
            Dim sampleProjectSettings As System.Xml.XmlNodeList = XmlStore.ReturnXmlNodeList(FilePath, "Project_Data")
            Dim notes As System.Xml.XmlNode
            For Each notes In sampleProjectSettings
                Select Case notes.LocalName
                    Case "Project_Settings"
                        ' Only the child node at index 1 of Project_Settings is passed on and
                        ' scanned for the Earthquake element.
                        ReadXMLnode(notes.ChildNodes(1))
                End Select
            Next
        End Sub
        Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("Project_Data")
            w.WriteAttributeString("Version", My.Application.Info.Version.ToString)
            w.WriteStartElement("Project_Settings")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Earthquake", Value)

            w.WriteEndElement()
            w.WriteEndElement()
        End Sub
        Sub ReadXMLnode(ByRef ParentNode As System.Xml.XmlNode)
            Dim Node As System.Xml.XmlNode
            For Each Node In ParentNode.ChildNodes

                Select Case Node.LocalName
                    Case "Earthquake"
                        ' InnerText is converted to Integer implicitly, so non-numeric text throws
                        ' instead of being skipped.
                        Value = Node.InnerText
                End Select


            Next
        End Sub
        Function SetFileExists() As Boolean
            Dim Pa As String = GetDeepEXDocumentsFolder() & "\CT_Temp" & UnitConversions.FileNameZ & _fileName
            SetFileExists = My.Computer.FileSystem.FileExists(Pa)
        End Function

    End Class


End Module
