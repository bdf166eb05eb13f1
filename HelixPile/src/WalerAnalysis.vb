Imports System.Xml

Partial Module WalerAnalysis

    ' Angle tolerance (rad) within which connected walers count as one straight run
    ' (ListOfConnectedWalesFrom); 0.05 rad as that routine's own example gives.
    Public Const avc As Double = 0.05

    ''' <summary>
    ''' Copies a HydSegment's type, lengths, end nodes and joint flags into target. When target is
    ''' Nothing a new segment is created first, and because target is ByRef the caller's variable
    ''' then holds it. source must not be Nothing, since its members are read directly. The end
    ''' nodes come from Clone(True) rather than plain assignment, so target receives whatever
    ''' objects Clone returns instead of the source's own node references.
    ''' </summary>
    Public Sub copyHYDwaleSeg(ByRef source As HydSegment, ByRef target As HydSegment)
        If target Is Nothing Then
            target = New HydSegment()
        End If
        target.Type = source.Type
        target.LeftLength = source.LeftLength
        target.RightLength = source.RightLength
        target.NodeStart = source.NodeStart.Clone(True)
        target.NodeEnd = source.NodeEnd.Clone(True)
        target.JointEnd_Free = source.JointEnd_Free
        target.JointStart_Free = source.JointStart_Free
    End Sub

    Public Class LoadingPattern
        Public DSindex As Integer
        Public PatternIndex As Integer
        Public Elevation1 As Double
        Public Elevation2 As Double
    End Class

    Partial Public Class Waler
        Public Name As String
        Public SP_Index As Integer

        Public IsCapBeam As Boolean
        ''' <summary>
        ''' These lists are created with each Waler, so callers can add to them without testing for
        ''' Nothing.
        ''' </summary>
        Public Connections As New List(Of HydWaleInsertArgs)
        Public Segments As New List(Of HydSegment)
        Public HYDcomponents As New List(Of HydComponent)
        Public UseWallSegment As Boolean
        Public AutoZ As Boolean
        Public StartPT As New Perimeters2.PerimeterPoint
        Public EndPT As New Perimeters2.PerimeterPoint
        Public StartRestraintMode As Integer
        Public StartRestraintValue As Integer
        Public StartRestraintPosition As Integer
        Public EndRestraintMode As Integer
        Public EndRestraintValue As Integer
        Public RP2 As Integer
        Public UserActive As Boolean
        Public nNodes As Integer = BinaryResources.GetInt(41)
        Public UseLoadingPatters As Boolean
        Public LoadingPatterns As New List(Of LoadingPattern)
        Public VerticalSpacingOption As Integer
        Public VerticalSpacingUser As Double
        Public LpinOffsetStart As Double
        Public LpinOffsetEnd As Double
        Public LocationList As New List(Of Double)
        Public EndJointUseMainType As Boolean = False

        Public deltaInterface As Double

        Public LoadAnalysisMode As Integer = 0

        Public ConnectedBracingLineTag As String
        Public X_START As New NodeTools.Node(False)
        Public X_END As New NodeTools.Node(False)
        Public UseCustomAngle As Boolean
        Public CustomAngle As Double
        Public ConnectionTypeToStartWaler As Integer
        Public ConnectionTypeToEndWaler As Integer
        ''' <summary>
        ''' These two negative codes cannot collide with DefaultMode, FixPointLocked and
        ''' FixPointGuided (0, 1 and 2), so one integer can hold any of the five values.
        ''' </summary>
        Public Const FixPointNearWall As Integer = -3
        Public Const FixPointBelowWaler As Integer = -2
        Public StartFixPointType As Integer
        Public EndFixPointType As Integer
        Public Const DefaultMode As Integer = 0
        Public Const FixPointLocked As Integer = 1
        Public Const FixPointGuided As Integer = 2
        Public ActiveStageIndex As Integer = 0
        Public ExtendWalerStartType As Integer = 0
        Public ExtendWalerEndType As Integer = 0
        Public Const DoubleArrayXml As Integer = 0
        Public ExtendStartToWalerTag As String = ""
        Public ExtendEndToWalerTag As String = ""
        Public StrutPositionAnalysis As Integer = 0

        Public ConnectionStartIsFixed As Boolean = False
        Public ConnectionEndIsFixed As Boolean = False
#Region "Offset From Wall"
        Public OffsetFromWallType As Integer = 0
        Public OffsetFromWall As Double = BinaryResources.GetDouble(8)

#End Region

        ''' <summary>
        ''' Fills VerticalSpacingUser from the resource table and does not allocate IsActive. With
        ''' assignTag, the project's BearingPlateCount is passed by reference into SetTag, so the
        ''' project counter advances by one for each tagged waler.
        ''' </summary>
        Public Sub New(ByVal assignTag As Boolean, ByRef project As CountryLookup.ProjectModel)
            VerticalSpacingUser = BinaryResources.GetDouble(11)
            If assignTag Then
                SetTag(project.BearingPlateCount)
            End If
        End Sub

        ''' <summary>
        ''' Allocates IsActive with indexes 0 to stageCount, so stageCount 3 gives four entries, all
        ''' False until set. Unlike the other constructor, this one leaves VerticalSpacingUser
        ''' unfilled.
        ''' </summary>
        Public Sub New(ByVal assignTag As Boolean, ByVal stageCount As Integer, ByRef project As CountryLookup.ProjectModel)
            IsActive = New Boolean(stageCount) {}
            If assignTag Then
                SetTag(project.BearingPlateCount)
            End If
        End Sub

        ''' <summary>
        ''' The tag is a fixed decoded prefix followed by the counter's current value. The counter
        ''' is then incremented through the reference, so the next waler gets the next number: a
        ''' counter of 3 gives a tag ending in 3 and leaves 4.
        ''' </summary>
        Public Sub SetTag(ByRef counter As Integer)
            Tag = TextDecoder.Decode("", 62941) & CStr(counter)
            counter = counter + 1
        End Sub

        ''' <summary>
        ''' With no IsActive array, the waler counts as active in every stage. Otherwise, stages
        ''' past the array's end reuse its last entry: for indexes 0 to 3, stage 7 reads
        ''' IsActive(3). Only the upper end is clamped, so stage must not be negative.
        ''' </summary>
        Public Function GetActiveState(ByRef stage As Integer) As Boolean
            If IsActive Is Nothing Then
                Return True
            Else
                Dim index As Integer = IsActive.GetUpperBound(0)
                index = Math.Min(stage, index)
                Return IsActive(index)
            End If
        End Function

        ''' <summary>
        ''' Returns -1 when no stage from 0 to lastStage is active, or when lastStage is negative.
        ''' When IsActive is Nothing the result is 0.
        ''' </summary>
        Public Function GetFirstActiveStage(ByRef lastStage As Integer) As Integer
            For stage As Integer = 0 To lastStage
                If GetActiveState(stage) Then
                    Return stage
                End If
            Next
            Return -1
        End Function

        ''' <summary>
        ''' Finds the first inactive stage at or after the first active one. For IsActive {False,
        ''' True, True, False} and lastStage 3, the first active stage is 1 and the result is 3.
        ''' When IsActive is Nothing the result is always -1, because every stage then counts as
        ''' active.
        ''' </summary>
        Public Function GetFirstDeactivatedStage(ByRef lastStage As Integer) As Integer
            Dim firstActive As Integer = GetFirstActiveStage(lastStage)
            If firstActive < 0 Then
                Return -1
            Else
                For stage As Integer = firstActive To lastStage
                    If Not GetActiveState(stage) Then
                        Return stage
                    End If
                Next
                Return -1
            End If
        End Function

        ''' <summary>
        ''' Differs from GetActiveState in two ways. A missing array means inactive. An index below
        ''' zero, from a negative stage or an empty array whose upper bound is -1, returns False
        ''' instead of throwing.
        ''' </summary>
        Public Function IsActiveGeneral(ByRef stage As Integer) As Boolean
            If IsActive Is Nothing Then
                Return False
            Else
                Dim index As Integer = Math.Min(stage, IsActive.GetUpperBound(0))
                If index < 0 Then
                    Return False
                Else
                    Return IsActive(index)
                End If
            End If
        End Function

        Public Function StartNodeId() As Integer
            Return StartPT.NodeIndex
        End Function

        Public Function EndNodeId() As Integer
            Return EndPT.NodeIndex
        End Function

        Public Function IsVar1() As Boolean
            Return StartPT.IsVAR
        End Function

        Public Function IsVar2() As Boolean
            Return EndPT.IsVAR
        End Function

        ''' <summary>
        ''' Writes one element carrying listName as an attribute, then one child per waler with a
        ''' shared element name and a zero-based position. index starts at -1 and is incremented
        ''' before use, so the first waler gets 0. An empty list still writes the element with only
        ''' its attribute.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As XmlWriter, ByRef elementName As String, ByRef listName As String, ByRef walers As List(Of Waler))
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 62773), listName)
            Dim index As Integer = -1
            For Each item As Waler In walers
                index += 1
                item.WriteToXML(writer, TextDecoder.Decode("", 63504), index)
            Next
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' The list is cleared first, so its contents are replaced rather than appended to. Only
        ''' nodes whose LocalName equals the fixed waler name are read; other nodes are skipped.
        ''' Walers are built with assignTag False, so the project's counter is left alone and
        ''' ReadXML fills each waler from that node's children.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef walers As List(Of Waler), ByRef project As CountryLookup.ProjectModel)
            walers.Clear()
            For Each node As XmlNode In nodes
                If node.LocalName = TextDecoder.Decode("", 61042) Then
                    Dim newWaler As New Waler(False, project)
                    newWaler.ReadXML(node.ChildNodes)
                    walers.Add(newWaler)
                End If
            Next
        End Sub

    End Class

End Module
