''' <summary>
''' Keeps slope search settings for each stage as a list of StageSetting records keyed by stage
''' number, not by list position. Shared helpers add or overwrite a stage's settings, clone whole
''' lists, and renumber or drop entries when stages are inserted or deleted, finding entries through
''' GetObjectIndexFromStageNumber. XML output wraps one StgaSTNG element per setting in a named list
''' element, and ReadXMLlist rebuilds a fresh list from those elements.
''' </summary>
Module StageOperations
    Public Class StageSetting
        ''' <summary>
        ''' List order carries no meaning, so lookups scan the list for this value.
        ''' </summary>
        Public StageNumber As Integer
        Public Sub New()

        End Sub

#Region "Adjust for stage"
        Public Search As SlopeStability2.SlopeSearchSettings
        ''' <summary>
        ''' Works as an upsert: if the lookup finds the stage, that entry's Search is overwritten in
        ''' place; otherwise a new StageSetting is appended, so repeated calls for one stage add no
        ''' duplicates.
        ''' </summary>
        Public Shared Sub AddAdjustForStage(ByRef settings As List(Of StageSetting), ByRef stage As Integer, ByRef searchSettings As SlopeStability2.SlopeSearchSettings)
            Dim index As Integer = GetObjectIndexFromStageNumber(settings, stage)
            ' GetObjectIndexFromStageNumber signals a missing stage with -1; an index below
            ' BinaryResources.GetInt(1) takes the append branch.
            If index < BinaryResources.GetInt(1) Then
                Dim setting As New StageSetting()
                SlopeStability2.CopySlopeSearch(searchSettings, setting.Search, CBool(BinaryResources.GetInt(0)))
                setting.StageNumber = stage
                settings.Add(setting)
            Else
                SlopeStability2.CopySlopeSearch(searchSettings, settings(index).Search, CBool(BinaryResources.GetInt(0)))
            End If
        End Sub
        ''' <summary>
        ''' Uses the same lookup as AddAdjustForStage, but an existing entry for the stage is left
        ''' untouched, so earlier settings win over the incoming ones.
        ''' </summary>
        Public Shared Sub AddOnlyIfDoesNotExistForStage(ByRef settings As List(Of StageSetting), ByRef stage As Integer, ByRef searchSettings As SlopeStability2.SlopeSearchSettings)
            Dim index As Integer = GetObjectIndexFromStageNumber(settings, stage)
            If index < BinaryResources.GetInt(1) Then
                Dim setting As New StageSetting()
                SlopeStability2.CopySlopeSearch(searchSettings, setting.Search, CBool(BinaryResources.GetInt(0)))
                setting.StageNumber = stage
                settings.Add(setting)
            End If
        End Sub
#End Region
#Region "clone"
        ''' <summary>
        ''' The flag goes straight to CopySlopeSearch, which decides how the search data is copied
        ''' into the new instance.
        ''' </summary>
        Public Function Clone(ByRef isadjustforstage As Boolean) As StageSetting
            Dim setting As New StageSetting()
            setting.StageNumber = Me.StageNumber
            SlopeStability2.CopySlopeSearch(Me.Search, setting.Search, isadjustforstage)
            Return setting
        End Function
        Public Shared Function CloneList(ByRef settings As List(Of StageSetting), ByRef isadjustforstage As Boolean) As List(Of StageSetting)
            ' A missing list stays Nothing instead of becoming an empty list, so callers can still
            ' tell the two apart.
            If settings Is Nothing Then Return Nothing
            Dim copies As New List(Of StageSetting)
            For Each setting In settings
                copies.Add(setting.Clone(isadjustforstage))
            Next
            Return copies
        End Function
#End Region
#Region "xml"
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement("StgaSTNG") 'start tag
            w.WriteAttributeString("id", ID)
            w.WriteElementString("nsr", Me.StageNumber)

            ' "bstSTNGSrch" must match the Case in ReadXML, or the search data is skipped on load.
            SlopeStability2.WriteSlopeSearchToXML(w, Me.Search, "bstSTNGSrch", "limits")

            w.WriteEndElement()
        End Sub
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            For Each node As Xml.XmlNode In nodes
                ' Children with any other name are ignored, so a missing "nsr" leaves StageNumber
                ' at its default.
                Select Case node.LocalName
                    Case "nsr"
                        ' The element text is converted implicitly to Integer.
                        Me.StageNumber = node.InnerText()
                    Case "bstSTNGSrch"
                        Dim children As Xml.XmlNodeList = node.ChildNodes()
                        SlopeStability2.ReadSlopeSearchXML(children, Me.Search)
                End Select
            Next
        End Sub
        Public Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef settings As List(Of StageSetting), ByRef elementName As String)
            writer.WriteStartElement(elementName)
            ' ReadXMLlist never checks this attribute.
            writer.WriteAttributeString("type", "List(Of " & "StgaSTNG" & ")")
            ' A Nothing list still writes an empty wrapper element, which reads back as an empty
            ' list rather than Nothing.
            If Not settings Is Nothing Then
                ' Starts at -1 and advances by BinaryResources.GetInt(0) before each write, so
                ' each id follows the setting's position in the list.
                Dim index As Integer = -1
                For Each setting In settings
                    index += BinaryResources.GetInt(0)
                    setting.WriteToXML(writer, index)
                Next
            End If
            writer.WriteEndElement()
        End Sub
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef settings As List(Of StageSetting))
            ' The caller's reference is replaced rather than appended to, so any earlier contents
            ' are dropped.
            settings = New List(Of StageSetting)
            For Each node As Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case "StgaSTNG"
                        Dim setting = New StageSetting()
                        Dim children As Xml.XmlNodeList = node.ChildNodes()
                        setting.ReadXML(children)
                        settings.Add(setting)
                End Select
            Next
        End Sub
#End Region
        Public Shared Sub DeleteStage(ByRef stage As Integer, ByRef settings As List(Of StageSetting))
            If Not settings Is Nothing Then
                For Each setting In settings
                    ' Later stages move down one place; for example, deleting stage 2 turns a
                    ' setting at stage 4 into stage 3.
                    If setting.StageNumber > stage Then
                        setting.StageNumber -= 1
                    End If
                Next
                ' Walks from the end toward the start, so each RemoveAt only shifts entries that
                ' were already visited.
                For index = settings.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                    If settings(index).StageNumber = stage Then
                        settings.RemoveAt(index)
                    End If
                Next
            End If
        End Sub
        Public Shared Sub InsertStage(ByRef stage As Integer, ByRef settings As List(Of StageSetting))
            If Not settings Is Nothing Then
                For Each setting In settings
                    ' Entries at or after the inserted stage move up by BinaryResources.GetInt(0),
                    ' which frees that number for the new stage.
                    If setting.StageNumber >= stage Then
                        setting.StageNumber += BinaryResources.GetInt(0)
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' Removes the stage's entries without renumbering the others, unlike DeleteStage.
        ''' </summary>
        Public Shared Sub DeleteSettingsAtStage(ByRef stage As Integer, ByRef settings As List(Of StageSetting))
            If Not settings Is Nothing Then
                For index = settings.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                    If settings(index).StageNumber = stage Then
                        settings.RemoveAt(index)
                    End If
                Next
            End If
        End Sub
        Public Shared Function GetObjectIndexFromStageNumber(ByRef settings As List(Of StageSetting), ByRef stage As Integer) As Integer
            ' Returns the first match only, so when stage numbers repeat, later entries are never
            ' found. It returns -1 for a missing list or when nothing matches.
            If settings Is Nothing Then Return -1
            For index = BinaryResources.GetInt(1) To settings.Count - BinaryResources.GetInt(0)
                If settings(index).StageNumber = stage Then Return index
            Next
            Return -1
        End Function
    End Class
End Module
