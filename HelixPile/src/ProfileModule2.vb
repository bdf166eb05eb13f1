' Region2 models a closed polygon outline as an ordered list of data points, with a cached
' bounding box and a mesh density. Outlines are built from coordinate arrays, then moved,
' rescaled, cloned, drawn with GDI+ and written to or read from XML. Any method that changes
' points calls SetMinMaxXY so the bounds stay in step with them. Draw also stores the outline's
' pixel path in Detection, so hit testing through ReturnDetectedList only reflects regions that
' have been drawn since their last change.
Imports System.Drawing.Drawing2D
Imports System.Xml

Module ProfileModule2

    Public Class Region2
        Public Name As String
        Public Points As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint)
        Public Detection As PathDetection.PathShape = New PathDetection.PathShape()
        Public xMin As Double
        Public Xmax As Double
        Public yMin As Double
        Public yMax As Double
        ''' <summary>
        ''' The default mesh density comes from a resource lookup and is later scaled together with
        ''' the lengths in ModifyUnits.
        ''' </summary>
        Public MeshDensity As Double = BinaryResources.GetDouble(9)

        ''' <summary>
        ''' The stored points are never left in the order that Path_IsClockWise reports as
        ''' clockwise. For example, clockwise input A,B,C is stored as C,B,A. yValues must be at
        ''' least as long as xValues, or the indexing throws.
        ''' </summary>
        Public Sub SetFromLine(ByRef xValues As Double(), ByRef yValues As Double())
            xValues.GetUpperBound(0)
            Points.Clear()
            If GeometryHelpers.Path_IsClockWise(xValues, yValues) Then
                For i As Integer = xValues.GetUpperBound(0) To 0 Step -1
                    Points.Add(New GraphDrawing2.DataPoint With {.X = xValues(i), .Y = yValues(i)})
                Next
            Else
                For i As Integer = 0 To xValues.GetUpperBound(0)
                    Points.Add(New GraphDrawing2.DataPoint With {.X = xValues(i), .Y = yValues(i)})
                Next
            End If
            SetMinMaxXY()
        End Sub

        Public Sub SetFromExistingPTS(ByRef first As Integer, ByRef last As Integer, Optional ByRef stepValue As Integer = 1)
            SetMinMaxXY()
        End Sub

        ''' <summary>
        ''' A Nothing input yields an empty list rather than Nothing, and every region is copied
        ''' through Clone.
        ''' </summary>
        Public Shared Function CloneList(ByRef regions As List(Of Region2)) As List(Of Region2)
            Dim result As New List(Of Region2)
            If regions IsNot Nothing Then
                For Each region As Region2 In regions
                    result.Add(region.Clone())
                Next
            End If
            Return result
        End Function

        ''' <summary>
        ''' Each point is copied into a new DataPoint, so moving the copy leaves the original alone.
        ''' Detection is not copied, so the copy has no hit-test path until it is drawn.
        ''' </summary>
        Public Function Clone() As Region2
            Dim copy As New Region2
            copy.Name = Name
            For Each p As GraphDrawing2.DataPoint In Points
                copy.Points.Add(New GraphDrawing2.DataPoint With {.X = p.X, .Y = p.Y})
            Next
            copy.Xmax = Xmax
            copy.xMin = xMin
            copy.yMax = yMax
            copy.yMin = yMin
            copy.MeshDensity = MeshDensity
            Return copy
        End Function

        ''' <summary>
        ''' Points are shifted in place and the bounds recomputed. The Detection path keeps its old
        ''' position until the next Draw.
        ''' </summary>
        Public Sub Move(ByRef dx As Double, ByRef dy As Double)
            For Each p As GraphDrawing2.DataPoint In Points
                p.X += dx
                p.Y += dy
            Next
            SetMinMaxXY()
        End Sub

        ''' <summary>
        ''' This overload converts only the given soil zones, one by one, and touches no region.
        ''' </summary>
        Public Shared Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef z As List(Of SoilModel.SoilZone))
            For Each zone As SoilModel.SoilZone In z
                zone.ModifyUnits(U)
            Next
        End Sub

        ''' <summary>
        ''' Coordinates, bounds and mesh density are all multiplied by the length factor U.L. For
        ''' example, L = 1000 turns point (1.5, 2) into (1500, 2000). The bounds are scaled directly
        ''' rather than recomputed.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion)
            For Each p As GraphDrawing2.DataPoint In Points
                p.X *= U.L
                p.Y *= U.L
            Next
            xMin *= U.L
            yMax *= U.L
            Xmax *= U.L
            yMin *= U.L
            MeshDensity *= U.L
        End Sub

        ''' <summary>
        ''' Data coordinates are mapped to pixels, with Y flipped because screen Y grows downward.
        ''' For example, Ymax 10, Y 4, YScale 20 and offsetY 5 give pixel Y 5 + 6 × 20 = 125. An
        ''' empty region draws nothing and keeps its previous Detection path.
        ''' </summary>
        Public Sub Draw(ByRef g As Graphics, ByRef mode As Integer, ByRef settings As GraphDrawing2.GraphSettings, ByRef offsetX As Double, ByRef offsetY As Double)
            If Points.Count > 0 Then
                Dim outline As New GraphicsPath()
                Dim pts As PointF() = New PointF(Points.Count - 1) {}
                Dim outlinePen As Pen
                For i As Integer = 0 To Points.Count - 1
                    pts(i).X = CSng(offsetX + (Points(i).X - settings.Xmin) * settings.XScale)
                    pts(i).Y = CSng(offsetY + (settings.Ymax - Points(i).Y) * settings.YScale)
                Next
                outline.AddLines(pts)
                outline.CloseFigure()
                outlinePen = New Pen(Color.Black)
                outlinePen.DashStyle = DashStyle.Dash
                ' The dash style actually used is the resource value cast to DashStyle.
                outlinePen.DashStyle = CType(BinaryResources.GetInt(15), DashStyle)
                g.DrawPath(outlinePen, outline)
                ' A fresh path replaces the old one, so later hit tests match exactly what was
                ' just drawn.
                Detection.Path = New GraphicsPath()
                Detection.Path.AddPath(outline, False)
            End If
        End Sub

        ''' <summary>
        ''' The bounds are seeded from the first point and then widened by scanning every point.
        ''' With no points, the previous bounds are kept.
        ''' </summary>
        Public Sub SetMinMaxXY()
            If Points.Count > 0 Then
                Xmax = Points(0).X
                yMax = Points(0).Y
                xMin = Points(0).X
                yMin = Points(0).Y
                If Points.Count > 1 Then
                    For i As Integer = 0 To Points.Count - 1
                        Xmax = Math.Max(Xmax, Points(i).X)
                        yMax = Math.Max(yMax, Points(i).Y)
                        xMin = Math.Min(xMin, Points(i).X)
                        yMin = Math.Min(yMin, Points(i).Y)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' Regions are written in list order, and each one's zero-based position becomes its ID.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As XmlWriter, ByRef elementName As String, ByRef regions As List(Of Region2))
            writer.WriteStartElement(elementName)
            writer.WriteStartAttribute(TextDecoder.Decode("", 58156), TextDecoder.Decode("", 58575))
            Dim i As Integer = -1
            For Each region As Region2 In regions
                i += 1
                region.WriteToXML(writer, i)
            Next
            writer.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Because regions is ByRef, a list created here for a Nothing argument is returned to the
        ''' caller. Regions read from matching nodes are appended to whatever the list already
        ''' holds, and other nodes are skipped.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As XmlNodeList, ByRef regions As List(Of Region2))
            If regions Is Nothing Then
                regions = New List(Of Region2)
            End If
            For Each node As XmlNode In nodes
                Dim nodeName As String = node.LocalName
                If nodeName = TextDecoder.Decode("", 60527) Then
                    Dim region As New Region2
                    With region
                        .ReadXML(node.ChildNodes)
                    End With
                    regions.Add(region)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Numbers are written with CStr and read back with CDbl, both in the current culture. A
        ''' file written under one decimal separator may therefore fail to parse under another.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 59158))
            w.WriteStartAttribute(TextDecoder.Decode("", 61311), ID)
            w.WriteElementString(TextDecoder.Decode("", 57592), Name)
            XmlStore.WriteDpointListToXML(w, Points, TextDecoder.Decode("", 63562), TextDecoder.Decode("", 59448))
            w.WriteElementString(TextDecoder.Decode("", 58154), CStr(xMin))
            w.WriteElementString(TextDecoder.Decode("", 62288), CStr(Xmax))
            w.WriteElementString(TextDecoder.Decode("", 62901), CStr(yMin))
            w.WriteElementString(TextDecoder.Decode("", 62129), CStr(yMax))
            w.WriteElementString(TextDecoder.Decode("", 58684), CStr(MeshDensity))
            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Unrecognised child elements are ignored. When the region has points, the stored bounds
        ''' are overwritten by the final SetMinMaxXY, so the point list wins over the saved min and
        ''' max values.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As XmlNodeList)
            For Each node As XmlNode In nodes
                Dim nodeName As String = node.LocalName
                Select Case nodeName
                    Case TextDecoder.Decode("", 57548)
                        Name = node.InnerText
                    Case TextDecoder.Decode("", 63642)
                        XmlStore.ReadDpointListFromXML(node, Points)
                    Case TextDecoder.Decode("", 58343)
                        xMin = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 59112)
                        Xmax = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 60958)
                        yMin = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 57556)
                        yMax = CDbl(node.InnerText)
                    Case TextDecoder.Decode("", 61691)
                        MeshDensity = CDbl(node.InnerText)
                End Select
            Next
            SetMinMaxXY()
        End Sub

        ''' <summary>
        ''' The result lists the indices of regions whose Detection reports a hit. For example, hits
        ''' on the second and third of three regions give {1, 2}. When there are no regions or no
        ''' hits, the result is Nothing, never an empty list.
        ''' </summary>
        Public Shared Function ReturnDetectedList(ByRef x As Integer, ByRef y As Integer, ByRef regions As List(Of Region2)) As List(Of Integer)
            If regions.Count = 0 Then
                Return Nothing
            Else
                Dim detected As New List(Of Integer)
                Dim i As Integer = -1
                For Each region As Region2 In regions
                    i += 1
                    If region.Detection.IsDetected(x, y) Then
                        detected.Add(i)
                    End If
                Next
                If detected.Count > 0 Then
                    Return detected
                Else
                    Return Nothing
                End If
            End If
        End Function

        ''' <summary>
        ''' An x outside the cached bounds is rejected at once: with xMin 0 and Xmax 10, x = 12
        ''' returns False. Otherwise the answer comes from Inter_ClosedPath_MultiYatX, and any
        ''' exception it raises is turned into False.
        ''' </summary>
        Public Function IsIntersected(ByRef x As Double) As Boolean
            Dim yValues As Double() = Nothing
            Try
                If x < xMin Or x > Xmax Then
                    Return False
                End If
                Return GeometryHelpers.Inter_ClosedPath_MultiYatX(Points, yValues, x, False)
            Catch ex As Exception
                Return False
            End Try
        End Function
    End Class

End Module
