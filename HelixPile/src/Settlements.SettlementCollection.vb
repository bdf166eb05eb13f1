' Keeps one StageSettlement per construction stage, together with the settlement range across all
' stages, and moves them to and from XML files or a generic serializer. SetFrom3Dmodel rebuilds
' the stage list from a 3D project, either in order on the calling thread or by pre-creating slots
' and starting one worker thread per stage. It then folds each stage's MaxDV, MinDV and MaxDH into
' the collection, pushes the shared colour range back to every stage, and raises the shared
' MaxDisplacement. Worker threads find their stage through the module-level CurrentStageIndex and
' read and write the ScaleOffsets collection, so the threaded path fills this instance only when
' it is ScaleOffsets. The lookup and draw methods clamp the requested stage to the last entry in
' the list.
Partial Module Settlements
    Public Class SettlementCollection

        ''' <summary>
        ''' One entry per stage, indexed by stage number after SetFrom3Dmodel; the lookup and draw
        ''' methods index into it directly after clamping.
        ''' </summary>
        Public Settlements As List(Of StageSettlement) = New List(Of StageSettlement)

        ''' <summary>
        ''' Range over all stages, recomputed by SetFrom3Dmodel; both bounds start at 0, so MaxDV is
        ''' never below zero and MinDV never above it.
        ''' </summary>
        Public MaxDV As Double
        Public MinDV As Double
        ''' <summary>
        ''' Top of the colour scale, at least 1.0 after SetFrom3Dmodel, and copied to every stage's
        ''' MaxDVshow so all stages share one scale.
        ''' </summary>
        Public MaxDVshow As Double
        ''' <summary>
        ''' Largest MaxDH over the stages; SetFrom3Dmodel uses it to raise
        ''' GlobalSettlementSettings.MaxDisplacement, which scales the displacement arrows.
        ''' </summary>
        Public MaxDH As Double
        ''' <summary>
        ''' Indices into a stage's Points list; the selection-only drawing paths in StageSettlement
        ''' read them from ScaleOffsets.
        ''' </summary>
        Public ActiveIndices As List(Of Integer) = New List(Of Integer)

        ''' <summary>
        ''' Shared switch: when 1, DrawSettlementPointPlan_DV also draws coloured point marks before
        ''' the band fill; any other value draws only the bands.
        ''' </summary>
        Public Shared DrawMode As Integer = 0

#Region "Xml IO"
        ''' <summary>
        ''' Deletes any existing file first, ignoring the error when there is none, then writes a
        ''' new UTF-8 document whose single root is this collection, named and tagged
        ''' GLOBALSETTLEMENT.
        ''' </summary>
        Public Shared Sub WriteXMLfile(ByRef filePath As String, ByRef collection As SettlementCollection)
            Dim writer As System.Xml.XmlTextWriter
            Dim deleteError As Exception

            Try
                My.Computer.FileSystem.DeleteFile(filePath)
            Catch deleteError
            End Try
            writer = New System.Xml.XmlTextWriter(filePath, System.Text.Encoding.UTF8)
            writer.WriteStartDocument(True)
            collection.WriteToXML(writer, "GLOBALSETTLEMENT", "GLOBALSETTLEMENT")
            writer.WriteEndDocument()
            writer.Close()

        End Sub

        ''' <summary>
        ''' Passes the children of each GLOBALSETTLEMENT node to ReadXML and ignores other nodes;
        ''' stages are appended to the current list, so a fresh collection avoids duplicates.
        ''' </summary>
        Public Shared Sub ReadXMLfile(ByRef filePath As String, ByRef collection As SettlementCollection)
            For Each node As System.Xml.XmlNode In XmlStore.ReturnXmlNodeList(filePath, "DEEPExcavation2026_Global_Settlement")
                Select Case node.LocalName
                    Case "GLOBALSETTLEMENT" : collection.ReadXML(node.ChildNodes)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' v.8.626
        ''' </summary>
        ''' <param name="w"></param>
        ''' <param name="ID"></param>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "GlobalSettlements")
            ' Writes the four range values and then the stage list under GENNAME; ReadXML matches
            ' children by name, so their order may change. ActiveIndices and DrawMode are not
            ' written.
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("MaxDV", MaxDV)
            w.WriteElementString("MinDV", MinDV)
            w.WriteElementString("MaxDVshow", MaxDVshow)
            w.WriteElementString("MaxDH", MaxDH)


            ' The stage list is written only when it exists; on read, a missing list leaves
            ' Settlements as it was.
            If Settlements IsNot Nothing Then StageSettlement.WriteXMLlist(w, Settlements, "StageGlobalSettlementList")
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Values are parsed from element text by implicit conversion, which uses the current
        ''' culture just as the implicit conversion to text did on writing, so files move cleanly
        ''' only between matching cultures. Unknown elements are skipped.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)
            For Each node As System.Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case "MaxDV" : MaxDV = node.InnerText
                    Case "MinDV" : MinDV = node.InnerText
                    Case "MaxDVshow" : MaxDVshow = node.InnerText
                    Case "MaxDH" : MaxDH = node.InnerText
                    ' Stages are appended to the existing Settlements, not swapped in.
                    Case "StageGlobalSettlementList" : StageSettlement.ReadXMLlist(node.ChildNodes, Settlements)

                End Select
            Next
        End Sub
#End Region

#Region "Store settlement parameters"


        ''' <summary>
        ''' v.8.626
        ''' </summary>
        ''' <param name="filePath">Full file path</param>
        ''' <returns></returns>
        Public Function SaveSettlementListToFile(filePath As String) As Boolean
            ' An empty or missing list is never exported and returns False; otherwise the
            ' serializer helper's own result is returned.
            If Settlements Is Nothing OrElse Settlements.Count <= 0 Then Return False
            Return DeepExLink.Utilities.XML.ExportToXML(Settlements, filePath)
        End Function

        ''' <summary>
        ''' v.8.626
        ''' </summary>
        ''' <param name="filePath">Full file path</param>
        Public Sub LoadSettlementListFromFile(filePath As String)
            ' A missing file leaves Settlements untouched, and a Nothing import is replaced by an
            ' empty list so later Count checks still work.
            If System.IO.File.Exists(filePath) Then
                Settlements = DeepExLink.Utilities.XML.ImportFromXML(Of List(Of StageSettlement))(filePath)
                If Settlements Is Nothing Then Settlements = New List(Of StageSettlement)
            End If

        End Sub

        Public Shared Function SaveGlobalSettlementsToFile(collection As SettlementCollection, filePath As String) As Boolean

            ' Serializes the whole collection with the generic helper rather than the WriteToXML
            ' layout used by WriteXMLfile.
            Return DeepExLink.Utilities.XML.ExportToXML(collection, filePath)

        End Function

        Public Shared Function LoadGlobalSettlementsFromFile(filePath As String) As SettlementCollection
            ' Returns Nothing when the file does not exist, so callers must test the result before
            ' use.
            If System.IO.File.Exists(filePath) Then
                Return DeepExLink.Utilities.XML.ImportFromXML(Of SettlementCollection)(filePath)
            End If

            Return Nothing
        End Function

#End Region

        ''' <summary>
        ''' Builds stages 0 through MaxNumberOfStages inclusive, so stageCount + 1 entries, then
        ''' sets the ranges. Example: stage MaxDV values 0.8, 2.4, 1.1 give MaxDV 2.4 and MaxDVshow
        ''' max(1.0, 2.4) = 2.4; if every stage stayed below 1.0, the colour scale would stay at
        ''' 1.0.
        ''' </summary>
        Public Sub SetFrom3Dmodel(factors() As Double, ByRef project As CountryLookup.ProjectModel, useThreads As Boolean, ByRef progress As System.Windows.Forms.ProgressBar)
            Settlements.Clear()
            MaxDV = 0.0 : MinDV = 0.0
            MaxDVshow = 1.0#
            ' Reset here so the final line of the method leaves MaxDisplacement equal to max(1.0,
            ' MaxDH) for this run.
            GlobalSettlementSettings.MaxDisplacement = 1.0#
            Dim stageIndex As Integer
            Dim stageCount As Integer = project.MaxNumberOfStages
            If progress IsNot Nothing Then progress.Value = 0 : progress.Maximum = stageCount
            If useThreads Then 'multi threading
                Dim singleThread As Boolean = False
                SharedPointList = Nothing
                ' Every slot exists before any thread starts, each tagged with its StageSlot, so
                ' workers reach their stage by index and never add to the list themselves.
                For stageIndex = 0 To stageCount
                    Settlements.Add(New StageSettlement With {.StageSlot = stageIndex, .NeedsUpdate = False}) 'v9.702, need placeholder for thread independence
                Next

                Dim firstStage As Integer = 0
                If Not singleThread Then
                    ' Appends one more entry after the placeholders and builds stage 0 on the
                    ' calling thread, passing SharedPointList by reference; the loops below visit
                    ' only indices 0 to stageCount.
                    Settlements.Add(New StageSettlement)
                    Settlements(0).SetFromWallPerimeters(0, project, True, SharedPointList)  'v.9.680
                End If

                Dim threads As List(Of System.Threading.Thread) = New List(Of System.Threading.Thread)
                Dim isFinished As List(Of Boolean) = New List(Of Boolean)
                Dim threadIndex As Integer = -1

                ' Each worker reads CurrentStageIndex only when it runs, so the Wait(30) call
                ' after each Start is what keeps one worker from picking up the next iteration's
                ' index.
                For stageIndex = firstStage To stageCount
                    CurrentStageIndex = stageIndex
                    isFinished.Add(False)

                    threads.Add(New System.Threading.Thread(AddressOf CalculateStageSettlementSimple))
                    threadIndex += 1

                    threads(threadIndex).Start()
                    UnitConversions.Wait(30)
                Next

                'Gather Data
                Dim processedStages As Integer = 0
                ' Polls until every stage's NeedsUpdate flag, which CalculateStageSettlement sets
                ' after the stage is built, has been seen; DoEvents keeps the window responsive
                ' while waiting.
                While isFinished.Contains(False)
                    For stageIndex = firstStage To stageCount
                        processedStages = 0
                        If Settlements(stageIndex).NeedsUpdate Then
                            isFinished(stageIndex) = True
                            processedStages += 1
                        End If
                        If progress IsNot Nothing Then
                            If progress.Value <> processedStages Then
                                progress.Value = processedStages
                                progress.Refresh()
                                System.Windows.Forms.Application.DoEvents()
                            End If
                        End If
                    Next
                    UnitConversions.Wait(0)
                End While

                ' All flags are set by now, so every worker has already passed its
                ' SetFromWallPerimeters call before it is aborted.
                For stageIndex = 0 To threads.Count - 1
                    threads(stageIndex).Abort()
                Next
                ' Cleared so the next run does not start with points from this one.
                SharedPointList = Nothing
            Else
                ' Sequential path: each stage is built in order on this thread with the cache on
                ' and no shared point list.
                Dim useCache As Boolean = True
                For stageIndex = 0 To stageCount
                    Dim stage As New StageSettlement
                    Settlements.Add(stage)
                    Settlements(stageIndex).SetFromWallPerimeters(stageIndex, project, useCache)
                Next

            End If
            ' Only indices 0 to stageCount are folded in, so the extra entry added on the threaded
            ' path never affects the range.
            For stageIndex = 0 To stageCount
                MaxDV = Math.Max(MaxDV, Settlements(stageIndex).MaxDV)
                MinDV = Math.Min(MinDV, Settlements(stageIndex).MinDV)
                MaxDH = Math.Max(MaxDH, Settlements(stageIndex).MaxDH)
            Next
            MaxDVshow = Math.Max(MaxDVshow, MaxDV)

            ' Every stage gets the same MaxDVshow and MinDV, so colours match from stage to stage.
            For stageIndex = 0 To stageCount
                Settlements(stageIndex).MaxDVshow = MaxDVshow
                Settlements(stageIndex).MinDVshow = MinDV
            Next
            ' MaxDisplacement was reset to 1.0 above, so MaxDH 0.4 leaves it at 1.0 and MaxDH 3.2
            ' raises it to 3.2; arrow length and colour in StageSettlement are divided by it.
            GlobalSettlementSettings.MaxDisplacement = Math.Max(GlobalSettlementSettings.MaxDisplacement, MaxDH)

        End Sub

        ''' <summary>
        ''' Thread entry point with no parameters: it takes its stage from CurrentStageIndex within
        ''' ScaleOffsets and the project from CountryLookup.Project3D.
        ''' </summary>
        Public Shared Sub CalculateStageSettlementSimple()
            CalculateStageSettlement(ScaleOffsets.Settlements(CurrentStageIndex), ScaleOffsets.Settlements(CurrentStageIndex).StageSlot, CountryLookup.Project3D)
            System.Windows.Forms.Application.DoEvents()
        End Sub

        ''' <summary>
        ''' Builds the stage first and only then sets NeedsUpdate, which the polling loop in
        ''' SetFrom3Dmodel treats as the completion signal; the reverse order would let that loop
        ''' read a half-built stage. Always returns True.
        ''' </summary>
        Public Shared Function CalculateStageSettlement(ByRef stage As StageSettlement, ByRef stageNumber As Integer, ByRef project As CountryLookup.ProjectModel) As Boolean
            stage.SetFromWallPerimeters(stageNumber, project, True, SharedPointList) 'v.9.680
            stage.NeedsUpdate = True
            Return True
        End Function

        Public Function ReturnSettlementAtSurfacePoint(ByRef x As Double, ByRef y As Double, ByRef stage As Integer, Optional ByVal fullSearch As Boolean = False) As Double
            Dim index As Integer
            ' Stages past the end reuse the last entry: with 4 entries, stage 7 reads index 3. An
            ' empty list gives index -1, which the list indexer rejects.
            index = Math.Min(stage, Settlements.Count - 1) 'v.8.600
            Return Settlements(index).ReturnSettlementAtSurfacePoint(x, y, fullSearch)
        End Function

        Public Sub DrawSettlementPointPlan(ByRef g As System.Drawing.Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByRef stage As Integer,
                                           Optional ByVal limitsOnly As Boolean = False)
            Dim index As Integer
            ' An empty list draws nothing, and stages past the end are clamped as in the lookup
            ' method.
            If Settlements.Count <= 0 Then Exit Sub

            index = Math.Min(Settlements.Count - 1, stage) 'v.8.600

            Settlements(index).DrawSettlementPoints(g, graph, left, top, limitsOnly)
        End Sub

        Public Sub DrawSettlementPointPlan_DV(ByRef g As System.Drawing.Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByRef stage As Integer,
                                              ByVal limitsOnly As Boolean, ByVal selectionOnly As Boolean)
            Dim index As Integer
            If Settlements.Count <= 0 Then Exit Sub

            index = Math.Min(Settlements.Count - 1, stage) 'v.8.600

            ' The band fill is always drawn; point marks are added only when DrawMode is 1.
            If DrawMode = 1 Then Settlements(index).DrawSettlementPointsDV(g, graph, left, top, limitsOnly, selectionOnly)
            Settlements(index).DrawTrianglesSettlement(g, graph, left, top, False, limitsOnly)

        End Sub

        Public Sub DrawSettlementPointPlan_DXY_Arrows(ByRef g As System.Drawing.Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByRef stage As Integer,
                                                      ByVal limitsOnly As Boolean, ByVal selectionOnly As Boolean)
            Dim index As Integer
            If Settlements.Count <= 0 Then Exit Sub

            ' Same clamping as the other draw methods, so the arrows of the final stage are shown
            ' for any later stage number.
            index = Math.Min(Settlements.Count - 1, stage) 'v.8.600

            Settlements(index).DrawSettlementPointsDXY_Arrow(g, graph, left, top, limitsOnly, selectionOnly)

        End Sub


    End Class
End Module
