Imports System.Xml

Partial Friend Module AlignmentModule

    Partial Public Class Station
        Public Name As String
        ''' <summary>
        ''' Passed to Alignment.ArcPoints as its last argument whenever GenerateNodes expands an arc
        ''' vertex, so changing it changes how every arc of this station is sampled; Clone,
        ''' WriteToXML and ReadXML all carry it.
        ''' </summary>
        Public Multiplier As Integer = BinaryResources.GetInt(21)
        Public Azimuth As Double = 0
        ''' <summary>
        ''' Rotation angle used only by addRectangle, which turns the new outline about PointOfRef's
        ''' X and Y through this angle; edditRectangle and AddCircle ignore it.
        ''' </summary>
        Public AngleFromX As Double = 0

        ''' <summary>
        ''' Anchor of the outline: addRectangle, edditRectangle and AddCircle build their points
        ''' relative to its X and Y. Move shifts it together with Points, so a later
        ''' RegeneratePoints rebuilds the outline at the moved place.
        ''' </summary>
        Public PointOfRef As New SlabReinforcement.SlabPoint

        ''' <summary>
        ''' Outline vertices, each with a shape code; GenerateNodes expands them into plan nodes,
        ''' and RegeneratePoints clears and refills them from the size fields.
        ''' </summary>
        Public Points As New List(Of AlignmentPoint)

        Public Depth As Double = 0


        Public EL_BASE As Double


        ''' <summary>
        ''' RegeneratePoints tests this against literals: 0 rebuilds a rectangle from Length and
        ''' width, 1 a circle from Radius, and 2 or any other value leaves Points untouched.
        ''' </summary>
        Public GENERAL_SHAPE_TYPE As Integer
        Public Const ModeNone As Integer = 0
        Public Const CircleShape As Integer = 1
        Public Const ModeSpecial As Integer = 2

        ''' <summary>
        ''' RegeneratePoints passes this as the y extent (iydim) of addRectangle, while Length is
        ''' passed as the x extent.
        ''' </summary>
        Public width As Double
        Public Length As Double
        Public Radius As Double
        Public ArcNumber As Integer = BinaryResources.GetInt(1)
        Public ShapeMaterial As New PathDetection.PathShape
        Public Offset As Double
        Public MyColor As Color = Color.DarkViolet
        ''' <summary>
        ''' ReadXML fills this from the element named CONSTRUCTION_MODE.
        ''' </summary>
        Public CONSTRUCTION_TYPE As Integer
        Public Const ConstructionNone As Integer = 0
        Public Const ConstructionStandard As Integer = 1
        Public Const ConstructionSpecial As Integer = 2

        Public TUNNEL_SECTION_TAG As String

        Public WALL_SECTION_TAG As String = ""


        Public WallSectionType As Integer = BinaryResources.GetInt(0)
        Public WallFace As Integer = BinaryResources.GetInt(1)
        Public Const EmbedNone As Integer = 0
        Public Const EmbedEnabled As Integer = 1
        Public WallEmbedUserRock As Double = BinaryResources.GetDouble(3)
        Public EmbedMode As Integer = BinaryResources.GetInt(1)
        Public Const SupportModeNone As Integer = 0
        Public Const SupportModeFixed As Integer = 1
        Public Const SupportModeFree As Integer = 2

#Region "SUPPORT ELEVATIONS"
        Public SupportSpacing As Double = BinaryResources.GetDouble(3)
        Public SupportELS As New List(Of Double)


        Public SupportElMode As Integer
        Public Const ElModeNone As Integer = 0
        Public Const ElModeActive As Integer = 1
        Public Const ElModeFixed As Integer = 2
        Public SupportDepths As New List(Of Double)

        Public ExcavateToCloseRock As Integer = BinaryResources.GetInt(1)
        Public Const ExcavateNone As Integer = 0
        Public Const ExcavateClose As Integer = 1
        Public TopElevation As Double = BinaryResources.GetDouble(2805)
        Public WaterElevation As Double = BinaryResources.GetDouble(2805)

#End Region

        Public WallTypeMode As Integer = BinaryResources.GetInt(1)
        Public Const XmlHelpers As Integer = 0
        Public Const WallTypeStandard As Integer = 1
        Public Const WallTypeCustom As Integer = 2
        Public WallTypeUser As Integer = BinaryResources.GetInt(3)
        Public LocationIsFixed As Boolean
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Keeps iPP.Clone rather than the caller's point, and takes the starting Depth from that
        ''' point's Z; every other field keeps its initializer.
        ''' </summary>
        Public Sub New(ByRef iPP As SlabReinforcement.SlabPoint)
            PointOfRef = iPP.Clone
            Depth = iPP.Z
        End Sub
        ''' <summary>
        ''' Returns Nothing for Nothing, and otherwise a new list holding each station's Clone in
        ''' the same order; an empty list yields an empty list.
        ''' </summary>
        Shared Function CloneList(ByRef _List As List(Of Station)) As List(Of Station)
            If _List Is Nothing Then Return Nothing
            CloneList = New List(Of Station)
            For Each oItem In _List
                CloneList.Add(oItem.Clone)
            Next
        End Function
        ''' <summary>
        ''' Builds a new Station through the parameterless constructor and assigns its fields one by
        ''' one; WallFace and ShapeMaterial are not assigned, so the result carries their initial
        ''' values rather than this station's.
        ''' </summary>
        Public Function Clone() As Station
            Clone = New Station
            With Clone
                .Name = Name
                .Multiplier = Multiplier
                .Azimuth = Azimuth
                .AngleFromX = AngleFromX
                .PointOfRef = PointOfRef.Clone
                .Depth = Depth
                .Length = Length
                .width = width
                .Radius = Radius
                .ArcNumber = ArcNumber

                .Offset = Offset
                ' Points goes through AlignmentPoint.CloneList instead of a plain assignment, so
                ' the two stations hold different list objects.
                .Points = AlignmentPoint.CloneList(Points)
                .MyColor = MyColor
                .TUNNEL_SECTION_TAG = TUNNEL_SECTION_TAG
                .CONSTRUCTION_TYPE = CONSTRUCTION_TYPE
                .WALL_SECTION_TAG = WALL_SECTION_TAG
                .EL_BASE = EL_BASE
                .GENERAL_SHAPE_TYPE = GENERAL_SHAPE_TYPE

                .WallSectionType = WallSectionType
                .WallEmbedUserRock = WallEmbedUserRock
                .EmbedMode = EmbedMode
                .SupportElMode = SupportElMode
                ' AddRange fills the clone's own newly constructed lists; because the items are
                ' Double values, later edits to either station's elevation or depth lists do not
                ' show in the other.
                .SupportELS.AddRange(SupportELS)
                .SupportDepths.AddRange(SupportDepths)
                .SupportSpacing = SupportSpacing
                .ExcavateToCloseRock = ExcavateToCloseRock
                .TopElevation = TopElevation
                .WaterElevation = WaterElevation
                .WallTypeMode = WallTypeMode
                .WallTypeUser = WallTypeUser
                .LocationIsFixed = LocationIsFixed
            End With
        End Function

        ''' <summary>
        ''' Despite the name, nothing is replaced: a new vertex built from the three coordinates is
        ''' appended to the end of Points with shape code BinaryResources.GetInt(1).
        ''' </summary>
        Public Sub SetLastPoint(ByVal iX As Double, ByVal iY As Double, ByVal iZ As Double)
            Dim iP As New SlabReinforcement.SlabPoint
            iP.X = iX
            iP.Y = iY
            iP.Z = iZ
            Points.Add(New AlignmentPoint(iP, BinaryResources.GetInt(1)))
        End Sub

        Public Sub removeLastPoint()
            ' Removes the entry at Points.Count minus BinaryResources.GetInt(0); when that index
            ' is outside the list, which is the case for an empty list, List.RemoveAt throws
            ' ArgumentOutOfRangeException.
            Points.RemoveAt(Points.Count - BinaryResources.GetInt(0))
        End Sub

        Public Sub AddPoint(ByVal iPCenter As SlabReinforcement.SlabPoint, iShape As Integer)
            Points.Add(New AlignmentPoint(iPCenter, iShape))
        End Sub
        ''' <summary>
        ''' Replaces Points with a closed five-vertex outline centred on PointOfRef, with every
        ''' vertex at PointOfRef's Z; each half side is the given dimension divided by
        ''' BinaryResources.GetDouble(11), and unlike addRectangle no AngleFromX rotation is
        ''' applied.
        ''' </summary>
        Public Sub edditRectangle(ByRef ixdim As Integer, ByRef iydim As Integer, ByRef iza As Double)
            Dim Cx As Double = PointOfRef.X
            Dim Cy As Double = PointOfRef.Y
            Dim Cz As Double = PointOfRef.Z

            Points.Clear()
            Dim iPoint As New SlabReinforcement.SlabPoint
            iPoint.Z = Cz
            iPoint.X = Cx - ixdim / BinaryResources.GetDouble(11)
            iPoint.Y = Cy + iydim / BinaryResources.GetDouble(11)
            ' Offsets from the centre run (−x, +y), (−x, −y), (+x, −y), (+x, +y), and the fifth
            ' vertex repeats the first so the outline ends where it started.
            Points.Add(New AlignmentPoint(iPoint, BinaryResources.GetInt(1)))

            iPoint.Y = Cy - iydim / BinaryResources.GetDouble(11)
            Points.Add(New AlignmentPoint(iPoint, BinaryResources.GetInt(1)))

            iPoint.X = Cx + ixdim / BinaryResources.GetDouble(11)
            Points.Add(New AlignmentPoint(iPoint, BinaryResources.GetInt(1)))

            iPoint.Y = Cy + iydim / BinaryResources.GetDouble(11)
            Points.Add(New AlignmentPoint(iPoint, BinaryResources.GetInt(1)))
            iPoint.X = Cx - ixdim / BinaryResources.GetDouble(11)
            iPoint.Y = Cy + iydim / BinaryResources.GetDouble(11)

            Points.Add(New AlignmentPoint(iPoint, BinaryResources.GetInt(1)))
        End Sub
        ''' <summary>
        ''' Appends without clearing, so RegeneratePoints clears Points first. The outline's edge at
        ''' PointOfRef.X is centred on PointOfRef.Y; it extends ixdim along +X and iydim divided by
        ''' BinaryResources.GetDouble(11) on either side in Y. Z is not set on these points.
        ''' </summary>
        Public Sub addRectangle(ByRef ixdim As Double, ByRef iydim As Double)
            Dim outlinePoints As New List(Of SlabReinforcement.SlabPoint)
            outlinePoints.Add(New SlabReinforcement.SlabPoint With {.X = PointOfRef.X, .Y = PointOfRef.Y - iydim / BinaryResources.GetDouble(11)})
            outlinePoints.Add(New SlabReinforcement.SlabPoint With {.X = PointOfRef.X + ixdim, .Y = PointOfRef.Y - iydim / BinaryResources.GetDouble(11)})
            outlinePoints.Add(New SlabReinforcement.SlabPoint With {.X = PointOfRef.X + ixdim, .Y = PointOfRef.Y + iydim / BinaryResources.GetDouble(11)})
            outlinePoints.Add(New SlabReinforcement.SlabPoint With {.X = PointOfRef.X, .Y = PointOfRef.Y + iydim / BinaryResources.GetDouble(11)})
            ' The fifth outline point repeats the first, so the rectangle closes on itself.
            outlinePoints.Add(New SlabReinforcement.SlabPoint With {.X = PointOfRef.X, .Y = PointOfRef.Y - iydim / BinaryResources.GetDouble(11)})


            ' The whole list is handed over before anything reaches Points, pivoting on
            ' PointOfRef's X and Y with AngleFromX as the angle.
            GeometryHelpers.Rotate_CoordinatesMult(outlinePoints, PointOfRef.X, PointOfRef.Y, AngleFromX)

            ' Copies the outline into Points from index BinaryResources.GetInt(1) through Count
            ' minus BinaryResources.GetInt(0), each copy with shape code
            ' BinaryResources.GetInt(1).
            For i = BinaryResources.GetInt(1) To outlinePoints.Count - BinaryResources.GetInt(0)
                Points.Add(New AlignmentPoint(outlinePoints(i), BinaryResources.GetInt(1)))
            Next

        End Sub
        ''' <summary>
        ''' Appends, without clearing, points sampled on a circle of the given radius about
        ''' PointOfRef, closed by repeating one sample. Circle vertices get shape code
        ''' BinaryResources.GetInt(0) while both rectangle builders use BinaryResources.GetInt(1),
        ''' and GenerateNodes branches on that code.
        ''' </summary>
        Public Sub AddCircle(ByRef iRadius As Double)
            Dim outlinePoints As New List(Of SlabReinforcement.SlabPoint)
            Dim nx As Double = BinaryResources.GetDouble(231)
            Dim iang = BinaryResources.GetDouble(397) - nx
            Dim deltaAng = nx
            ' Angle i runs from BinaryResources.GetDouble(8) in steps of nx, up to a bound one
            ' step below BinaryResources.GetDouble(397); each angle gives the point (X + r·cos i,
            ' Y + r·sin i).
            For i As Double = BinaryResources.GetDouble(8) To iang Step deltaAng
                outlinePoints.Add(New SlabReinforcement.SlabPoint With {.X = PointOfRef.X + iRadius * Math.Cos(i), .Y = PointOfRef.Y + iRadius * Math.Sin(i)})
            Next
            ' The closing point is a new SlabPoint copying the coordinates of the sample at index
            ' BinaryResources.GetInt(1), not that sample object itself.
            outlinePoints.Add(New SlabReinforcement.SlabPoint With {.X = outlinePoints(BinaryResources.GetInt(1)).X, .Y = outlinePoints(BinaryResources.GetInt(1)).Y})
            ' Reversing the list flips the direction in which the circle's outline is traversed.
            outlinePoints.Reverse()

            For i As Integer = BinaryResources.GetInt(1) To outlinePoints.Count - BinaryResources.GetInt(0)
                Points.Add(New AlignmentPoint(outlinePoints(i), BinaryResources.GetInt(0)))
            Next
        End Sub
        ''' <summary>
        ''' Builds the plan node list from Points. Plain vertices are added unless they coincide in
        ''' plan with the previous node, and arc vertices are expanded through Alignment.ArcPoints
        ''' into sampled points. ReturnPerimeterLength, ReturnArea and IntersectionPointsWithPath
        ''' all work on this result.
        ''' </summary>
        Public Function GenerateNodes() As List(Of SlabReinforcement.SlabPoint)

            Dim IPNTS As New List(Of SlabReinforcement.SlabPoint)

            ' Seeding the list with a clone of the vertex at index BinaryResources.GetInt(1) gives
            ' every later duplicate check a previous node; an empty Points list makes this
            ' indexing throw.
            IPNTS.Add(Points(BinaryResources.GetInt(1)).Point.Clone)

            Dim n = Points.Count - BinaryResources.GetInt(0)

            For ki = BinaryResources.GetInt(0) To n

                ' ni is the index of the last node in IPNTS; it is recomputed after each AddRange
                ' so that duplicate checks compare against the true tail.
                Dim ni = IPNTS.Count - BinaryResources.GetInt(0)
                ' Select Case takes the first matching Case, so a shape code equal to both 0 and
                ' BinaryResources.GetInt(0) is handled as a plain vertex; codes matching neither
                ' case add no node.
                Select Case Points(ki).Shape
                    Case 0
                        If GeometryHelpers.NodesMatchPlan(IPNTS(ni), Points(ki).Point, BinaryResources.GetInt(1)) = False Then _
                            IPNTS.Add(Points(ki).Point.Clone)
                    Case BinaryResources.GetInt(0)

                        ' Away from the end of the list, the arc is defined by the previous
                        ' vertex, the next vertex and this vertex as its third point, with
                        ' Multiplier setting the sampling.
                        If ki < n Then
                            If Points(ki).Shape = BinaryResources.GetInt(0) Then
                                Try
                                    Dim iPntA = Points(ki - BinaryResources.GetInt(0)).Point.Clone
                                    Dim iPntB = Points(ki + BinaryResources.GetInt(0)).Point.Clone
                                    Dim iPntC = Points(ki).Point.Clone
                                    Dim iPA As List(Of SlabReinforcement.SlabPoint) = Alignment.ArcPoints(iPntA, iPntB, iPntC, Points(ki).Shape, Multiplier)

                                    If iPA IsNot Nothing Then

                                        ' The arc's first sample is dropped when it coincides with
                                        ' the current tail, and its last when it coincides with
                                        ' the next vertex, so joints are not doubled.
                                        If GeometryHelpers.NodesMatchPlan(IPNTS(ni), iPA(BinaryResources.GetInt(1)), BinaryResources.GetInt(1)) Then iPA.RemoveAt(BinaryResources.GetInt(1))
                                        If GeometryHelpers.NodesMatchPlan(iPA(iPA.Count - BinaryResources.GetInt(0)), Points(ki + BinaryResources.GetInt(0)).Point, BinaryResources.GetInt(0)) Then _
                                            iPA.RemoveAt(iPA.Count - BinaryResources.GetInt(0))
                                        IPNTS.AddRange(iPA)
                                        ni = IPNTS.Count - BinaryResources.GetInt(0)
                                        If GeometryHelpers.NodesMatchPlan(IPNTS(ni), Points(ki + BinaryResources.GetInt(0)).Point, BinaryResources.GetInt(1)) = False Then _
                                            IPNTS.Add(Points(ki + BinaryResources.GetInt(0)).Point.Clone)
                                        ' Advancing ki inside the For loop makes the loop skip the
                                        ' vertex just used as the arc's end, which has already
                                        ' been appended.
                                        ki += BinaryResources.GetInt(0)
                                    Else
                                        ' When ArcPoints returns Nothing, the arc vertex is kept
                                        ' as an ordinary corner.
                                        If GeometryHelpers.NodesMatchPlan(IPNTS(ni), Points(ki).Point, BinaryResources.GetInt(1)) = False Then _
                                            IPNTS.Add(Points(ki).Point.Clone)
                                    End If

                                Catch ex As Exception
                                    ' Any exception while building the arc falls back to keeping
                                    ' the arc vertex as an ordinary corner.
                                    If GeometryHelpers.NodesMatchPlan(IPNTS(ni), Points(ki).Point, BinaryResources.GetInt(1)) = False Then _
                                        IPNTS.Add(Points(ki).Point.Clone)
                                End Try
                            Else
                                If GeometryHelpers.NodesMatchPlan(IPNTS(ni), Points(ki).Point, BinaryResources.GetInt(1)) = False Then _
                                    IPNTS.Add(Points(ki).Point.Clone)
                            End If

                        ElseIf n > BinaryResources.GetInt(0) Then
                            ' For an arc vertex in the last position, the arc is taken from the
                            ' vertices at ki − BinaryResources.GetInt(3) and ki −
                            ' BinaryResources.GetInt(0) together with this one.
                            ' Alignment.AddLimitedArchPoints merges the samples into IPNTS before
                            ' the vertex itself is appended, unless it duplicates the tail.
                            Dim iPntA = Points(ki - BinaryResources.GetInt(3)).Point.Clone
                            Dim iPntB = Points(ki).Point.Clone
                            Dim iPntC = Points(ki - BinaryResources.GetInt(0)).Point.Clone
                            Dim iPA As List(Of SlabReinforcement.SlabPoint) = Alignment.ArcPoints(iPntA, iPntB, iPntC, Points(ki).Shape, Multiplier)
                            If iPA IsNot Nothing Then Alignment.AddLimitedArchPoints(IPNTS, iPA, Points(ki - BinaryResources.GetInt(0)).Point)
                            ni = IPNTS.Count - BinaryResources.GetInt(0)
                            If GeometryHelpers.NodesMatchPlan(IPNTS(ni), Points(ki).Point, BinaryResources.GetInt(1)) = False Then _
                                IPNTS.Add(Points(ki).Point.Clone)
                        Else
                            ' Otherwise no arc is attempted, and the vertex is appended like a
                            ' plain corner unless it duplicates the tail.
                            ni = IPNTS.Count - BinaryResources.GetInt(0)
                            If GeometryHelpers.NodesMatchPlan(IPNTS(ni), Points(ki).Point, BinaryResources.GetInt(1)) = False Then _
                                IPNTS.Add(Points(ki).Point.Clone)
                        End If

                End Select

            Next

            GenerateNodes = IPNTS
        End Function

        Public Function Shape(ByRef ind As Integer) As Integer
            ' An index outside Points throws ArgumentOutOfRangeException.
            Return Points(ind).Shape
        End Function
        ''' <summary>
        ''' Writes one child list per entry of roadRefs, in order, under a single wrapper element;
        ''' roadRefs must not be Nothing because it is enumerated without a check.
        ''' </summary>
        Public Shared Sub WriteXmlRoadref(ByRef writer As XmlWriter, ByRef roadRefs As List(Of List(Of Integer)), Optional ByRef elementName As String = "StationRoadRefList")
            writer.WriteStartElement(elementName)
            Dim i As Integer = -1
            For Each oitem In roadRefs
                i += BinaryResources.GetInt(0)
                Call XmlStore.WriteIntegerListToXML(writer, TextDecoder.Decode("", 58441), oitem, TextDecoder.Decode("", 60061))
            Next
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' A Nothing list still produces the wrapper element with its attribute and no children.
        ''' </summary>
        Public Shared Sub WriteXMLlist(ByRef writer As XmlWriter, ByRef stations As List(Of Station), Optional ByRef elementName As String = "StationTemplateList")
            writer.WriteStartElement(elementName)
            writer.WriteAttributeString(TextDecoder.Decode("", 62854), TextDecoder.Decode("", 58615))
            If stations IsNot Nothing Then
                Dim i As Integer = -1
                For Each oitem In stations
                    ' The counter passed as each station's ID starts at -1 and is advanced by
                    ' BinaryResources.GetInt(0) before every write.
                    i = i + BinaryResources.GetInt(0)
                    Call oitem.WriteToXML(writer, i)
                Next
            End If
            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Values are written as text through Visual Basic's implicit conversion of numbers and
        ''' Booleans to String, and ReadXML converts them back. Offset, SupportSpacing,
        ''' WallSectionType and WallFace are not written, so a reloaded station keeps their initial
        ''' values.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 63494), ID)
            w.WriteAttributeString(TextDecoder.Decode("", 59884), ID)
            w.WriteElementString(TextDecoder.Decode("", 63649), Name)
            w.WriteElementString(TextDecoder.Decode("", 61406), Multiplier)
            w.WriteElementString(TextDecoder.Decode("", 58790), Azimuth)
            w.WriteElementString(TextDecoder.Decode("", 61380), AngleFromX)
            Call XmlStore.WriteNode3D(w, PointOfRef, TextDecoder.Decode("", 60677), TextDecoder.Decode("", 63376))
            ' Vertices are written as stored, with their shape codes, not as the expanded
            ' GenerateNodes output.
            Call AlignmentPoint.WriteXMLlist(w, Points, TextDecoder.Decode("", 62303))

            w.WriteElementString(TextDecoder.Decode("", 60732), Depth)
            w.WriteElementString(TextDecoder.Decode("", 60845), width)
            w.WriteElementString(TextDecoder.Decode("", 60652), Length)
            w.WriteElementString(TextDecoder.Decode("", 58576), ArcNumber)
            w.WriteElementString(TextDecoder.Decode("", 60786), Radius)
            ' The color is stored as a single packed ARGB Integer; ReadXML rebuilds it with
            ' Color.FromArgb.
            w.WriteElementString(TextDecoder.Decode("", 57512), MyColor.ToArgb)

            w.WriteElementString(TextDecoder.Decode("", 60447), TUNNEL_SECTION_TAG)
            w.WriteElementString(TextDecoder.Decode("", 61882), CONSTRUCTION_TYPE)
            ' ReadXML matches this element through the same TextDecoder.Decode call, so the two
            ' must change together.
            w.WriteElementString(TextDecoder.Decode("", 60132), WALL_SECTION_TAG)
            w.WriteElementString(TextDecoder.Decode("", 63499), EL_BASE)
            w.WriteElementString(TextDecoder.Decode("", 62821), GENERAL_SHAPE_TYPE)


            w.WriteElementString(TextDecoder.Decode("", 58574), EmbedMode)
            w.WriteElementString(TextDecoder.Decode("", 59902), WallEmbedUserRock)
            w.WriteElementString(TextDecoder.Decode("", 60766), SupportElMode)
            Call XmlStore.WriteDoubleListToXML(w, TextDecoder.Decode("", 60369), SupportELS, TextDecoder.Decode("", 60872))
            Call XmlStore.WriteDoubleListToXML(w, TextDecoder.Decode("", 57737), SupportDepths, TextDecoder.Decode("", 61502))

            w.WriteElementString(TextDecoder.Decode("", 59090), ExcavateToCloseRock)
            w.WriteElementString(TextDecoder.Decode("", 62380), TopElevation)
            w.WriteElementString(TextDecoder.Decode("", 59686), WaterElevation)
            w.WriteElementString(TextDecoder.Decode("", 62236), WallTypeMode)
            w.WriteElementString(TextDecoder.Decode("", 62128), WallTypeUser)
            w.WriteElementString(TextDecoder.Decode("", 61804), LocationIsFixed)
            w.WriteEndElement()
        End Sub

    End Class

End Module
