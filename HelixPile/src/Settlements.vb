' Holds the state shared across the settlement code and defines SettlementPoint. CurrentStageIndex
' and SharedPointList are set by SettlementCollection.SetFrom3Dmodel for its worker threads, and
' ScaleOffsets is the collection those workers fill and from which the drawing code takes its
' selection. SettlementPoint carries a plan position, ground elevation, settlement and horizontal
' displacement, with XML read and write and plan drawing. Shared helpers summarize a point list's
' ranges and displacement, sample points along a line, express points as length ratios, and find
' or drop points near others in plan.
Partial Module Settlements
    ''' <summary>
    ''' Each worker reads it only when it starts running, so it must not change before that worker
    ''' has read it.
    ''' </summary>
    Public CurrentStageIndex As Integer
    ''' <summary>
    ''' Passed by reference to each stage's SetFromWallPerimeters during threaded runs, and reset to
    ''' Nothing before and after.
    ''' </summary>
    Public SharedPointList As List(Of SettlementPoint)
    ''' <summary>
    ''' Worker threads index this instance's Settlements with CurrentStageIndex.
    ''' </summary>
    Public ScaleOffsets As SettlementCollection = New SettlementCollection

    ''' <summary>
    ''' The XML element names differ from the property names (DV for Settlement, ELW0, ELW), so
    ''' WriteToXML and ReadXML must change together.
    ''' </summary>
    Public Class SettlementPoint
        Public Property X As Double
        Public Property Y As Double
        Public Property Z As Double
        Public Property Settlement As Double
        Public Property DisplacementX As Double
        Public Property DisplacementY As Double
        Public Property ElevationWidthStart As Double
        Public Property ElevationWidth As Double
        Public Property BottomModel As Double
        Public Property DXY As Double
        Public Property DIRECTION As Double

        ''' <summary>
        ''' Copies position, elevation and the three elevation fields; Settlement, the
        ''' displacements, DXY and DIRECTION start at 0 in the clone.
        ''' </summary>
        Public Function CloneSimple() As SettlementPoint
            Return New SettlementPoint With {.X = Me.X, .Y = Me.Y, .Z = Me.Z, .BottomModel = Me.BottomModel, .ElevationWidth = Me.ElevationWidth, .ElevationWidthStart = Me.ElevationWidthStart}
        End Function

        ''' <summary>
        ''' Elevation after settlement: Z 12.0 with Settlement 0.05 gives 11.95.
        ''' </summary>
        Public Function getFinalZ() As Double
            Return Z - Settlement
        End Function

#Region "Xml IO"
        ''' <summary>
        ''' Points take their list position as ID; the list is iterated without a Nothing check.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As System.Xml.XmlWriter, ByRef pointList As List(Of SettlementPoint), Optional ByRef listName As String = "SettlementPointList")
            writer.WriteStartElement(listName)
            writer.WriteAttributeString("Count", "")
            Dim index As Integer = -1
            For Each point In pointList
                index += 1
                point.WriteToXML(writer, index, "SettlementPoint")
            Next
            writer.WriteEndElement()
        End Sub

        Public Shared Sub ReadXMLlist(ByRef nodes As System.Xml.XmlNodeList, ByRef pointList As List(Of SettlementPoint))
            ' Replaces the caller's list with a new one through ByRef, discarding existing points,
            ' whereas StageSettlement.ReadXMLlist appends.
            pointList = New List(Of SettlementPoint)
            For Each node As System.Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case "SettlementPoint"
                        Dim point As New SettlementPoint
                        point.ReadXML(node.ChildNodes)
                        pointList.Add(point)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' The displacement components are not among the written values; DXY and DIRECTION are
        ''' stored directly instead.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "SettlementPoint")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("x", X)
            w.WriteElementString("y", Y)
            w.WriteElementString("z", Z)
            w.WriteElementString("DV", Settlement)
            w.WriteElementString("ELW0", ElevationWidthStart)
            w.WriteElementString("ELW", ElevationWidth)
            w.WriteElementString("BottomModel", BottomModel)
            w.WriteElementString("DXY", DXY)
            w.WriteElementString("DIRECTION", DIRECTION)
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Text is converted implicitly under the current culture, so the file must come from a
        ''' culture with the same number format.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As System.Xml.XmlNodeList)
            For Each node As System.Xml.XmlNode In nodes
                Select Case node.LocalName
                    Case "x" : X = node.InnerText
                    Case "y" : Y = node.InnerText
                    Case "z" : Z = node.InnerText
                    Case "DV" : Settlement = node.InnerText
                    Case "ELW0" : ElevationWidthStart = node.InnerText
                    Case "ELW" : ElevationWidth = node.InnerText
                    Case "BottomModel" : BottomModel = node.InnerText
                    Case "DXY" : DXY = node.InnerText
                    Case "DIRECTION" : DIRECTION = node.InnerText
                End Select
            Next
        End Sub
#End Region

        Public Sub DrawPlan(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer)
            ' Maps plan coordinates to pixels, flipping Y so that larger Y appears higher on
            ' screen.
            Dim pixelX As Integer = CInt(left + (X - graph.Xmin) * graph.XScale)
            Dim pixelY As Integer = CInt(top + (graph.Ymax - Y) * graph.YScale)
            GraphDrawing2.DrawSimpleMark(g, pixelX, pixelY, 2, True, 4)
        End Sub

        Public Sub DrawPlan(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByRef markColor As Color)
            Dim pixelX, pixelY As Integer
            ' The alpha comes from CutoffDepth through CInt, and Color.FromArgb accepts only 0 to
            ' 255.
            Dim markPen As New Pen(Color.FromArgb(CInt(UnitConversions.CutoffDepth), markColor.R, markColor.G, markColor.B))
            Dim markBrush As New SolidBrush(markPen.Color)
            pixelX = CInt(left + (X - graph.Xmin) * graph.XScale)
            pixelY = CInt(top + (graph.Ymax - Y) * graph.YScale)
            GraphDrawing2.DrawSimpleMark(g, pixelX, pixelY, 3, True, 4, markPen, markBrush, Nothing)
        End Sub

        Public Sub DrawPlanLims(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer)
            ' Draws only inside the graph window, with inclusive bounds.
            If (graph.Xmin <= X) = True And (X <= graph.Xmax) = True And (Y <= graph.Ymax) = True And (Y >= graph.Ymin) = True Then
                Dim pixelX As Integer = CInt(left + (X - graph.Xmin) * graph.XScale)
                Dim pixelY As Integer = CInt(top + (graph.Ymax - Y) * graph.YScale)
                GraphDrawing2.DrawSimpleMark(g, pixelX, pixelY, 2, True, 4)
            End If
        End Sub

        Public Sub DrawPlanLimits(ByRef g As Graphics, ByRef graph As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByRef markColor As Color)
            If (graph.Xmin <= X) = True And (X <= graph.Xmax) = True And (Y <= graph.Ymax) = True And (Y >= graph.Ymin) = True Then
                Dim pixelX, pixelY As Integer
                Dim markPen As New Pen(Color.FromArgb(CInt(UnitConversions.CutoffDepth), markColor.R, markColor.G, markColor.B))
                Dim markBrush As New SolidBrush(markPen.Color)
                pixelX = CInt(left + (X - graph.Xmin) * graph.XScale)
                pixelY = CInt(top + (graph.Ymax - Y) * graph.YScale)
                GraphDrawing2.DrawSimpleMark(g, pixelX, pixelY, 3, True, 4, markPen, markBrush, Nothing)
            End If
        End Sub

        ''' <summary>
        ''' Both bounds start at 0, so the max is never below 0 and the min never above it, and an
        ''' empty list gives 0 and 0. Example: settlements 0.3 and 1.2 give max 1.2 and min 0.
        ''' </summary>
        Public Sub MaxMinDV(ByRef pointList As List(Of SettlementPoint), ByRef maxValue As Double, ByRef minValue As Double)
            maxValue = 0.0
            minValue = 0.0
            For index As Integer = 0 To pointList.Count - 1
                maxValue = Math.Max(pointList(index).Settlement, maxValue)
                minValue = Math.Min(pointList(index).Settlement, minValue)
            Next
        End Sub

        Public Shared Function MaxDXY(ByRef pointList As List(Of SettlementPoint)) As Double
            Dim maxValue As Double
            ' maxValue starts at the Double default of 0, so an empty list gives 0.
            For index As Integer = 0 To pointList.Count - 1
                maxValue = Math.Max(pointList(index).DXY, maxValue)
            Next
            Return maxValue
        End Function

        Public Shared Sub SetDXYandDirection(ByRef pointList As List(Of SettlementPoint))
            For Each point In pointList
                point.SetDXYandDirection()
            Next
        End Sub

        ''' <summary>
        ''' Magnitude of the displacement components: 3 and 4 give DXY 5. A zero vector keeps
        ''' DIRECTION 0 without calling FindAnglefromX.
        ''' </summary>
        Public Sub SetDXYandDirection()
            DXY = Math.Sqrt(DisplacementX ^ 2 + DisplacementY ^ 2)
            DIRECTION = 0.0
            If DXY <> 0.0 Then
                DIRECTION = GeometryHelpers.FindAnglefromX(DisplacementX, DisplacementY, 0.0, 0.0)
            End If
        End Sub

        ''' <summary>
        ''' Always includes both end nodes and places interior points every spacing along the plan
        ''' distance, interpolating Z linearly, so the last gap may be shorter. Example: length 10
        ''' and spacing 4 give positions 0, 4, 8, 10. Coincident nodes give only the two end points.
        ''' </summary>
        Public Shared Function GenerateSettlementPointsAlongLinePlan(ByRef startNode As NodeTools.Node, ByRef endNode As NodeTools.Node, ByRef spacing As Double) As List(Of SettlementPoint)
            Dim distance As Double = GeometryHelpers.Node_DistancePlan(startNode, endNode)
            Dim pointList As New List(Of SettlementPoint)
            pointList.Add(New SettlementPoint With {.X = startNode.X, .Y = startNode.Y, .Z = startNode.Z})
            Dim position As Double = spacing
            Do While position < distance
                Dim pointX As Double = startNode.X + position / distance * (endNode.X - startNode.X)
                Dim pointY As Double = startNode.Y + position / distance * (endNode.Y - startNode.Y)
                Dim pointZ As Double = startNode.Z + position / distance * (endNode.Z - startNode.Z)
                pointList.Add(New SettlementPoint With {.X = pointX, .Y = pointY, .Z = pointZ})
                position += spacing
            Loop
            pointList.Add(New SettlementPoint With {.X = endNode.X, .Y = endNode.Y, .Z = endNode.Z})
            Return pointList
        End Function

        ''' <summary>
        ''' Each ratio is the plan distance from the first point over the first-to-last distance, so
        ''' points along the line run from 0 to 1: points at 0, 4 and 10 give 0, 0.4 and 1. When the
        ''' first and last points coincide, the arrays are left untouched.
        ''' </summary>
        Public Shared Sub GenerateRatioPointsFromStartLinearPlan(ByRef pointList As List(Of SettlementPoint), ByRef ratios() As Double, ByRef settlements() As Double, ByRef displacementsX() As Double)
            If pointList IsNot Nothing AndAlso pointList.Count >= 1 Then
                Dim lastIndex As Integer = pointList.Count - 1
                Dim totalLength As Double = Math.Sqrt((pointList(lastIndex).X - pointList(0).X) ^ 2 + (pointList(lastIndex).Y - pointList(0).Y) ^ 2)
                If totalLength <> 0.0 Then
                    ReDim ratios(lastIndex)
                    ReDim settlements(lastIndex)
                    ReDim displacementsX(lastIndex)
                    For index As Integer = 0 To lastIndex
                        ratios(index) = Math.Sqrt((pointList(index).X - pointList(0).X) ^ 2 + (pointList(index).Y - pointList(0).Y) ^ 2) / totalLength
                        settlements(index) = pointList(index).Settlement
                        displacementsX(index) = pointList(index).DisplacementX
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Same ratio scheme as above, paired with each point's ElevationWidth.
        ''' </summary>
        Public Shared Sub GenerateRatioPointsFromStartLinearPlanDrawDown(ByRef pointList As List(Of SettlementPoint), ByRef ratios() As Double, ByRef elevations() As Double)
            If pointList IsNot Nothing AndAlso pointList.Count >= 1 Then
                Dim lastIndex As Integer = pointList.Count - 1
                Dim totalLength As Double = Math.Sqrt((pointList(lastIndex).X - pointList(0).X) ^ 2 + (pointList(lastIndex).Y - pointList(0).Y) ^ 2)
                If totalLength <> 0.0 Then
                    ReDim ratios(lastIndex)
                    ReDim elevations(lastIndex)
                    For index As Integer = 0 To lastIndex
                        ratios(index) = Math.Sqrt((pointList(index).X - pointList(0).X) ^ 2 + (pointList(index).Y - pointList(0).Y) ^ 2) / totalLength
                        elevations(index) = pointList(index).ElevationWidth
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Walks the new list backwards so RemoveAt does not shift unvisited entries, dropping each
        ''' point within tolerance, inclusive, of any existing point in plan; points in the new list
        ''' are not compared with each other.
        ''' </summary>
        Public Shared Sub RemoveDuplicateNodesInNewListPT(ByRef existingList As List(Of SettlementPoint), ByRef newList As List(Of SettlementPoint), ByRef tolerance As Double)
            If newList IsNot Nothing AndAlso newList.Count <> 0 AndAlso existingList IsNot Nothing AndAlso existingList.Count <> 0 Then
                For index As Integer = newList.Count - 1 To 0 Step -1
                    If newList(index).FindPointInPlanZone(existingList, tolerance) Then
                        newList.RemoveAt(index)
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' Inclusive plan-distance test that stops at the first match.
        ''' </summary>
        Public Function FindPointInPlanZone(ByRef pointList As List(Of SettlementPoint), ByRef tolerance As Double) As Boolean
            If pointList Is Nothing Then Return False
            If pointList.Count = 0 Then Return False
            For index As Integer = 0 To pointList.Count - 1
                If Math.Sqrt((X - pointList(index).X) ^ 2 + (Y - pointList(index).Y) ^ 2) <= tolerance Then
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Uses exact equality on X and Y, so values that differ by rounding noise do not match; a
        ''' missing or empty list returns Nothing rather than an empty list.
        ''' </summary>
        Public Function FindPointIndexListPlan(ByRef point As SettlementPoint, ByRef pointList As List(Of SettlementPoint)) As List(Of Integer)
            If pointList Is Nothing Then Return Nothing
            If pointList.Count = 0 Then Return Nothing
            Dim indices As New List(Of Integer)
            For index As Integer = 0 To pointList.Count - 1
                If point.X = pointList(index).X And point.Y = pointList(index).Y Then
                    indices.Add(index)
                End If
            Next
            Return indices
        End Function

        ''' <summary>
        ''' Rounds both coordinates to the given decimals before comparing: with 2 decimals, 1.004
        ''' and 1.001 both become 1.0 and match.
        ''' </summary>
        Public Function FindPointIndexListPlan(ByRef point As SettlementPoint, ByRef pointList As List(Of SettlementPoint), ByVal decimals As Integer) As List(Of Integer)
            If pointList Is Nothing Then Return Nothing
            If pointList.Count = 0 Then Return Nothing
            Dim indices As New List(Of Integer)
            For index As Integer = 0 To pointList.Count - 1
                If Math.Round(point.X, decimals) = Math.Round(pointList(index).X, decimals) And Math.Round(point.Y, decimals) = Math.Round(pointList(index).Y, decimals) Then
                    indices.Add(index)
                End If
            Next
            Return indices
        End Function

        ''' <summary>
        ''' Collects the indices of points whose plan distance is at least distance, that is, those
        ''' outside the zone: with distance 5, points 5 or more away are kept.
        ''' </summary>
        Public Function FindPointIndexListPlanWithinZone(ByRef point As SettlementPoint, ByRef pointList As List(Of SettlementPoint), ByRef distance As Double) As List(Of Integer)
            If pointList Is Nothing Then Return Nothing
            If pointList.Count = 0 Then Return Nothing
            Dim indices As New List(Of Integer)
            For index As Integer = 0 To pointList.Count - 1
                If Math.Sqrt((point.X - pointList(index).X) ^ 2 + (point.Y - pointList(index).Y) ^ 2) >= distance Then
                    indices.Add(index)
                End If
            Next
            Return indices
        End Function
    End Class
End Module
