''' <summary>
''' Keeps perimeters as ordered lists of points, each pointing at a node by position and tag in
''' either a general node list or a layered node list, with a flag saying whether the last point
''' joins back to the first. Geometry methods first resolve each point to coordinates through its
''' IsVAR flag and index, then optionally offset the path, then measure, test or draw it. Other
''' methods keep point references consistent when nodes are deleted, renumbered or reloaded, merge
''' two perimeters that share end nodes, and read and write everything as XML. The shared tag
''' counter is saved with the list and restored before the perimeters are read, so tags assigned
''' afterwards continue past the saved ones. Node indexes must be valid for the node lists before
''' any geometry call; PassIndexesToPoints rebuilds them from tags.
''' </summary>
Module Perimeters2

Public Class Perimeter
    Public Name As String
    ''' <summary>
    ''' Each entry refers to a node: IsVAR picks the list, NodeIndex the position in it, NodeTag the
    ''' node's tag.
    ''' </summary>
    Public Points As List(Of PerimeterPoint) = New List(Of PerimeterPoint)
    ''' <summary>
    ''' When False, length, drawing and merges treat the path as closed, adding the segment from the
    ''' last point back to the first.
    ''' </summary>
    Public IsOpen As Boolean
    Public PlanSettings As PathDetection.PathShape = New PathDetection.PathShape
    ''' <summary>
    ''' Stays empty unless the constructor is asked to assign one; Clone and Copy carry the source's
    ''' tag over unchanged.
    ''' </summary>
    Public TAG As String = ""
    ''' <summary>
    ''' Shared by every perimeter and starting at -1, so the first tag handed out is "0"; it is
    ''' written as LASTPERIMETERTAG and restored on read.
    ''' </summary>
    Public Shared TagCounter As Integer = -1

    ''' <summary>
    ''' Passing False leaves TAG empty so that cloning and XML reading do not use up counter values.
    ''' </summary>
    Public Sub New(ByVal assignTag As Boolean)
        If assignTag Then
            ' Tags come from the shared counter, so every perimeter built with True gets the next
            ' number in sequence.
            TAG = GetNextTag()
        End If
    End Sub

    ''' <summary>
    ''' Increments first and then converts, so after loading a counter of 5 the next tag is "6".
    ''' </summary>
    Public Shared Function GetNextTag() As String
        TagCounter = TagCounter + 1
        Return "" & TagCounter
    End Function

    ''' <summary>
    ''' NP is the wanted upper index, as with ReDim Preserve, so the list ends up with NP + 1
    ''' points. With 3 points (CRNT = 2), NP = 4 appends two blank points and NP = 0 removes indexes
    ''' 2 and 1; any negative NP empties the list.
    ''' </summary>
    Public Sub RedimPreservePointList(ByRef NP As Integer)
        If NP < 0 Then
            Points.Clear()
            Return
        End If
        Dim CRNT As Integer = Points.Count - 1

        If CRNT = NP Then Return

        If NP > CRNT Then
            For i = (CRNT + 1) To NP
                Points.Add(New PerimeterPoint)
            Next
        Else
            ' Removing from the end backwards keeps the indexes still to be removed valid.
            For i = CRNT To NP + 1 Step -1
                Points.RemoveAt(i)
            Next
        End If

    End Sub


    ''' <summary>
    ''' Returns Nothing instead of throwing for a missing list or an index outside 0 to Count - 1.
    ''' </summary>
    Public Shared Function ReturnFromIndex(ByRef perims As List(Of Perimeter), ByRef index As Integer) As Perimeter

        If perims Is Nothing Then ReturnFromIndex = Nothing : Exit Function
        If index < 0 Then ReturnFromIndex = Nothing : Exit Function
        If index > perims.Count - 1 Then ReturnFromIndex = Nothing : Exit Function

        ReturnFromIndex = perims(index)

    End Function

    ''' <summary>
    ''' Copy replaces its ByRef argument with a fresh instance, so newPer ends up referring to the
    ''' object Copy filled; the point list is copied point by point, so editing the clone's points
    ''' leaves the source untouched.
    ''' </summary>
    Public Function Clone() As Perimeter
        Dim newPer As Perimeter = New Perimeter(False)
        Copy(newPer)
        Return newPer
    End Function
    ''' <summary>
    ''' Each perimeter is cloned, so the new list shares no Perimeter or PerimeterPoint objects with
    ''' the source.
    ''' </summary>
    Public Shared Function CloneList(ByRef v As List(Of Perimeter)) As List(Of Perimeter)
        Dim per As List(Of Perimeter) = New List(Of Perimeter)

        For Each item In v
            per.Add(item.Clone)
        Next

        Return per
    End Function


    ''' <summary>
    ''' OFF of the new point is left at 0.
    ''' </summary>
    Public Sub AddNode(ByRef PPN As Integer, ByRef NID As String, ByRef IsVariable As Boolean)
        Dim p As PerimeterPoint = New PerimeterPoint()
        p.NodeIndex = PPN
        p.NodeTag = NID
        p.IsVAR = IsVariable
        Me.Points.Add(p)
    End Sub
    ''' <summary>
    ''' The caller's variable is replaced rather than filled in place, because PER2 is ByRef and is
    ''' reassigned first. Name, IsOpen, TAG and a point-by-point copy of Points are carried over;
    ''' PlanSettings keeps the new instance's default.
    ''' </summary>
    Public Sub Copy(ByRef PER2 As Perimeter)
        Try
            PER2 = New Perimeter(False)
            PER2.Name = Me.Name
            PER2.IsOpen = Me.IsOpen

            PER2.TAG = Me.TAG
            PER2.Points = PerimeterPoint.CloneList(Me.Points)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Gives -1 for an empty perimeter; for a non-empty one the index must lie within the point
    ''' list.
    ''' </summary>
    Public Function NodeIndexAt(ByRef index As Integer) As Integer

        If Me.Points.Count = 0 Then NodeIndexAt = -1 : Exit Function
        NodeIndexAt = Me.Points(index).NodeIndex
    End Function
    Public Function OFF(ByRef index As Integer) As Double


        Return Me.Points(index).OFF
    End Function
    Public Function IsVAR(ByRef index As Integer) As Boolean

        IsVAR = Me.Points(index).IsVAR

    End Function
    ''' <summary>
    ''' Writes an element named objname with an ID attribute. NUMPERIMETERS holds the upper index,
    ''' not the count (3 perimeters write 2), and LASTPERIMETERTAG holds the shared counter so
    ''' reading can resume tag numbering. With PER set to Nothing only the empty element is written.
    ''' </summary>
    Public Shared Sub WritePerimeters3Dtoxml(ByRef xmlr As Xml.XmlWriter, ByRef objname As String, ByRef ID As String, ByRef PER As System.Collections.Generic.List(Of Perimeter))

        xmlr.WriteStartElement(objname)
        xmlr.WriteAttributeString("ID", ID)

        Dim Num As Integer = -1

        If PER IsNot Nothing Then

            Num = PER.Count - 1

            xmlr.WriteElementString("NUMPERIMETERS", Num)
            xmlr.WriteElementString("LASTPERIMETERTAG", Perimeter.TagCounter)

            If Num >= 0 Then

                ' Each perimeter gets its list position as its ORDER attribute.
                For i As Integer = 0 To Num
                    WritePerimeter3Dtoxml(xmlr, "PERIMETER", i, PER(i))
                Next i

            End If
        End If

        xmlr.WriteEndElement()

    End Sub
    ''' <summary>
    ''' P3D is the child list of the element written by WritePerimeters3Dtoxml. PER is replaced by a
    ''' new list through ByRef, and children are handled in document order; LASTPERIMETERTAG comes
    ''' before the perimeters, so the counter is restored before any missing tag is filled in.
    ''' </summary>
    Public Shared Sub ReadPerimeters3Dxml(ByRef P3D As Xml.XmlNodeList, ByRef PER As System.Collections.Generic.List(Of Perimeter))

        Dim Num As Integer = -1
        Dim obj As Xml.XmlNode
        Dim objins As Xml.XmlNodeList

        Dim I As Integer

        PER = New System.Collections.Generic.List(Of Perimeter)
        PER.Clear()

        Dim enumerator As System.Collections.IEnumerator

        enumerator = P3D.GetEnumerator()

        Do While (enumerator.MoveNext())

            obj = enumerator.Current
            Select Case obj.LocalName
                Case "NUMPERIMETERS"
                    I = obj.InnerText
                Case "LASTPERIMETERTAG"
                    ' Assigning the text converts it to Integer; text that is not a number throws
                    ' here.
                    Perimeter.TagCounter = obj.InnerText
                Case "PERIMETER"

                    PER.Add(New Perimeter(False))

                    ' Num tracks the index of the perimeter just appended, so it always equals
                    ' PER.Count - 1.
                    Num = Num + 1
                    objins = obj.ChildNodes
                    ReadPerimeter3Dxml(objins, PER(Num))

                    ' Perimeters saved without a tag get the next counter value, which lies above
                    ' the restored last tag.
                    If PER(Num).TAG = "" Then PER(Num).TAG = Perimeter.GetNextTag
            End Select

        Loop

    End Sub

    ''' <summary>
    ''' ID becomes the ORDER attribute; the point list is written only when Points is not Nothing.
    ''' </summary>
    Public Shared Sub WritePerimeter3Dtoxml(ByRef xmlr As Xml.XmlWriter, ByRef objname As String, ByRef ID As String, ByRef PER As Perimeter)

        xmlr.WriteStartElement(objname)
        xmlr.WriteAttributeString("ORDER", ID)


        xmlr.WriteElementString("NAME", PER.Name)
        xmlr.WriteElementString("ISOPEN", PER.IsOpen)
        xmlr.WriteElementString("TAG", PER.TAG)

        If Not (PER.Points Is Nothing) Then
            PerimeterPoint.WriteXMLlist(xmlr, PER.Points, "PERIMETERPTSLIST")
        End If

        xmlr.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Accepts two layouts of point data. A PERIMETERPTSLIST element holds one child element per
    ''' point. Alternatively, parallel arrays PTSNO, OFF and ISVAR are read through XmlStore. Points
    ''' from the arrays are appended after any points read from the list.
    ''' </summary>
    Public Shared Sub ReadPerimeter3Dxml(ByRef P3D As Xml.XmlNodeList, ByRef PER As Perimeter)

        Dim Num As Integer = -1
        Dim obj As Xml.XmlNode
        Dim objins As Xml.XmlNodeList

        Dim I As Integer

        Dim N1() As Integer
        Dim OFF() As Double
        Dim IsVarList() As Boolean

        ' Starting from a new list makes reading replace, not extend, whatever points the
        ' perimeter already had.
        PER.Points = New List(Of PerimeterPoint)


        Dim enumerator As System.Collections.IEnumerator

        enumerator = P3D.GetEnumerator()

        Do While (enumerator.MoveNext())

            obj = enumerator.Current
            Select Case obj.LocalName
                Case "NAME"
                    PER.Name = obj.InnerText
                Case "TAG"
                    PER.TAG = obj.InnerText
                Case "PERIMETERPTSLIST"
                    objins = obj.ChildNodes
                    PerimeterPoint.ReadXMLlist(objins, PER.Points)

                Case "PTSNO"
                    XmlStore.ReadIntegerArrayFromXML(obj, N1)
                Case "OFF"
                    XmlStore.ReadDoubleArrayFromXML(obj, OFF)
                Case "ISVAR"
                    XmlStore.ReadBooleanArrayFromXML(obj, IsVarList)
                Case "ISOPEN"
                    ' The text is converted to Boolean, so it must read as a Boolean value such as
                    ' "True" or "False".
                    PER.IsOpen = obj.InnerText

            End Select

        Loop


        ' The three arrays are used index by index against PTSNO; if OFF or ISVAR is shorter or
        ' missing, the exception ends the loop and the points added so far are kept.
        If Not N1 Is Nothing Then
            If N1.GetUpperBound(0) >= 0 Then
                Try
                    For I = 0 To N1.GetUpperBound(0)

                        Dim P As New PerimeterPoint

                        P.NodeIndex = N1(I)
                        P.IsVAR = IsVarList(I)
                        P.OFF = OFF(I)

                        PER.Points.Add(P)
                    Next I
                Catch ex As Exception
                End Try
            End If
        End If


    End Sub
    ''' <summary>
    ''' An index outside the list is ignored because the exception is caught.
    ''' </summary>
    Public Shared Sub Delete_Perimeter(ByRef perimeters As List(Of Perimeter), ByRef PerimeterIndex As Integer)


        Try
            perimeters.RemoveAt(PerimeterIndex)
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs the single-perimeter check on each perimeter in turn; a Nothing list does nothing.
    ''' </summary>
    Public Shared Sub CheckForDeletedNode(ByRef NodeIndex As Integer, ByRef IsVariable As Boolean, ByRef perimeters As List(Of Perimeter))


        If Not (perimeters Is Nothing) Then
            For i = 0 To (perimeters.Count - 1)
                CheckForDeletedNode(NodeIndex, IsVariable, perimeters(i))
            Next
        End If
    End Sub

    ''' <summary>
    ''' Removes every point that refers to NodeIndex in the list chosen by IsVariable. The remaining
    ''' points keep their NodeIndex values unchanged.
    ''' </summary>
    Public Shared Sub CheckForDeletedNode(ByRef NodeIndex As Integer, ByRef IsVariable As Boolean, ByRef per As Perimeter)


        If per.Points.Count = 0 Then Exit Sub

        Dim ListOfNodes As System.Collections.ArrayList
        ListOfNodes = New System.Collections.ArrayList()

        Dim sc As Integer
        For sc = 0 To per.Points.Count - 1


            ' Both the list kind and the index must match, since a general node and a layered node
            ' can share the same index.
            If per.IsVAR(sc) = IsVariable Then
                If per.NodeIndexAt(sc) = NodeIndex Then
                    ListOfNodes.Add(sc)
                End If
            End If

        Next


        ' The positions are gathered in ascending order and removed from the highest down, so with
        ' matches at 1 and 4, index 4 goes first and index 1 still points at the right entry.
        If ListOfNodes.Count > 0 Then

            ListOfNodes.Sort()
            For sc = ListOfNodes.Count - 1 To 0 Step -1

                Dim NI As Integer
                NI = ListOfNodes(sc)
                per.Points.RemoveAt(NI)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Matches by tag and only among general-node points. The loop walks backwards so RemoveAt does
    ''' not shift points that are still to be checked.
    ''' </summary>
    Public Sub RemoveNode(ByRef NodeTAG As String)

        For i = Me.Points.Count - 1 To 0 Step -1
            If Me.Points(i).IsVAR = False Then
                If Me.Points(i).NodeTag = NodeTAG Then
                    Me.Points.RemoveAt(i)
                End If
            End If
        Next i

    End Sub

    ''' <summary>
    ''' Same as RemoveNode, but only for points in the layered node list.
    ''' </summary>
    Public Sub RemoveVariableNode(ByRef NodeTAG As String)

        For i = Me.Points.Count - 1 To 0 Step -1
            If Me.Points(i).IsVAR = True Then
                If Me.Points(i).NodeTag = NodeTAG Then
                    Me.Points.RemoveAt(i)
                End If
            End If
        Next i

    End Sub
    ''' <summary>
    ''' Resolves each point to X and Y, offsets the whole path in place when offset is not zero,
    ''' then adds the segment lengths, plus the closing segment when the perimeter is closed. For
    ''' the square (0,0), (1,0), (1,1), (0,1) this gives 4 when closed and 3 when open.
    ''' </summary>
    Public Function ReturnLength(ByRef Nodes As List(Of NodeTools.Node), ByRef NodesVar As List(Of GeometryHelpers.NodeWithLayers), ByRef offset As Double) As Double

        Dim i As Integer
        Dim n As Integer = Me.Points.Count - 1

        ReturnLength = 0

        ' With no points n is -1 and the arrays are empty; the closed-path step then fails on
        ' xp(-1) and the result stays 0.
        Dim xp(n), yp(n) As Double

        Try
            Dim node1(n), node2(n) As Integer

            ' If a point's index is out of range for its list, the failure happens before any
            ' summing, so the method returns 0.
            For i = 0 To n

                If Me.IsVAR(i) = False Then
                    xp(i) = Nodes(Me.NodeIndexAt(i)).X
                    yp(i) = Nodes(Me.NodeIndexAt(i)).Y
                Else
                    xp(i) = NodesVar(Me.NodeIndexAt(i)).X
                    yp(i) = NodesVar(Me.NodeIndexAt(i)).Y
                End If
            Next


            If offset <> 0 Then

                ' The same arrays are passed as input and output, so the offset coordinates
                ' overwrite the resolved ones.
                GeometryHelpers.Offset_Path(xp, yp, xp, yp, offset, Me.IsOpen)
            End If


            For i = 1 To n
                ReturnLength = ReturnLength + Math.Sqrt((xp(i) - xp(i - 1)) ^ 2 + (yp(i) - yp(i - 1)) ^ 2)
            Next

            If Me.IsOpen = False Then
                i = n
                ReturnLength = ReturnLength + Math.Sqrt((xp(i) - xp(0)) ^ 2 + (yp(i) - yp(0)) ^ 2)
            End If


        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' Adds AreaUnderLineSegment along consecutive points from index 0 to N - 1, then the segment
    ''' from point N - 1 back to point 0. It returns True when the sum is zero or positive. A single
    ''' point counts as clockwise.
    ''' </summary>
    Public Function IsClockWise(ByRef Nodes As List(Of NodeTools.Node), ByRef NodesVar As List(Of GeometryHelpers.NodeWithLayers)) As Boolean

        IsClockWise = False

        Dim N As Integer = Me.Points.Count - 1
        If N = 0 Then IsClockWise = True : Exit Function

        Dim Area As Double

        Dim x1 As Double
        Dim x2 As Double
        Dim y1 As Double
        Dim y2 As Double
        Dim sc As Integer

        Dim i As Integer
        i = 0
        If Me.IsVAR(i) = False Then
            x1 = Nodes(Me.NodeIndexAt(i)).X
            y1 = Nodes(Me.NodeIndexAt(i)).Y
        Else
            x1 = NodesVar(Me.NodeIndexAt(i)).X
            y1 = NodesVar(Me.NodeIndexAt(i)).Y
        End If

        ' x1 and y1 always hold the previous point, so each step adds the segment from it to point
        ' sc.
        For sc = 1 To (N - 1)

            i = sc

            If Me.IsVAR(i) = False Then
                x2 = Nodes(Me.NodeIndexAt(i)).X
                y2 = Nodes(Me.NodeIndexAt(i)).Y
            Else
                x2 = NodesVar(Me.NodeIndexAt(i)).X
                y2 = NodesVar(Me.NodeIndexAt(i)).Y
            End If
            Area = Area + GeometryHelpers.AreaUnderLineSegment(x1, y1, x2, y2)
            x1 = x2
            y1 = y2
        Next sc

        If N > 1 Then
            i = 0

            If Me.IsVAR(i) = False Then
                x2 = Nodes(Me.NodeIndexAt(i)).X
                y2 = Nodes(Me.NodeIndexAt(i)).Y
            Else
                x2 = NodesVar(Me.NodeIndexAt(i)).X
                y2 = NodesVar(Me.NodeIndexAt(i)).Y
            End If
            Area = Area + GeometryHelpers.AreaUnderLineSegment(x1, y1, x2, y2)

        End If


        If Area >= 0 Then IsClockWise = True


    End Function
    ''' <summary>
    ''' When askProceed is True, an OK/Cancel box is shown first, with the optional name placed in
    ''' front of the message; Cancel leaves the point order unchanged.
    ''' </summary>
    Public Sub ReverseOrder(Optional askProceed As Boolean = False, Optional VariableToReverseNaem As String = "")

        If askProceed = True Then
            Dim msg As String = "Variable " & Chr(34) & "VSECTIONS COORDINATES ORDER" & Chr(34) & " will be modified."
            If Not VariableToReverseNaem = "" Then
                msg = VariableToReverseNaem & ", " & msg
            End If
            If MsgBox(msg, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "") = MsgBoxResult.Cancel Then
                Exit Sub
            End If

        End If

        Me.Points.Reverse()


    End Sub

    ''' <summary>
    ''' Turns the perimeter into screen lines. World X is shifted by Xmin and world Y is measured
    ''' down from Ymax, so larger Y appears higher on screen. For example, with Xmin 0, Ymax 10,
    ''' scale 2 and origin (5,5), the point (3,4) lands at (11,17). Coordinates are stored as
    ''' Integer, so they are rounded to whole pixels. path is always replaced by a new GraphicsPath.
    ''' </summary>
    Public Sub GenerateGraphicsPath(ByRef nodes As List(Of NodeTools.Node), ByRef VNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef gBoundaries As GraphDrawing2.GraphSettings, ByRef viewBoundaries As ProjectInfoHelper.ProjectInfo2, ByRef viewOriginX As Integer, ByRef viewOriginY As Integer, ByRef scale As Double, ByRef path As Drawing2D.GraphicsPath, ByRef offset As Double)

        Dim i As Integer


        Dim n As Integer = Me.Points.Count - 1

        Dim posx(n) As Double
        Dim posy(n) As Double


        ' Creating the path before the Try means a failed lookup still leaves the caller with a
        ' valid path, empty or holding the lines added so far.
        path = New Drawing2D.GraphicsPath

        Try
            Dim x(n), y(n) As Integer


            For i = 0 To n

                If Me.IsVAR(i) = False Then
                    posx(i) = nodes(Me.NodeIndexAt(i)).X
                    posy(i) = nodes(Me.NodeIndexAt(i)).Y
                Else
                    posx(i) = VNodes(Me.NodeIndexAt(i)).X
                    posy(i) = VNodes(Me.NodeIndexAt(i)).Y
                End If

            Next i

            If Not offset = 0 Then
                GeometryHelpers.Offset_Path(posx, posy, posx, posy, offset, Me.IsOpen)

            End If


            i = 0
            x(i) = viewOriginX + (posx(i) - gBoundaries.Xmin) * scale
            y(i) = viewOriginY + (gBoundaries.Ymax - posy(i)) * scale

            For i = 1 To n

                x(i) = viewOriginX + (posx(i) - gBoundaries.Xmin) * scale
                y(i) = viewOriginY + (gBoundaries.Ymax - posy(i)) * scale

                path.AddLine(x(i - 1), y(i - 1), x(i), y(i))


            Next

            ' Closed perimeters get one extra line from the last point back to the first.
            If Me.IsOpen = False Then
                path.AddLine(x(n), y(n), x(0), y(0))
            End If


        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' The path is built by GenerateGraphicsPath, which replaces the one created here. It is
    ''' outlined with a black pen and then filled with drawingColor; a failure while drawing is
    ''' ignored.
    ''' </summary>
    Public Sub DrawPlan(ByRef G As Graphics, ByRef nodes As List(Of NodeTools.Node), ByRef VNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef gBoundaries As GraphDrawing2.GraphSettings, ByRef viewBoundaries As ProjectInfoHelper.ProjectInfo2, ByRef viewOriginX As Integer, ByRef viewOriginY As Integer, ByRef scale As Double, ByRef drawingColor As Color, ByRef offset As Double)

        Dim n As Integer = Me.Points.Count - 1

        Dim path As Drawing2D.GraphicsPath

        path = New Drawing2D.GraphicsPath
        Dim B As SolidBrush


        B = New SolidBrush(drawingColor)

        Try


            Me.GenerateGraphicsPath(nodes, VNodes, gBoundaries, viewBoundaries, viewOriginX, viewOriginY, scale, path, offset)

            G.DrawPath(Pens.Black, path)
            G.FillPath(B, path)

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Treats the point as inside when Points is Nothing or when there are fewer than four points
    ''' (n &lt; 3). Otherwise it builds the polygon from the resolved positions and closes it by
    ''' repeating the first point. The test itself is left to GeometryHelpers.PointInPolygon.
    ''' </summary>
    Public Function PointIsWithinPerimeter(ByRef nodes As List(Of NodeTools.Node), ByRef Vnodes As List(Of GeometryHelpers.NodeWithLayers), ByRef x As Double, ByRef y As Double) As Boolean

        If Me.Points Is Nothing Then
            PointIsWithinPerimeter = True
            Exit Function
        End If
        Dim n As Integer = Me.Points.Count - 1
        If n < 3 Then PointIsWithinPerimeter = True : Exit Function

        Dim plist As List(Of GraphDrawing2.DataPoint)

        plist = New List(Of GraphDrawing2.DataPoint)


        Dim i As Integer
        Dim NP As GraphDrawing2.DataPoint
        Dim firstPoint As GraphDrawing2.DataPoint

        For i = 0 To n
            If Me.IsVAR(i) = True Then
                NP.X = Vnodes(Me.NodeIndexAt(i)).X
                NP.Y = Vnodes(Me.NodeIndexAt(i)).Y
            Else
                NP.X = nodes(Me.NodeIndexAt(i)).X
                NP.Y = nodes(Me.NodeIndexAt(i)).Y
            End If
            plist.Add(NP)
        Next i
        i = 0
        If Me.IsVAR(i) = True Then
            firstPoint.X = Vnodes(Me.NodeIndexAt(i)).X
            firstPoint.Y = Vnodes(Me.NodeIndexAt(i)).Y
        Else
            firstPoint.X = nodes(Me.NodeIndexAt(i)).X
            firstPoint.Y = nodes(Me.NodeIndexAt(i)).Y
        End If
        plist.Add(firstPoint)

        PointIsWithinPerimeter = GeometryHelpers.PointInPolygon(plist, x, y)
    End Function

    ''' <summary>
    ''' Resolves and, when offset is not zero, offsets the coordinates, then takes the area from
    ''' GeometryHelpers.Region_Area; the result is 0 if a lookup fails.
    ''' </summary>
    Public Function ReturnArea(ByRef Nodes As List(Of NodeTools.Node), ByRef NodesVar As List(Of GeometryHelpers.NodeWithLayers), ByRef offset As Double) As Double

        Dim i As Integer
        Dim n As Integer = Me.Points.Count - 1

        ReturnArea = 0

        Dim xp(n), yp(n) As Double

        Try
            Dim node1(n), node2(n) As Integer

            For i = 0 To n

                If Me.IsVAR(i) = False Then
                    xp(i) = Nodes(Me.NodeIndexAt(i)).X
                    yp(i) = Nodes(Me.NodeIndexAt(i)).Y
                Else
                    xp(i) = NodesVar(Me.NodeIndexAt(i)).X
                    yp(i) = NodesVar(Me.NodeIndexAt(i)).Y
                End If
            Next

            If offset <> 0 Then
                GeometryHelpers.Offset_Path(xp, yp, xp, yp, offset, Me.IsOpen)
            End If


            ReturnArea = GeometryHelpers.Region_Area(xp, yp, True)


        Catch ex As Exception

        End Try


    End Function

    ''' <summary>
    ''' The results come back through the ByRef x and y arrays, which are resized to one entry per
    ''' point before they are filled.
    ''' </summary>
    Public Function GetPerimeterPlanCoordinates(ByRef offset As Double, ByRef x() As Double, ByRef y() As Double, ByRef Nodes As List(Of NodeTools.Node), ByRef NodesVar As List(Of GeometryHelpers.NodeWithLayers))

        Dim i As Integer
        Dim n As Integer = Me.Points.Count - 1


        ReDim x(n), y(n)

        Try


            Dim node1(n), node2(n) As Integer

            For i = 0 To n

                If Me.IsVAR(i) = False Then
                    x(i) = Nodes(Me.NodeIndexAt(i)).X
                    y(i) = Nodes(Me.NodeIndexAt(i)).Y
                Else
                    x(i) = NodesVar(Me.NodeIndexAt(i)).X
                    y(i) = NodesVar(Me.NodeIndexAt(i)).Y
                End If
            Next

            If Not offset = 0 Then
                GeometryHelpers.Offset_Path(x, y, x, y, offset, Me.IsOpen)
            End If


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds new Node objects that are not added to any list. Z comes from the node itself or from
    ''' the first layer of a layered node, and the offset changes only X and Y. If a lookup fails
    ''' partway, the remaining entries stay at 0, but the list still has one node per point.
    ''' </summary>
    Public Function GetPerimeterPlanNodes(ByRef offset As Double, ByRef Nodes As List(Of NodeTools.Node), ByRef NodesVar As List(Of GeometryHelpers.NodeWithLayers)) As List(Of NodeTools.Node)


        Dim i As Integer
        Dim n As Integer = Me.Points.Count - 1


        Dim x(n), y(n) As Double
        Dim z(n) As Double
        Try


            Dim node1(n), node2(n) As Integer

            For i = 0 To n

                If Me.IsVAR(i) = False Then
                    x(i) = Nodes(Me.NodeIndexAt(i)).X
                    y(i) = Nodes(Me.NodeIndexAt(i)).Y
                    z(i) = Nodes(Me.NodeIndexAt(i)).Z
                Else
                    x(i) = NodesVar(Me.NodeIndexAt(i)).X
                    y(i) = NodesVar(Me.NodeIndexAt(i)).Y
                    z(i) = NodesVar(Me.NodeIndexAt(i)).Z(0)
                End If
            Next

            If Not offset = 0 Then
                GeometryHelpers.Offset_Path(x, y, x, y, offset, Me.IsOpen)
            End If


        Catch ex As Exception

        End Try

        GetPerimeterPlanNodes = New List(Of NodeTools.Node)
        For i = 0 To n
            GetPerimeterPlanNodes.Add(New NodeTools.Node(False) With {.X = x(i), .Y = y(i), .Z = z(i)})


        Next
    End Function

    Public Function ReturnElevationAtNode(ByRef index As Integer, ByRef gt As CountryLookup.ProjectModel) As Double

        ' Layered points read gt.Connectors and use the elevation of the first layer, Z(0).
        If Me.IsVAR(index) = False Then
            ReturnElevationAtNode = gt.Nodes(Me.NodeIndexAt(index)).Z
        Else
            ReturnElevationAtNode = gt.Connectors(Me.NodeIndexAt(index)).Z(0)
        End If

    End Function


    ''' <summary>
    ''' Rebuilds every NodeIndex from the point's NodeTag, using the list chosen by IsVAR. Tags are
    ''' the stable key here, which is needed after node lists have been reordered or loaded.
    ''' </summary>
    Public Sub PassIndexesToPoints(ByRef nodes As List(Of NodeTools.Node), ByRef VNodes As List(Of GeometryHelpers.NodeWithLayers))


        For Each pt In Me.Points

            If pt.IsVAR = True Then
                pt.NodeIndex = GeometryHelpers.NodeWithLayers.ReturnNodeIndexFromTag(VNodes, pt.NodeTag)
            Else
                pt.NodeIndex = NodeTools.Node.ReturnNodeIndexFromTag(nodes, pt.NodeTag)
            End If

        Next

    End Sub


    ''' <summary>
    ''' Returns False for a missing or empty list and for a list whose count is not one less than
    ''' the number of points. It then compares each point's resolved plan position with the entry at
    ''' the same position, ignoring elevation, and stops at the first mismatch.
    ''' </summary>
    Public Function PathMatchesToNodeList(ByRef PERnodes As List(Of SlabReinforcement.SlabPoint), ByRef gt As CountryLookup.ProjectModel) As Boolean

        If PERnodes Is Nothing Then PathMatchesToNodeList = False : Exit Function
        If PERnodes.Count = 0 Then PathMatchesToNodeList = False : Exit Function


        If Not PERnodes.Count = Me.Points.Count - 1 Then PathMatchesToNodeList = False : Exit Function

        Dim i As Integer
        Dim N3 As SlabReinforcement.SlabPoint
        For i = 0 To Me.Points.Count - 1

            N3 = gt.ReturnNode3DfromPerimeterPointInfo(Me.Points(i), 0)
            If Not GeometryHelpers.NodesMatchPlan(N3, PERnodes(i), False) Then PathMatchesToNodeList = False : Exit Function


        Next

        PathMatchesToNodeList = True
    End Function


    ''' <summary>
    ''' With firstTime True the bounds are first set to the first point. With False the bounds
    ''' passed in are only widened, so one call per perimeter can collect the extent of several
    ''' perimeters.
    ''' </summary>
    Public Sub FindMaxMinXY(ByRef nodes As List(Of NodeTools.Node), ByRef VNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef xmin As Double, ByRef xmax As Double, ByRef ymin As Double, ByRef ymax As Double, ByRef zmin As Double, ByRef zmax As Double, Optional firstTime As Boolean = True)

        Dim i As Integer

        Dim N3 As SlabReinforcement.SlabPoint

        If Not Me.Points.Count = 0 Then
            If firstTime = True Then
                N3 = Me.Points(0).ReturnNode3D(nodes, VNodes)


                xmin = N3.X
                xmax = xmin
                ymin = N3.Y
                ymax = ymin

                zmin = N3.Z
                zmax = zmin

            End If
            For i = 0 To Me.Points.Count - 1
                N3 = Me.Points(i).ReturnNode3D(nodes, VNodes)


                xmin = Math.Min(N3.X, xmin)
                xmax = Math.Max(xmax, N3.X)

                ymin = Math.Min(N3.Y, ymin)
                ymax = Math.Max(ymax, N3.Y)

                zmin = Math.Min(N3.Z, zmin)
                zmax = Math.Max(zmax, N3.Z)

            Next
        End If


    End Sub


    ''' <summary>
    ''' Rebuilds the point list from the polyline vertices. Each vertex reuses a node at the same
    ''' plan position unless IneedVar is True, in which case every vertex gets a new node. A new
    ''' node is named from the list size, so a list of 7 nodes gives "N8", and a clone of it is
    ''' appended. Every point made here refers to the general node list.
    ''' </summary>
    Public Sub GenerateFromSpolyline(ByRef spol As HelixPile.ObbeNia.sPolylineType, ByRef nodes As List(Of NodeTools.Node), ByRef Vnodes As List(Of GeometryHelpers.NodeWithLayers), ByVal IneedVar As Boolean)

        Me.Points.Clear()

        Dim NP As NodeTools.Node
        Dim nid As Integer
        For Each v In spol.vertex


            NP = New NodeTools.Node(False)
            NP.X = v.x
            NP.Y = v.y
            NP.Z = v.z

            nid = NP.FindMatchingPlanNodeIndex(nodes)
            If IneedVar = True Then nid = -1

            If nid < 0 Then


                NP.TAG = NodeTools.Node.SetNextTag
                nid = nodes.Count
                NP.Name = "N" & (nid + 1)
                nodes.Add(NP.Clone(True))
                ' After the Add, the new node is the last entry, so nid refers to it and its tag
                ' is read back from the list.
                nid = nodes.Count - 1

                Me.Points.Add(New PerimeterPoint With {.IsVAR = False, .NodeIndex = nid, .NodeTag = nodes(nid).TAG})

            Else
                Me.Points.Add(New PerimeterPoint With {.IsVAR = False, .NodeIndex = nid, .NodeTag = nodes(nid).TAG})

            End If
        Next


    End Sub

    ''' <summary>
    ''' Writes the elevation into the nodes that the points refer to, not into the perimeter, so any
    ''' other perimeter sharing those nodes changes too.
    ''' </summary>
    Public Sub SetElevationForAllNodes(ByRef Z As Double, ByRef gt As CountryLookup.ProjectModel)


        For Each p In Me.Points

            If p.IsVAR = True Then
                GeometryHelpers.ArraySetVal(gt.Connectors(p.NodeIndex).Z, Z)
            Else
                gt.Nodes(p.NodeIndex).Z = Z
            End If
        Next

    End Sub


    ''' <summary>
    ''' Returns a new closed perimeter with a fresh tag. It holds this perimeter's points, followed
    ''' by the points of perToAdd that lie strictly between the matches of this perimeter's last
    ''' point (i2) and first point (i1), walked from i2 toward i1. For example, i1 = 1 and i2 = 4
    ''' add points 3 then 2, while i1 = 4 and i2 = 1 add points 2 then 3. Without two distinct
    ''' matches, only this perimeter's points are kept.
    ''' </summary>
    Public Function CreateClosedMergePerimeter(ByRef perToAdd As Perimeter, ByRef gt As CountryLookup.ProjectModel) As Perimeter

        Dim newper As Perimeter = New Perimeter(True)
        newper.Name = Me.Name & " & " & perToAdd.Name

        For Each P In Me.Points
            newper.Points.Add(P.clone)

        Next

        Dim i1, i2 As Integer
        Dim i As Integer
        If perToAdd.Points.Count > 1 And Me.Points.Count > 1 Then
            i1 = perToAdd.FindMatchingNodeIndex(Me.Points(0), gt)
            i2 = Me.Points.Count - 1
            i2 = perToAdd.FindMatchingNodeIndex(Me.Points(i2), gt)

            If i1 >= 0 And i2 >= 0 And i1 <> i2 Then

                If i2 > i1 Then


                    For i = i2 - 1 To i1 + 1 Step -1

                        newper.Points.Add(perToAdd.Points(i).clone)


                    Next

                Else

                    For i = (i2 + 1) To (i1 - 1)

                        newper.Points.Add(perToAdd.Points(i).clone)

                    Next
                End If

            End If
        End If

        newper.IsOpen = False

        CreateClosedMergePerimeter = newper


    End Function

    ''' <summary>
    ''' Builds the points of perToAdd that come after the match of this perimeter's first point (i1)
    ''' and before the match of its last point (i2), wrapping past the end when i1 &gt; i2. It then
    ''' appends this perimeter's points in reverse order. For example, with perToAdd's last index 5,
    ''' i1 = 4 and i2 = 1, it adds points 5 and 0, then this perimeter's points from last to first.
    ''' </summary>
    Public Function CreateClosedMergePerimeterReverse(ByRef perToAdd As Perimeter, ByRef gt As CountryLookup.ProjectModel) As Perimeter

        Dim newper As Perimeter = New Perimeter(True)
        newper.Name = Me.Name & " & " & perToAdd.Name

        Dim i1, i2 As Integer
        i1 = perToAdd.FindMatchingNodeIndex(Me.Points(0), gt)
        i2 = Me.Points.Count - 1
        i2 = perToAdd.FindMatchingNodeIndex(Me.Points(i2), gt)


        Dim i As Integer
        Dim np As Integer
        If i1 >= 0 And i2 >= 0 And i1 <> i2 Then

            Me.Points(0).ReturnNode3D(gt.Nodes, gt.Connectors)
            Me.Points(Me.Points.Count - 1).ReturnNode3D(gt.Nodes, gt.Connectors)

            np = perToAdd.Points.Count - 1


            If i1 > i2 Then

                If i1 < np Then
                    For i = i1 + 1 To np
                        newper.Points.Add(perToAdd.Points(i).clone)
                    Next
                End If

                For i = 0 To i2 - 1
                    newper.Points.Add(perToAdd.Points(i).clone)
                Next
            Else


                For i = (i1 + 1) To (i2 - 1)
                    newper.Points.Add(perToAdd.Points(i).clone)
                Next
            End If

        End If

        For i = Me.Points.Count - 1 To 0 Step -1

            newper.Points.Add(Me.Points(i).clone)

        Next


        newper.IsOpen = False

        CreateClosedMergePerimeterReverse = newper

    End Function

    ''' <summary>
    ''' True only when both perimeters have more than one point and Per contains two different
    ''' points that match this perimeter's first and last points; elevation is checked as well.
    ''' </summary>
    Public Function PerimetersHaveMatchingNodes(ByRef Per As Perimeter, ByRef gt As CountryLookup.ProjectModel) As Boolean

        If Me.Points.Count = 0 Then PerimetersHaveMatchingNodes = False : Exit Function


        If Per.Points.Count > 1 And Me.Points.Count > 1 Then


            Dim i1, i2 As Integer
            i1 = Per.FindMatchingNodeIndex(Me.Points(0), gt)
            i2 = Me.Points.Count - 1
            i2 = Per.FindMatchingNodeIndex(Me.Points(i2), gt)

            If i1 >= 0 And i2 >= 0 And i1 <> i2 Then
                PerimetersHaveMatchingNodes = True
                Exit Function
            End If
        End If

        PerimetersHaveMatchingNodes = False

    End Function


    ''' <summary>
    ''' Returns the indexes of every perimeter, except the one at indexToExclude, that shares both
    ''' end points with this perimeter, as tested by PerimetersHaveMatchingNodes.
    ''' </summary>
    Public Function ListOfPerimetersWithMatchingNodes(ByRef indexToExclude As Integer, ByRef perimeters As List(Of Perimeter), ByRef gt As CountryLookup.ProjectModel) As List(Of Integer)


        ListOfPerimetersWithMatchingNodes = New List(Of Integer)

        For i = 0 To perimeters.Count - 1
            If Not i = indexToExclude Then
                If Me.PerimetersHaveMatchingNodes(perimeters(i), gt) Then
                    ListOfPerimetersWithMatchingNodes.Add(i)
                End If
            End If
        Next


    End Function

    ''' <summary>
    ''' Returns the position of the first point in this perimeter whose resolved position matches
    ''' N's, in plan and, by default, in elevation. It returns -1 when N's index is past the end of
    ''' its list or when nothing matches.
    ''' </summary>
    Public Function FindMatchingNodeIndex(ByRef N As PerimeterPoint, ByRef gt As CountryLookup.ProjectModel, Optional checkelevation As Boolean = True) As Integer

        Dim npref As SlabReinforcement.SlabPoint

        Dim N1 As SlabReinforcement.SlabPoint
        N1 = N.ReturnNode3D(gt.Nodes, gt.Connectors)

        If N1 Is Nothing Then FindMatchingNodeIndex = -1 : Exit Function

        If Me.Points Is Nothing Then FindMatchingNodeIndex = -1 : Exit Function
        If Me.Points.Count = 0 Then FindMatchingNodeIndex = -1 : Exit Function


        Dim np2 As Integer

        For np2 = 0 To Me.Points.Count - 1

            npref = Me.Points(np2).ReturnNode3D(gt.Nodes, gt.Connectors)
            If GeometryHelpers.NodesMatchPlan(N1, npref, checkelevation) = True Then
                FindMatchingNodeIndex = np2
                Exit Function
            End If
        Next
        FindMatchingNodeIndex = -1
    End Function

    ''' <summary>
    ''' Redirects general-node points from oldIndex to newIndex and takes the tag from
    ''' nodes(newIndex). If anything changed and more than three points remain, the method drops
    ''' points that repeat the point before them. If the first and last points then coincide, it
    ''' drops the last and closes the perimeter. For example, indexes 1,2,2,3,1 become 1,2,3,1 and
    ''' then a closed 1,2,3.
    ''' </summary>
    Public Function rematchNodes(ByRef oldIndex As Integer, ByRef newIndex As Integer, ByRef nodes As List(Of NodeTools.Node)) As Boolean


        Dim bMatchFound As Boolean = False
        For Each P In Me.Points
            If P.IsVAR = False Then
                If P.NodeIndex = oldIndex Then
                    P.NodeIndex = newIndex
                    P.NodeTag = nodes(newIndex).TAG
                    bMatchFound = True
                End If
            End If
        Next

        If bMatchFound = True Then


            If Me.Points.Count > 3 Then

                Dim i As Integer
                ' Walking backwards lets RemoveAt(i) drop a repeat without shifting the pairs
                ' still to be compared.
                For i = Me.Points.Count - 1 To 1 Step -1

                    If (Me.Points(i).IsVAR = Me.Points(i - 1).IsVAR) And (Me.Points(i).NodeIndex = Me.Points(i - 1).NodeIndex) Then
                        Me.Points.RemoveAt(i)
                    End If

                Next
            End If

            If Me.Points.Count > 3 Then

                Dim i As Integer = Me.Points.Count - 1


                If (Me.Points(0).IsVAR = Me.Points(i).IsVAR) And (Me.Points(0).NodeIndex = Me.Points(i).NodeIndex) Then
                    Me.Points.RemoveAt(i)
                    Me.IsOpen = False

                End If

            End If

        End If

    End Function


    ''' <summary>
    ''' Returns the first perimeter with an equal tag, or Nothing when none has it.
    ''' </summary>
    Public Shared Function ReturnFromTag(ByRef perlist As List(Of Perimeter), ByRef tag As String) As Perimeter

        For Each npb In perlist
            If npb.TAG = tag Then
                Return npb
            End If
        Next

        Return Nothing

    End Function

    ''' <summary>
    ''' i counts positions alongside For Each, so the position of the first perimeter with an equal
    ''' tag is returned, or -1 when none has it.
    ''' </summary>
    Public Shared Function ReturnIndexFromTag(ByRef perlist As List(Of Perimeter), ByRef tag As String) As Integer
        Dim i As Integer = -1
        For Each npb In perlist
            i = i + 1
            If npb.TAG = tag Then
                Return i
            End If
        Next

        Return -1
    End Function

    ''' <summary>
    ''' Needs more than three points. If the last point matches the first (same index, tag and
    ''' list), the last point is dropped and the perimeter is closed. For example, 4 points ending
    ''' on the start point become 3 closed points, and the method returns True.
    ''' </summary>
    Public Function ReadjustForMatchingNodesEND() As Boolean

        If Me.Points Is Nothing Then ReadjustForMatchingNodesEND = False : Exit Function
        If Me.Points.Count <= 3 Then ReadjustForMatchingNodesEND = False : Exit Function

        Dim np As Integer = 0


        If Me.Points(np).Matches(Me.Points(Me.Points.Count - 1)) = True Then

            Me.IsOpen = False
            Me.Points.RemoveAt(Me.Points.Count - 1)
            Return True

        Else

            Return False

        End If

    End Function

End Class
''' <summary>
''' A straight segment between two nodes; the other fields are stored with it and not used by the
''' code here.
''' </summary>
Public Class LineSegment
    Public StartNode As NodeTools.Node = New NodeTools.Node(False)
    Public EndNode As NodeTools.Node = New NodeTools.Node(False)
    Public LineIndex As Integer
    Public SegmentCount As Integer
    Public StartOffset As Double
    Public EndOffset As Double


    ''' <summary>
    ''' Returns True at the first segment in lines that GeometryHelpers.LineSegmentsIntesect reports
    ''' as crossing this one; the intersection point it fills in is not used. A Nothing list gives
    ''' False.
    ''' </summary>
    Public Function IntersectsOtherLines(ByRef lines As List(Of LineSegment)) As Boolean


        If (lines Is Nothing) Then
            Return False
        End If


        For Each l As LineSegment In lines

            Dim IP As New NodeTools.Node(False)

            If GeometryHelpers.LineSegmentsIntesect(Me.StartNode, Me.EndNode, l.StartNode, l.EndNode, IP) Then
                Return True


            End If
        Next

        Return False

    End Function

End Class

''' <summary>
''' A reference from a perimeter to a single node.
''' </summary>
Public Class PerimeterPoint
    ''' <summary>
    ''' Position in the general list or in the layered list, depending on IsVAR; it goes stale when
    ''' a list is reordered, until PassIndexesToPoints rebuilds it from NodeTag.
    ''' </summary>
    Public NodeIndex As Integer
    Public NodeTag As String
    ''' <summary>
    ''' Stored, copied and written to XML with the point; the geometry methods here do not read it.
    ''' </summary>
    Public OFF As Double
    Public IsVAR As Boolean
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Copies all four fields into a new point, so the copy can be edited on its own.
    ''' </summary>
    Public Function clone() As PerimeterPoint

        Return New PerimeterPoint With {.NodeIndex = NodeIndex, .NodeTag = Me.NodeTag, .OFF = Me.OFF, .IsVAR = Me.IsVAR}
    End Function

    Public Shared Function CloneList(ByRef v As List(Of PerimeterPoint)) As List(Of PerimeterPoint)
        Dim pt As List(Of PerimeterPoint) = New List(Of PerimeterPoint)

        For Each ptx In v
            pt.Add(ptx.clone)
        Next

        CloneList = pt
    End Function

    ''' <summary>
    ''' Writes one element with an ORDER attribute holding ID, and the four fields as child elements
    ''' converted to text; ReadXML reads the same element names back.
    ''' </summary>
    Public Sub WriteToXML(ByRef wn As Xml.XmlWriter, ByRef ID As String, Optional ByRef GENNAME As String = "PerimeterPointInfo")

        wn.WriteStartElement(GENNAME)

        wn.WriteAttributeString("ORDER", ID)
        wn.WriteElementString("NO", Me.NodeIndex)
        wn.WriteElementString("TAG", Me.NodeTag)
        wn.WriteElementString("OFF", Me.OFF)
        wn.WriteElementString("ISVAR", Me.IsVAR)


        wn.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Child elements may come in any order. A field whose element is missing keeps its default,
    ''' and each text value is converted to the field's type as it is assigned.
    ''' </summary>
    Public Sub ReadXML(ByRef ProjX As Xml.XmlNodeList)
        Dim obj As Xml.XmlNode

        Dim enumerator As System.Collections.IEnumerator
        enumerator = ProjX.GetEnumerator()

        Do While (enumerator.MoveNext())
            obj = enumerator.Current
            Select Case obj.LocalName
                Case "NO"
                    Me.NodeIndex = obj.InnerText
                Case "TAG"
                    Me.NodeTag = obj.InnerText
                Case "OFF"
                    Me.OFF = obj.InnerText
                Case "ISVAR"
                    Me.IsVAR = obj.InnerText
            End Select

        Loop

    End Sub

    ''' <summary>
    ''' Child elements are always named "PerimeterPointInfo", whatever GenName is, because
    ''' ReadXMLlist looks for that name. Each point's ORDER is its position, counted from 0.
    ''' </summary>
    Public Shared Sub WriteXMLlist(ByRef xmlr As Xml.XmlWriter, ByRef sPTS As List(Of PerimeterPoint), Optional ByRef GenName As String = "PerimeterPointInfoList")

        xmlr.WriteStartElement(GenName)

        xmlr.WriteAttributeString("ORDER", "im")


        Dim spn As Integer = -1

        For Each NODEX In sPTS
            spn = spn + 1
            NODEX.WriteToXML(xmlr, spn, "PerimeterPointInfo")

        Next

        xmlr.WriteEndElement()

    End Sub

    ''' <summary>
    ''' Empties the target list first. Only "PerimeterPointInfo" children become points, and other
    ''' children are skipped.
    ''' </summary>
    Public Shared Sub ReadXMLlist(ByRef ProjX As Xml.XmlNodeList, ByRef sPTS As List(Of PerimeterPoint))

        Dim obj As Xml.XmlNode

        sPTS.Clear()


        Dim enumerator As System.Collections.IEnumerator
        enumerator = ProjX.GetEnumerator()
        Do While (enumerator.MoveNext())

            obj = enumerator.Current

            If obj.LocalName = "PerimeterPointInfo" Then
                Dim sp As New PerimeterPoint
                sp.ReadXML(obj.ChildNodes)
                sPTS.Add(sp)

            End If
        Loop

    End Sub

    ''' <summary>
    ''' Returns Nothing when NodeIndex is past the end of the chosen list, which
    ''' FindMatchingNodeIndex relies on. Layered nodes use the elevation of their first layer, Z(0).
    ''' </summary>
    Public Function ReturnNode3D(ByRef NodesGeneral As List(Of NodeTools.Node), ByRef NodesVariable As List(Of GeometryHelpers.NodeWithLayers)) As SlabReinforcement.SlabPoint

        If Me.IsVAR = False Then
            If Me.NodeIndex > NodesGeneral.Count - 1 Then ReturnNode3D = Nothing : Exit Function
            ReturnNode3D = New SlabReinforcement.SlabPoint With {.X = NodesGeneral(Me.NodeIndex).X, .Y = NodesGeneral(Me.NodeIndex).Y, .Z = NodesGeneral(Me.NodeIndex).Z}
        Else
            If Me.NodeIndex > NodesVariable.Count - 1 Then ReturnNode3D = Nothing : Exit Function
            ReturnNode3D = New SlabReinforcement.SlabPoint With {.X = NodesVariable(Me.NodeIndex).X, .Y = NodesVariable(Me.NodeIndex).Y, .Z = NodesVariable(Me.NodeIndex).Z(0)}
        End If

    End Function
    ''' <summary>
    ''' Two points match when NodeIndex, NodeTag and IsVAR are all equal; OFF is not compared.
    ''' </summary>
    Public Function Matches(ByRef npi As PerimeterPoint) As Boolean

        If Not npi.NodeIndex = Me.NodeIndex Then Matches = False : Exit Function
        If Not npi.NodeTag = Me.NodeTag Then Matches = False : Exit Function
        If Not npi.IsVAR = Me.IsVAR Then Matches = False : Exit Function

        Matches = True
    End Function

End Class

End Module
