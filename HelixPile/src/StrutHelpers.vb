Partial Module StrutHelpers
    ''' <summary>
    ''' Removes the strut at StrutIndex, then any splays and strut-to-strut links that depend on its
    ''' tag. An exception in these steps is swallowed, and the regeneration steps below still run.
    ''' </summary>
    Public Sub Delete_Strut3D(ByRef StrutList As List(Of Strut), ByRef StrutIndex As Integer, RegenStrutsToStru As Boolean, ByRef MyFoundationAnalysisAndDesign As CountryLookup.ProjectModel, Optional DoRegen As Boolean = True)
        Try
            ' The tag is read before RemoveAt, because afterward the index no longer points at
            ' this strut.
            Dim StrutName As String = StrutList(StrutIndex).Tag
            StrutList.RemoveAt(StrutIndex)
            'Then we should Delete all self connected IP of this strut !!!
            MyFoundationAnalysisAndDesign.RemoveNonConnectedStrutSplaysAndStrutsToStruts(StrutName)
        Catch ex As Exception
        End Try
        If DoRegen Then
            ' Rebuilds every connection in the project; this is skipped when DoRegen is False.
            ConnectionLayout.ConnectionRegenerator.RegenAll(False, MyFoundationAnalysisAndDesign)
        End If
        If RegenStrutsToStru Then
            MyFoundationAnalysisAndDesign.UpdateSupportsInModel(False)
        End If
    End Sub
    Partial Public Class Strut
        Public HYDcomponents As New List(Of HydraulicComponent)
        Public Const NoneType = 0
        Public LengthPTS As New List(Of NodeSupport.Node)
        Public AttachedStartPlateTag As String = ""
        Public AttachedEndPlateTag As String = ""
        Public EndConnectionItemTag As String = ""
        Public ConnectEndItemType As Integer = 0
        Public StartConnectionItemTag As String = ""
        Public ConnectStartItemType As Integer = 0
        Public TimeLineActiveState As Integer = 0
        Public PlanNodes As New List(Of NodeTools.Node)
        ''' <summary>
        ''' Each entry carries its stage number in MyN, which DeleteStage and InsertStage renumber
        ''' so it stays in step with IsActive.
        ''' </summary>
        Public StageProperties As New List(Of SoilReinforcement.SupportStage)
        Public StartConnectionFixity As Integer = 0
        Public EndConnectionFixity As Integer = 0
        Public ElevationOne As Double = BinaryResources.GetDouble(8)
        Public ElevationTwo As Double = BinaryResources.GetDouble(8)
        Public MyConnect As New List(Of SupportElements.ElementConnector)

        Public Sub New()
            Me.Name = ""
            Me.Tag = ""
        End Sub
        ''' <summary>
        ''' SetTag receives SegmentCount by reference, so creating a tagged strut advances the
        ''' project's counter.
        ''' </summary>
        Public Sub New(ByVal SetTag As Boolean, ByRef FoundationProject As CountryLookup.ProjectModel)
            Me.Name = ""
            Me.Tag = ""
            If SetTag Then
                Me.SetTag(FoundationProject.SegmentCount)
            End If
        End Sub
        Public Sub New(ByVal SetTag As Boolean, ByRef CurrentSetRef As Integer)
            Me.Name = ""
            Me.Tag = ""
            If SetTag Then
                Me.SetTag(CurrentSetRef)
            End If
        End Sub

        ''' <summary>
        ''' Each strut is copied into a new instance through CopyTo, and list order is kept.
        ''' </summary>
        Shared Function CloneList(ByRef T As List(Of Strut)) As List(Of Strut)
            CloneList = New List(Of Strut)
            For Each OldStrut In T
                Dim NewStrut As New Strut
                OldStrut.CopyTo(NewStrut, True)
                CloneList.Add(NewStrut)
            Next
        End Function


        ''' <summary>
        ''' Grows IsActive to CurrentMaxStage+1 entries, and each new stage copies the last existing
        ''' one. For example, an upper bound of 2 with CurrentMaxStage 5 fills entries 3 to 5 with
        ''' IsActive(2). A smaller CurrentMaxStage truncates the array, as ReDim Preserve does.
        ''' </summary>
        Public Sub AddStage(ByRef CurrentMaxStage As Integer)
            Dim NOfStage = IsActive.GetUpperBound(0)
            ReDim Preserve IsActive(CurrentMaxStage)
            ' An empty array has an upper bound of -1, so its new entries keep the default False.
            If NOfStage >= 0 Then
                For i As Integer = NOfStage + 1 To CurrentMaxStage
                    IsActive(i) = IsActive(NOfStage)
                Next
            End If
        End Sub
        Shared Sub AddStage(ByRef CurrentMaxStage As Integer, ByRef T As List(Of Strut))
            If Not T Is Nothing Then
                For Each Load In T
                    Load.AddStage(CurrentMaxStage)
                Next
            End If
        End Sub
        Public Sub DeleteStage(ByRef StageIndex As Integer)
            Dim NOfStage As Integer = IsActive.GetUpperBound(0)
            ' The only remaining stage is never removed, and an index outside the array is
            ' ignored.
            If NOfStage = 0 Then Exit Sub
            If StageIndex < 0 Or StageIndex > NOfStage Then Exit Sub

            GeometryHelpers.Array_RemoveItem(IsActive, StageIndex)
            ' Walks backwards so that RemoveAt does not skip the entry that slides into the freed
            ' slot. Properties of the deleted stage are removed, and those of later stages shift
            ' down by one.
            For i As Integer = StageProperties.Count - 1 To 0 Step -1
                If StageProperties(i).MyN = StageIndex Then
                    StageProperties.RemoveAt(i)
                ElseIf StageProperties(i).MyN > StageIndex Then
                    StageProperties(i).MyN -= 1
                End If
            Next
        End Sub
        Shared Sub DeleteStage(ByRef StageIndex As Integer, ByRef T As List(Of Strut))
            If Not T Is Nothing Then
                For Each Load In T
                    Load.DeleteStage(StageIndex)
                Next
            End If
        End Sub
        Shared Sub InsertStage(ByRef StageIndex As Integer, ByRef MaximumStageCount As Integer, ByRef T As List(Of Strut))
            If Not T Is Nothing Then
                For Each Load In T
                    Load.InsertStage(StageIndex, MaximumStageCount)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Insert a Stage 
        ''' </summary>
        Public Sub InsertStage(ByRef StageIndex As Integer, ByRef MaximumStageCount As Integer)
            ' Pads IsActive out to MaximumStageCount first, then duplicates the state of
            ' StageIndex at that index. StageIndex must lie within the array.
            Dim NOfStage As Integer = IsActive.GetUpperBound(0)
            If NOfStage < MaximumStageCount Then
                For i As Integer = NOfStage + 1 To MaximumStageCount
                    Me.AddStage(MaximumStageCount)
                Next
            End If
            GeometryHelpers.Array_InsertPoint(IsActive, IsActive(StageIndex), StageIndex)
            For Each Stage In StageProperties
                ' Properties at or after the insertion point move up one, so they stay with the
                ' stage they belonged to.
                If Stage.MyN >= StageIndex Then Stage.MyN += 1
            Next
        End Sub
        Public Sub SetTag(ByRef CurrentSetRef As Integer)
            ' For example, a counter of 12 gives "SP3D_12" and leaves the counter at 13.
            Me.Tag = "SP3D_" & CurrentSetRef
            CurrentSetRef += 1
        End Sub
        Public Sub DrawPlan(ByRef CurrentStage As Integer,
                            ByRef curRDraw As Double,
                            ByRef g As Drawing.Graphics,
                            ByRef Bh As List(Of NodeTools.Node),
                            ByRef MyColors As GraphDrawing2.GraphSettings,
                            ByRef MyArrowCap As ProjectInfoHelper.ProjectInfo2,
                            ByRef w As Integer, ByRef h As Integer,
                            ByRef xleft As Double, ByRef Ytop As Double,
                            ByRef MaxX As Double, ByRef MinX As Double, ByRef MaxY As Double,
                            ByRef MinY As Double,
                            ByRef OnlyDrawVisible As Boolean,
                            ByRef AllStru3Ds As List(Of WalerAnalysis.Waler), ByRef AllWallPerim As List(Of WallModel.WallPerimeter),
                             ByRef AllSTRUPerims As List(Of Perimeters2.Perimeter), ByRef w_NORMPerim_DIST As List(Of GeometryHelpers.NodeWithLayers),
                                ByRef AllLayerIsActive() As Boolean, ByRef ShowLayer As Boolean,
                             ByRef IsPlanRelatedDrawing As Boolean, ByRef DoReference As Boolean, ByRef MyFoundationAnalysisAndDesign As CountryLookup.ProjectModel)
            ' Draws only when the strut is active at CurrentStage. A missing Geometry first gets a
            ' PathShape built from four zeros.
            If SupportIsActive(CurrentStage, AllWallPerim, AllStru3Ds, MyFoundationAnalysisAndDesign.DesignSections) Then
                If Me.Geometry Is Nothing Then Me.Geometry = New PathDetection.PathShape(0, 0, 0, 0)
                Me.DrawPlan_3DStrut(g, MyFoundationAnalysisAndDesign.Nodes, MyColors, MyArrowCap, w, h, xleft, Ytop, MaxX, MinX, curRDraw, BinaryResources.GetDouble(8), True, AllStru3Ds, CurrentStage, AllLayerIsActive, ShowLayer, IsPlanRelatedDrawing, AllWallPerim, DoReference, MyFoundationAnalysisAndDesign)
            End If
        End Sub
    End Class

End Module
