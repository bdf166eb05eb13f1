Partial Module TunnelData
    Partial Public Class PlanPath

        ''' <summary>
        ''' Replaces the whole point list with one 3D point per point of the 2D section: the
        ''' section's X stays X, its Y becomes Z (elevation), and Y is set to 0, so the path lies in
        ''' the XZ plane.
        ''' </summary>
        Public Sub SetFrom2Dsection(ByRef section As Path2, ByRef level As Double)
            Points.Clear()
            For Each Pointe As GraphDrawing2.DataPoint In section.Points
                Dim p As New SlabReinforcement.SlabPoint With {.X = Pointe.X, .Y = 0, .Z = Pointe.Y}
                Points.Add(p)
            Next
        End Sub

        ''' <summary>
        ''' Scales X and Y of each point in place and leaves Z alone; factors 2 and 1 turn (3, 4, 5)
        ''' into (6, 4, 5).
        ''' </summary>
        Public Sub ScaleXY(ByRef factorX As Double, ByRef factorY As Double)
            For Each pt As SlabReinforcement.SlabPoint In Points
                pt.X *= factorX
                pt.Y *= factorY
            Next
        End Sub
        ''' <summary>
        ''' Shifts every point in place by the same offset, so the shape and its segment lengths are
        ''' kept.
        ''' </summary>
        Public Sub Transpose(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            For Each pt As SlabReinforcement.SlabPoint In Points
                pt.X += dx
                pt.Y += dy
                pt.Z += dz
            Next
        End Sub
        'rotates about global z axis
        Public Sub RotateInPlan(ByRef angle As Double, ByRef center As SlabReinforcement.SlabPoint)
            ' Only each point's X and Y, with the centre's X and Y, reach Rotate_Coordinates, so Z
            ' and center.Z play no part.
            For Each pt As SlabReinforcement.SlabPoint In Points
                Rotate_Coordinates(pt.X, pt.Y, center.X, center.Y, angle)
            Next
        End Sub
        ''' <summary>
        ''' Scales all three coordinates of every point in place about the origin, not about the
        ''' path itself.
        ''' </summary>
        Public Sub Scale(ByRef factorX As Double, ByRef factorY As Double, ByRef factorZ As Double)
            For Each pt As SlabReinforcement.SlabPoint In Points
                pt.X *= factorX
                pt.Y *= factorY
                pt.Z *= factorZ
            Next
        End Sub

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter)
            ' This overload writes only the points, under "Path" with one "Node" per point; name,
            ' indices and layer are left out, so ReadXML cannot restore them from this form.
            WriteNode3DListToXML(w, Points, "Path", "Node")
        End Sub
        ''' <summary>
        ''' MinXIndex is stored under "A", EndIndex under "B", MaxZIndex under "Multiplier" and
        ''' Layer under "C"; ReadXML maps the same names back, so the two must change together.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef GEN_NAME As String, ByRef ID As String)
            w.WriteStartElement(GEN_NAME)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("NAME", Name)
            w.WriteElementString("A", CStr(MinXIndex))
            w.WriteElementString("B", CStr(EndIndex))
            w.WriteElementString("Multiplier", CStr(MaxZIndex))
            w.WriteElementString("C", CStr(Layer))

            WriteNode3DListToXML(w, Points, "Points", "Node")

            w.WriteEndElement()
        End Sub

        ''' <summary>
        ''' Children are matched by local name, and any other name is ignored; a missing element
        ''' leaves its field unchanged, and CInt throws on text that is not a number. Points is not
        ''' cleared here, so whatever it already holds is passed to ReadNode3DListFromXML as it is.
        ''' </summary>
        Public Sub ReadXML(ByRef node As Xml.XmlNode)
            For Each n As Xml.XmlNode In node.ChildNodes
                Select Case n.LocalName
                    Case "NAME" : Name = n.InnerText
                    Case "A" : Me.MinXIndex = CInt(n.InnerText)
                    Case "B" : Me.EndIndex = CInt(n.InnerText)
                    Case "Multiplier" : MaxZIndex = CInt(n.InnerText)
                    Case "C" : Me.Layer = CInt(n.InnerText)
                    Case "Points" : ReadNode3DListFromXML(n, Points)
                End Select
            Next
        End Sub

        ''' <summary>
        ''' Each point is cloned, so transforming the copy (as ReturnElevationArea does with
        ''' RotateInPlan) leaves the source path unchanged.
        ''' </summary>
        Public Shared Function Clone(ByRef source As PlanPath) As PlanPath
            If source Is Nothing Then Return Nothing
            Dim q1 As New PlanPath
            q1.Name = source.Name
            q1.EndIndex = source.EndIndex
            q1.MinXIndex = source.MinXIndex
            q1.MaxZIndex = source.MaxZIndex
            q1.Layer = source.Layer
            For Each p As SlabReinforcement.SlabPoint In source.Points
                q1.Points.Add(p.Clone())
            Next
            Return q1
        End Function

        ''' <summary>
        ''' Sums Node_Distance over consecutive point pairs, and a closed path adds the
        ''' last-to-first pair; for the corners of a unit square in order, an open path gives 3 and
        ''' a closed one gives 4.
        ''' </summary>
        Public Function ReturnPerimeterLength(ByVal closed As Boolean) As Double
            If Points Is Nothing Then Return 0
            If Points.Count <= 1 Then Return 0

            Dim TotalPathLength As Double = 0
            ' EndForLoop is the last index, and the loop stops one short of it so Points(i + 1)
            ' stays in range.
            Dim EndForLoop As Integer = Points.Count - 1
            For i As Integer = 0 To EndForLoop - 1 'At all but the last point

                TotalPathLength += Node_Distance(Points(i), Points(i + 1))
            Next
            If closed Then
                TotalPathLength += Node_Distance(Points(EndForLoop), Points(0)) ' the last


            End If
            Return TotalPathLength

        End Function
        ''' <summary>
        ''' Returns 0 unless both EndIndex and MinXIndex are at least 1. Points(1) is the pivot, and
        ''' the point farthest from it sets the direction. A clone is turned in plan by 2π − ang
        ''' about the pivot, which equals a turn of −ang, and Region_AreaXZ then takes the area of
        ''' the copy's X and Z coordinates.
        ''' </summary>
        Public Function ReturnElevationArea() As Double
            If Me.EndIndex < 1 Then Return 0
            If Me.MinXIndex < 1 Then Return 0
            'find the biggest vector
            Dim p As SlabReinforcement.SlabPoint = Points.Item(1).Clone()
            ' ii starts at 1 and therebest at 0, so if every point coincides with the pivot, v is
            ' the pivot itself.
            Dim ii As Integer = 1

            Dim thistemp, therebest As Double
            For i = 0 To Points.Count - 1
                thistemp = Node_Distance(p, Points.Item(i))
                ' The strict comparison keeps the first of several equally far points.
                If thistemp > therebest Then : ii = i : therebest = thistemp : End If
            Next

            Dim v As SlabReinforcement.SlabPoint = Points.Item(ii).Clone()
            Dim ang = FindAnglefromX(p, v)
            'Transform both points such that the longest vector is on the X axis
            Dim d1 As PlanPath = Clone(Me)
            d1.RotateInPlan((Math.PI * 2) - ang, p)
            Return Region_AreaXZ(d1.Points, False)
        End Function
        ''' <summary>
        ''' Uses the same farthest-point rotation as ReturnElevationArea. The return value is
        ''' whatever area holds after Region_Area_Centroid_XZ, which is handed both area and xbar.
        ''' </summary>
        Public Function ReturnCentroidElevation() As Double
            If EndIndex < 1 Then Return 0
            If Me.MinXIndex < 1 Then Return 0
            'find the biggest vector
            Dim p As SlabReinforcement.SlabPoint = Points.Item(1).Clone()
            Dim ii As Int32 = 1

            Dim thistemp, therebest As Double
            For i As Int32 = 0 To Points.Count - 1
                thistemp = Node_Distance(p, Points(i))
                If thistemp > therebest Then : ii = i : therebest = thistemp : End If
            Next

            Dim V As SlabReinforcement.SlabPoint = Points.Item(ii).Clone()
            Dim ang = FindAnglefromX(p, V)
            'Transform both points such that the longest vector is on the X axis
            Dim d1 As PlanPath = Clone(Me)
            d1.RotateInPlan((Math.PI * 2) - ang, p)
            Dim xbar As Double
            Dim area As Double = Region_AreaXZ(d1.Points, False)
            Region_Area_Centroid_XZ(d1.Points, xbar, area)
            Return area
        End Function

        ''' <summary>
        ''' Moves every point onto the plan line through P1 in the direction from Points(MinXIndex)
        ''' to Points(EndIndex). Its plan distance from P1 is multiplied by X, and its height above
        ''' P1 by Y. For example, with a line angle of 0, P1 at the origin, point (−3, 0, 2), X = 2
        ''' and Y = 0.5, the relative angle is not 0 (π, if FindAnglefromX gives π), so the point
        ''' becomes (−6, 0, 1).
        ''' </summary>
        Public Sub Resize(ByRef X As Double, ByRef Y As Double, ByRef P1 As SlabReinforcement.SlabPoint)
            Dim LineAngleInPlan = FindAnglefromX(Points(MinXIndex), Points(EndIndex))
            For Each pt As SlabReinforcement.SlabPoint In Points
                Dim p1p2dist As Double = Node_DistancePlan(pt, P1)
                Dim p1p2Elev As Double = pt.Z - P1.Z
                Dim RelAngle As Double = FindAnglefromX(P1, pt) - LineAngleInPlan
                ' An argument of −9999 leaves that part untouched: X governs the plan position and
                ' Y the elevation.
                If X <> -9999 Then
                    ' A relative angle that rounds to 0 at two decimals counts as lying ahead of
                    ' P1 along the line; every other point is placed on the opposite side.
                    If Math.Round(RelAngle, 2) = 0 Then
                        pt.X = P1.X + (p1p2dist * Math.Cos(LineAngleInPlan) * X)
                        pt.Y = P1.Y + (p1p2dist * Math.Sin(LineAngleInPlan) * X)
                    Else
                        pt.X = P1.X - (p1p2dist * Math.Cos(LineAngleInPlan) * X)
                        pt.Y = P1.Y - (p1p2dist * Math.Sin(LineAngleInPlan) * X)

                    End If
                End If
                If Y <> -9999 Then
                    pt.Z = P1.Z + (p1p2Elev * Y)
                End If

            Next
        End Sub

        ''' <summary>
        ''' Replaces each point's plan position with the V that FindProjectionPointToLineVector
        ''' gives for the line through P1 at angle. Z is always kept, and a point stays where it is
        ''' when the call returns False.
        ''' </summary>
        Public Sub ProjectToDirectionAngle(ByVal angle As Double, ByRef P1 As SlabReinforcement.SlabPoint)

            For Each pt As SlabReinforcement.SlabPoint In Points
                Dim V As New SlabReinforcement.SlabPoint
                If FindProjectionPointToLineVector(P1, angle, pt, V) Then
                    pt.X = V.X
                    pt.Y = V.Y
                End If

            Next

        End Sub

        'return az of pola line
        Public Function ReturnAngleXY() As Double
            ' With fewer than two points there is no direction, so the result is 0.
            If Points.Count <= 1 Then Return 0
            'Try to find the first line segment perpendicular to the global Z
            If (Me.EndIndex >= 0) And (Me.MinXIndex >= 0) Then
                ' When both indices are set, the angle runs from Points(MinXIndex) to
                ' Points(EndIndex). Any exception, such as an index past the end, is swallowed and
                ' ends at the Return 0 below.
                Try
                    Dim p1 As SlabReinforcement.SlabPoint = Points.Item(MinXIndex)
                    Dim p2 As SlabReinforcement.SlabPoint = Points.Item(EndIndex)
                    Return FindAnglefromX(p1, p2)
                Catch ex As Exception

                End Try
            Else
                Dim p10 As SlabReinforcement.SlabPoint = Points.Item(0)
                ' CInt rounds Count / 3 to the nearest integer, with halves going to the even one,
                ' so counts 2, 3 and 4 use index 1 and a count of 5 uses index 2; for any count of
                ' 2 or more, the index stays in range and differs from 0.
                Dim p20 As SlabReinforcement.SlabPoint = Points.Item(CInt(Points.Count / 3))
                Return FindAnglefromX(p10, p20)
            End If
            Return 0

        End Function

        ''' <summary>
        ''' Turns the path in plan by −ReturnAngleXY about P1, then works in a vertical section
        ''' whose horizontal axis is the turned X and whose vertical axis is Z (copied into Y). The
        ''' ray from P1 at RayAngle is tested against one segment after another: the first test
        ''' pairs Points(1) with Points(0), and after that each test pairs Points(i − 1) with
        ''' Points(i). The first hit is returned, and Nothing is returned when no segment is hit.
        ''' </summary>
        Public Function FindIntersectionTraditional(ByVal P1 As SlabReinforcement.SlabPoint, ByVal RayAngle As Double, ByRef outVector As SlabReinforcement.SlabPoint) As SlabReinforcement.SlabPoint

            Dim LineAngleInPlan = Me.ReturnAngleXY()

            Dim Pti1 As New SlabReinforcement.SlabPoint
            Dim Pti2 As New SlabReinforcement.SlabPoint
            Pti1 = Points.Item(1).Clone()
            Rotate_Coordinates(Pti1.X, Pti1.Y, P1.X, P1.Y, -LineAngleInPlan)
            Dim IntersectionResult, P1d As New SlabReinforcement.SlabPoint
            P1d = P1.Clone()
            ' A rotation about P1 leaves P1 where it is, so only its Z has to move into the Y slot
            ' to place the ray origin in the section plane.
            P1d.Y = P1.Z

            For i = 0 To Points.Count - 1
                Pti2 = Points.Item(i).Clone
                Rotate_Coordinates(Pti2.X, Pti2.Y, P1.X, P1.Y, -LineAngleInPlan)
                Dim r1 As New SlabReinforcement.SlabPoint
                Dim r2 As New SlabReinforcement.SlabPoint
                r2 = Pti2.Clone() : r2.Y = r2.Z
                r1 = Pti1.Clone()
                r1.Y = r1.Z
                If VectorLineSegmentIntersect(P1d, RayAngle, r1, r2, IntersectionResult, False) Then
                    Dim PipeLineSectionTransverseSlope As Double = FindAnglefromX(Pti1.X, Pti1.Z, Pti2.X, Pti2.Z)

                    ' Adding π/2 turns the segment's slope into the direction of its normal in the
                    ' section; a level segment (slope 0) gives an outVector of about (0, 0, 1).
                    PipeLineSectionTransverseSlope += Math.PI / 2
                    ' The three components form a unit vector: sin² + (cos² + sin²)·cos² = 1.
                    ' outVector is written only when a hit is found.
                    outVector.Z = Math.Sin(PipeLineSectionTransverseSlope)
                    outVector.X = Math.Cos(LineAngleInPlan) * Math.Cos(PipeLineSectionTransverseSlope)
                    outVector.Y = Math.Sin(LineAngleInPlan) * Math.Cos(PipeLineSectionTransverseSlope)
                    'tranform back

                    IntersectionResult = New SlabReinforcement.SlabPoint With {.X = IntersectionResult.X, .Y = P1.Y, .Z = IntersectionResult.Y}
                    ' Y starts at P1.Y, so turning back by +LineAngleInPlan puts the hit on the
                    ' vertical section plane through P1 in world coordinates.
                    Rotate_Coordinates(IntersectionResult.X, IntersectionResult.Y, P1.X, P1.Y, (LineAngleInPlan))
                    Return IntersectionResult
                Else
                    Pti1 = Pti2.Clone
                End If
            Next
            Return Nothing
        End Function


        ''' <summary>
        ''' Returns −1 for a missing or empty list; the strict comparison gives the lowest index
        ''' among equally close points.
        ''' </summary>
        Public Function FindClosestPointIndex(ByRef target As SlabReinforcement.SlabPoint) As Integer
            If Points Is Nothing Then Return -1
            If Points.Count = 0 Then Return -1

            Dim index As Integer = 0
            Dim bestdist As Double = Node_Distance(target, Points.Item(0))
            Dim dist As Double
            For i As Integer = 1 To Points.Count - 1
                dist = Node_Distance(target, Points.Item(i))
                If dist < bestdist Then : index = i : bestdist = dist : End If
            Next
            Return index

        End Function
    End Class

    Partial Public Class LiningSegment

        Public Name As String
        Public Outline As ExtractionPerimeter
        ''' <summary>
        ''' The constructor does not create this, so it may be Nothing; ModifyUnits and WriteToXML
        ''' check for that.
        ''' </summary>
        Public LiningCenterLine As PlanPath
        Public Cuts As List(Of ExtractionPerimeter)
        Public [Type] As Int32
        Public MatIndex As Int32
        ''' <summary>
        ''' Holds −1 from the constructor until it is set or read from XML.
        ''' </summary>
        Public LiningSectionIndex As Int32
        Public Sub New()
            Name = ""
            Outline = New ExtractionPerimeter
            Cuts = New List(Of ExtractionPerimeter)
            LiningSectionIndex = -1
        End Sub

        ''' <summary>
        ''' Passes the conversion to every part that exists; the cut entries themselves are not
        ''' checked for Nothing.
        ''' </summary>
        Public Sub ModifyUnits(ByRef u As UnitConversions.UnitConversion, ByRef DoRound As Boolean)
            If Outline IsNot Nothing Then Outline.ModifyUnits(u, DoRound)
            If LiningCenterLine IsNot Nothing Then LiningCenterLine.ModifyUnits(u, DoRound)
            If Cuts IsNot Nothing Then
                For Each cs As ExtractionPerimeter In Cuts
                    cs.ModifyUnits(u, DoRound)
                Next
            End If
        End Sub


        ''' <summary>
        ''' Each segment is written as a "CShape" element whose ID is its position in the list,
        ''' starting at 0; a list of Nothing still writes an empty wrapper.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As Xml.XmlWriter, ByRef segments As List(Of LiningSegment), ByRef elementName As String)
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString("ID", "CSHP")
            If segments IsNot Nothing Then
                Dim i As Int32 = -1
                For Each q1 As LiningSegment In segments
                    i += 1
                    q1.WriteToXML(writer, CStr(i), "CShape")
                Next
            End If

            writer.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Always assigns a new list, so a list the caller held before is not filled. Only "CShape"
        ''' children are read, so this pairs with the children of the wrapper written by
        ''' WriteXMLlist.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef nodes As Xml.XmlNodeList, ByRef segments As List(Of LiningSegment))
            segments = New List(Of LiningSegment)
            For Each n As Xml.XmlNode In nodes
                Select Case n.LocalName
                    Case "CShape"
                        Dim cs As New LiningSegment
                        cs.ReadXML(n.ChildNodes)
                        segments.Add(cs)
                End Select
            Next
        End Sub

        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String, ByRef GenName As String)
            w.WriteStartElement(GenName)
            w.WriteAttributeString("ID", ID)
            w.WriteElementString("NAME", Name)
            w.WriteElementString("TYPE", CStr([Type]))
            w.WriteElementString("MATERIAL_INDEX", CStr(MatIndex))
            ' NDSVER is written before the perimeter and the cuts, because ReadXML reads children
            ' in document order and needs the version before it parses "P" and "C".
            w.WriteElementString("NDSVER", CStr(UnitConversions.MyVersion))
            Outline.WriteToXML(w, "PERIMETER", "P")
            w.WriteElementString("LiningSectionIndex", CStr(LiningSectionIndex))
            If LiningCenterLine IsNot Nothing Then
                LiningCenterLine.WriteToXML(w, "LiningCenterLine", "LRP")
            End If

            Dim i As Int32 = -1
            For Each p As ExtractionPerimeter In Cuts
                i += 1
                p.WriteToXML(w, CStr(i), "C")

            Next
            w.WriteEndElement()


        End Sub
        ''' <summary>
        ''' Outline and Cuts are reset, but LiningCenterLine is only replaced when its element is
        ''' present, so an older value stays otherwise.
        ''' </summary>
        Public Sub ReadXML(ByRef nodes As Xml.XmlNodeList)
            Outline = New ExtractionPerimeter
            Cuts.Clear()
            ' A version that stays 0, because there is no NDSVER or it comes after the perimeter,
            ' selects the older layout.
            Dim currentversion As Double = 0
            For Each n As Xml.XmlNode In nodes
                Select Case n.LocalName
                    Case "NAME" : Name = n.InnerText
                    Case "TYPE" : [Type] = CInt(n.InnerText)
                    Case "MATERIAL_INDEX" : MatIndex = CInt(n.InnerText)
                    Case "NDSVER" : currentversion = CDbl(n.InnerText)
                    Case "P"
                        ' For version 0.801 or lower, the node itself goes to
                        ' Outline.Plan.ReadXML; for a later one, such as 0.9, its children go to
                        ' ExtractionPerimeter.ReadXML.
                        If currentversion <= 0.801 Then
                            Outline.Plan.ReadXML(n)
                        Else
                            Outline.ReadXML(n.ChildNodes)
                        End If
                    Case "C"
                        Dim newcut As New ExtractionPerimeter
                        If currentversion <= 0.801 Then
                            newcut.Plan.ReadXML(n)
                            Cuts.Add(newcut)
                        Else
                            newcut.ReadXML(n.ChildNodes)
                            Cuts.Add(newcut)

                        End If
                    Case "LiningSectionIndex" : LiningSectionIndex = CInt(n.InnerText)
                    Case "LiningCenterLine"
                        LiningCenterLine = New PlanPath
                        LiningCenterLine.ReadXML(n)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Builds a new list of cloned segments, so adding to or removing from the result does not
        ''' affect the source list.
        ''' </summary>
        Public Shared Function CloneList(ByRef source As List(Of LiningSegment)) As List(Of LiningSegment)
            Dim l As New List(Of LiningSegment)
            For Each p As LiningSegment In source
                l.Add(p.Clone())
            Next
            Return l
        End Function

    End Class

End Module
