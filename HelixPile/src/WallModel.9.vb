Imports DeepEx2
Imports ETABSv1
Imports Microsoft.Office


Partial Friend Module WallModel
    Partial Public Class WallSegment


        ''' <summary>
        ''' Tests each segment against the infinite line through P1AlongLine and P2AlongLine and
        ''' keeps the hit nearest to P2AlongLine in plan. On a hit, Pint gets a clone of that point,
        ''' WallIndex gets its position in WallSegments, and the result is True. With no hit, it
        ''' returns False and leaves both unchanged.
        ''' </summary>
        Public Shared Function IntersectionPointWithClosestWallSegment(ByRef P1AlongLine As SlabPoint, ByRef P2AlongLine As SlabPoint, ByRef Pint As SlabPoint, ByRef VerticalPLane As ProjectModel, ByRef WallSegments As List(Of WallSegment), Optional ByRef WallIndex As Integer = -1) As Boolean

            Dim IntPoints As New List(Of SlabPoint)
            Dim IntIndexToWall As New List(Of Integer)

            ' Starts at -1 and is raised before each test, so it equals the segment's position in
            ' WallSegments.
            Dim IndexUnderCheck As Integer = -1

            For Each Segment In WallSegments
                Dim IntPointLoc As New SlabPoint
                IndexUnderCheck += 1
                If Segment.IntersectionPointWithInfiniteLine(P1AlongLine, P2AlongLine, IntPointLoc, VerticalPLane) Then
                    IntPoints.Add(IntPointLoc.Clone)
                    IntIndexToWall.Add(IndexUnderCheck)
                End If
            Next

            If IntPoints.Count = 0 Then
                IntersectionPointWithClosestWallSegment = False
            ElseIf IntPoints.Count = 1 Then
                Pint = IntPoints(0).Clone
                WallIndex = IntIndexToWall(0)
                IntersectionPointWithClosestWallSegment = True
            Else
                Dim IntIndexToWallClosestPoint As Integer = Nothing
                Dim ClosestPoint As Double = Nothing
                Dim CurrentDistance As Double

                'sICHERHEIT; WENN NUR EIN VALUE VORHANDEN
                ClosestPoint = Node_DistancePlan(P2AlongLine, IntPoints(0))
                IntIndexToWallClosestPoint = 0

                'Find closest point
                For I = 1 To IntPoints.Count - 1
                    ' The strict less-than keeps the earlier segment when two hits are equally
                    ' far. Example: distances 4, 2 and 2 pick the second hit.
                    CurrentDistance = Node_DistancePlan(P2AlongLine, IntPoints(I))
                    If CurrentDistance < ClosestPoint Then
                        IntIndexToWallClosestPoint = I
                        ClosestPoint = CurrentDistance
                    End If
                Next
                Pint = IntPoints(IntIndexToWallClosestPoint).Clone
                WallIndex = IntIndexToWall(IntIndexToWallClosestPoint)
                IntersectionPointWithClosestWallSegment = True
            End If

        End Function

        ''' <summary>
        ''' Maps VCRS's plan outline from wall-local to world plan coordinates. The points are
        ''' cloned, rotated about the origin by the start-to-end angle, and shifted by the start
        ''' vertex, so local X runs along the wall from its start.
        ''' </summary>
        Public Function GenerateGlobalCutCoordinates(ByRef VCRS As LiningSegment, ByRef VFRONT As ProjectModel) As List(Of SlabPoint)

            Dim LOCPerimeter As New List(Of SlabPoint)
            Dim LocVertex0 As SlabPoint = GetStartVertexNode3D(VFRONT.Nodes, VFRONT.Connectors)
            Dim LocAngle As Double = GetAngleFromXrad(VFRONT.Nodes, VFRONT.Connectors)

            For Each VertexCR In VCRS.Outline.Plan.Points
                ' Working on clones keeps the rotation and move from altering the outline held by
                ' VCRS.
                Dim VERTEX_LOCAL As SlabPoint = VertexCR.Clone

                LOCPerimeter.Add(VERTEX_LOCAL)
            Next

            'Rotate
            Rotate_CoordinatesMult(LOCPerimeter, 0, 0, LocAngle)

            'Move 
            Move_Coordinates(LOCPerimeter, LocVertex0.X, LocVertex0.Y)

            Return LOCPerimeter

        End Function

        ''' <summary>
        ''' Writes IsActive(I) into each slot, so the array's own bounds decide which indices are
        ''' queried.
        ''' </summary>
        Public Sub UpdateActive_FEM(ByRef ActivityMatrix As Boolean())

            For I = 0 To ActivityMatrix.GetUpperBound(0)
                ActivityMatrix(I) = IsActive(I)
            Next

        End Sub

        ''' <summary>
        ''' Builds this segment's FE outline as a loop in its vertical plane. In single-item mode
        ''' (useSingleSection or the model flag) the loop is four corners: VertexTOP, VertexBOT,
        ''' then each one lowered by its depth. Otherwise it runs along the top positions and back
        ''' along the bottom ones. Every node gets 0 as its first argument.
        ''' </summary>
        Public Function Get_Perimeter_FEM(ByRef WallIndex As Integer) As List(Of HelixPile.FEnode3D)

            Dim IsSingleType As Boolean = Items.useSingleSection

            Get_Perimeter_FEM = New List(Of HelixPile.FEnode3D)

            Dim VertexTOP As NodeTools.Node = GetStartVertexDX(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors, True, CountryLookup.Project3D)
            Dim VertexBOT As NodeTools.Node = GetEndVertexDX(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors, True)

            Dim PileTailInternalDist As Double
            Dim PileHeadInternalDist As Double


            ' The depths start as the base wall lengths for the perimeter WallIndex:
            ' ReturnBaseWallLength for the start and ReturnBaseWallLengthEND for the end.
            If IsSingleType Or CountryLookup.Project3D.ModelProperties.ModelWallSegmentsAsSingleItems Then

                Get_Perimeter_FEM.Add(New HelixPile.FEnode3D(0, VertexTOP.X, VertexTOP.Y, VertexTOP.Z, 0))
                Get_Perimeter_FEM.Add(New HelixPile.FEnode3D(0, VertexBOT.X, VertexBOT.Y, VertexBOT.Z, 0))

                With CountryLookup.Project3D.WallPerimeters(WallIndex)
                    PileTailInternalDist = ReturnBaseWallLength(CountryLookup.Project3D.WallPerimeters(WallIndex), CountryLookup.Project3D.DesignSections)
                End With

                With CountryLookup.Project3D.WallPerimeters(WallIndex)
                    PileHeadInternalDist = ReturnBaseWallLengthEND(CountryLookup.Project3D.WallPerimeters(WallIndex), CountryLookup.Project3D.DesignSections)
                End With
                ' When only the model flag applies, the depths become the Z drop to the first and
                ' last bottom positions, rounded to two decimals. Example: a VertexTOP.Z of 0 and
                ' a first bottom Z of -11.996 give 12.00. With fewer than two bottom positions,
                ' the base lengths stay.
                If Not IsSingleType Then
                    'Falls die FULLY MODELED WALL Segemt_AS_SINGLE option nicht gewählt worden ist.

                    Dim CorrectionLenght As List(Of NodeTools.Node) = New List(Of NodeTools.Node)
                    CorrectionLenght = GetWallItemPositionBottom(CountryLookup.Project3D, True, False)
                    If CorrectionLenght.Count > 1 Then
                        PileTailInternalDist = Math.Round(VertexTOP.Z - CorrectionLenght(0).Z, 2)
                        PileHeadInternalDist = Math.Round(VertexBOT.Z - CorrectionLenght(CorrectionLenght.Count - 1).Z, 2)
                    End If
                End If

                ' The end corner is added before the start corner, so the nodes go round the
                ' rectangle. Example: a start depth of 12 and an end depth of 10 with both
                ' vertices at 0 give Z values 0, 0, -10, -12.
                Get_Perimeter_FEM.Add(New HelixPile.FEnode3D(0, VertexBOT.X, VertexBOT.Y, VertexBOT.Z - PileHeadInternalDist, 0))
                Get_Perimeter_FEM.Add(New HelixPile.FEnode3D(0, VertexTOP.X, VertexTOP.Y, VertexTOP.Z - PileTailInternalDist, 0))

            Else

                Dim PerimeterTop As New List(Of NodeTools.Node)
                PerimeterTop = GetWallItemPositionTop(CountryLookup.Project3D, True, False)

                Dim PerimeterBot As New List(Of NodeTools.Node)
                PerimeterBot = GetWallItemPositionBottom(CountryLookup.Project3D, True, False)


                For Each InsertBt In PerimeterTop
                    Get_Perimeter_FEM.Add(New HelixPile.FEnode3D(0, InsertBt.X, InsertBt.Y, InsertBt.Z, 0))
                Next

                ' Walking the bottom positions backwards closes the loop: the outline runs along
                ' the top from start to end, then along the bottom from end to start.
                For I = PerimeterBot.Count - 1 To 0 Step -1
                    Get_Perimeter_FEM.Add(New HelixPile.FEnode3D(0, PerimeterBot(I).X, PerimeterBot(I).Y, PerimeterBot(I).Z, 0))
                Next

            End If

        End Function


        ''' <summary>
        ''' Returns the X and Y parts of the unit vector from VertexTOP to VertexBOT, normalised by
        ''' the 3D length. Example: dx 3, dy 0 and dz 4 give length 5 and the result (0.6, 0).
        ''' Coincident vertices give NaN.
        ''' </summary>
        Public Function Get_v1_v2_FEM() As Double()
            'using Spdevec nur mit genau dx, dy

            Dim VertexTOP As NodeTools.Node = GetStartVertexDX(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors, True, CountryLookup.Project3D)
            Dim VertexBOT As NodeTools.Node = GetEndVertexDX(CountryLookup.Project3D.Nodes, CountryLookup.Project3D.Connectors, True)

            Dim V1V2Dist As Double = Math.Sqrt(((VertexBOT.X - VertexTOP.X) ^ 2) + ((VertexBOT.Y - VertexTOP.Y) ^ 2) + ((VertexBOT.Z - VertexTOP.Z) ^ 2))

            Get_v1_v2_FEM = New Double(1) {}

            Get_v1_v2_FEM(0) = (VertexBOT.X - VertexTOP.X) / V1V2Dist
            Get_v1_v2_FEM(1) = (VertexBOT.Y - VertexTOP.Y) / V1V2Dist

        End Function


    End Class


    Partial Public Class WallSegment2


        Public Name As String
        Public Tag As String = ""
        ''' <summary>
        ''' ReadXML replaces this manager when it reads Stages_WII, and WriteToXML skips it when it
        ''' is Nothing.
        ''' </summary>
        Public StageManager As New ItemActiveStageManager

        Public IsSlave As Boolean
        Public UseMainWallSection As Boolean = True
        Public WallSectionTag As String = ""

        Public Xoff As Double
        Public Top As Double
        Public Bottom As Double

        Public PositionOption As Integer

        Public LengthMode As Integer = 0

        ''' <summary>
        ''' DefaultFixity has the same value as FixityNone, which is also the starting value of both
        ''' fixity fields.
        ''' </summary>
        Public Const DefaultFixity As Integer = 0

        Public ConnectionTopFixityType As Integer = 0
        Public ConnectionBotFixityType As Integer = 0

        Public TOP_CONNECTION_TYPE As Integer = 0
        Public TOP_CONNECTED_ITEM_TAG As String = ""
        Public BOT_CONNECTION_TYPE As Integer = 0
        Public BOT_CONNECTED_ITEM_TAG As String = ""
        ''' <summary>
        ''' Connection type of an end that meets another wall element (its tag in *_CONNECTED_ITEM_TAG);
        ''' the model importer joins such ends to the named element.
        ''' </summary>
        Public Const ConnectionTypeItem As Integer = 2

        Public Const FixityNone As Integer = 0
        Public Const FixityFixed As Integer = 1
        Public Const FixityFree As Integer = 2

        ''' <summary>
        ''' Shared by every WallSegment2. GetNextTag raises it before use, so the generated tags run
        ''' "WL_0", "WL_1", and so on. Reading XML does not change it.
        ''' </summary>
        Public Shared LastTagNumber As Integer = -1


        ''' <summary>
        ''' Only a True flag draws a tag from the shared counter. Clone and ReadXMLlist pass False,
        ''' so they use up no numbers.
        ''' </summary>
        Public Sub New(Optional AutomaticCreateAndSetNextID As Boolean = False)
            If AutomaticCreateAndSetNextID Then Tag = GetNextTag()
        End Sub

        Public Shared Function GetNextTag() As String
            LastTagNumber += 1
            GetNextTag = "WL_" & LastTagNumber
        End Function


        ''' <summary>
        ''' The result is negative when Bottom lies above Top.
        ''' </summary>
        Public Function Height() As Double
            Height = Me.Top - Me.Bottom
        End Function


        ''' <summary>
        ''' MemberwiseClone makes a shallow copy, so the clone shares the original's StageManager.
        ''' With KeepTAG False, the Tag is blanked rather than replaced.
        ''' </summary>
        Public Function Clone(Optional ByVal KeepTAG As Boolean = True) As WallSegment2

            Clone = New WallSegment2(False)
            Clone = MemberwiseClone()
            If Not KeepTAG Then Clone.Tag = ""

        End Function


        ''' <summary>
        ''' Keeps every tag, so the tags are duplicated across both lists and the StageManager
        ''' objects are shared.
        ''' </summary>
        Public Shared Function CloneList(ByRef Orig As List(Of WallSegment2)) As List(Of WallSegment2)

            CloneList = New List(Of WallSegment2)

            For Each item In Orig
                CloneList.Add(item.Clone)
            Next

        End Function


        ''' <summary>
        ''' Wraps the items in one element named ListID with an empty ID attribute. Each item's ID
        ''' is its zero-based list position.
        ''' </summary>
        Public Shared Sub WriteToXMLlist(ByRef w As System.Xml.XmlWriter, ByRef Walllist As List(Of WallSegment2), ByRef ListID As String)
            w.WriteStartElement(ListID) '(S1) 
            w.WriteAttributeString("ID", "")


            Dim ID As Integer = -1

            For Each Itm In Walllist
                ID += 1
                Itm.WriteToXML(w, ID, "")

            Next


            w.WriteEndElement() 'ende (Liste)
        End Sub

        ''' <summary>
        ''' Each element name written here matches a case in ReadXML. Numbers and Booleans go
        ''' through CStr, so their text follows the current culture, and ReadXML converts them back
        ''' implicitly.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String, Optional ByVal GENNAME As String = "WallElement3D")
            w.WriteStartElement(GENNAME) '(S1) 
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("Name", Name)
            w.WriteElementString("TAG", Tag)

            w.WriteElementString("UseMainWallSection", CStr(Me.UseMainWallSection))
            w.WriteElementString("WallSectionTag", WallSectionTag)

            w.WriteElementString("XOFF", CStr(Me.Xoff))
            w.WriteElementString("TOP", CStr(Me.Top))
            w.WriteElementString("BOTTOM", CStr(Me.Bottom))
            w.WriteElementString("PositionOption", CStr(Me.PositionOption))

            w.WriteElementString("IsSlave", CStr(Me.IsSlave))

            w.WriteElementString("LengthMode", CStr(Me.LengthMode))

            w.WriteElementString("TOP_CONNECTION_TYPE", CStr(Me.TOP_CONNECTION_TYPE))
            w.WriteElementString("TOP_CONNECTED_ITEM_TAG", Me.TOP_CONNECTED_ITEM_TAG)
            w.WriteElementString("BOT_CONNECTION_TYPE", CStr(Me.BOT_CONNECTION_TYPE))
            w.WriteElementString("BOT_CONNECTED_ITEM_TAG", Me.BOT_CONNECTED_ITEM_TAG)
            w.WriteElementString("ConnectionBotFixityType", CStr(Me.ConnectionBotFixityType))
            w.WriteElementString("ConnectionTopFixityType", CStr(Me.ConnectionTopFixityType))

            If StageManager IsNot Nothing Then
                Me.StageManager.WriteToXML(w, "Stages_WII", "Stages_WI")
            End If

            w.WriteEndElement() 'ende (Liste)

        End Sub
        ''' <summary>
        ''' Unknown element names are ignored, and missing ones keep their current values. Fields
        ''' are set by implicit conversion of InnerText, so text that does not convert throws.
        ''' </summary>
        Sub ReadXML(ByRef NodeList As System.Xml.XmlNodeList)

            For Each SubItems As System.Xml.XmlNode In NodeList
                Select Case SubItems.LocalName
                    Case "Name"
                        Name = SubItems.InnerText
                    Case "TAG"
                        Tag = SubItems.InnerText
                    Case "UseMainWallSection"
                        UseMainWallSection = SubItems.InnerText
                    Case "WallSectionTag"
                        WallSectionTag = SubItems.InnerText
                    Case "XOFF"
                        Xoff = SubItems.InnerText
                    Case "TOP"
                        Top = SubItems.InnerText
                    Case "BOTTOM"
                        Bottom = SubItems.InnerText

                    Case "PositionOption"
                        PositionOption = SubItems.InnerText

                    Case "IsSlave"
                        IsSlave = SubItems.InnerText

                    Case "LengthMode"
                        LengthMode = SubItems.InnerText
                    Case "TOP_CONNECTION_TYPE"
                        TOP_CONNECTION_TYPE = SubItems.InnerText
                    Case "TOP_CONNECTED_ITEM_TAG"
                        TOP_CONNECTED_ITEM_TAG = SubItems.InnerText
                    Case "BOT_CONNECTION_TYPE"
                        BOT_CONNECTION_TYPE = SubItems.InnerText
                    Case "BOT_CONNECTED_ITEM_TAG"
                        BOT_CONNECTED_ITEM_TAG = SubItems.InnerText
                    Case "ConnectionBotFixityType"
                        ConnectionBotFixityType = SubItems.InnerText
                    Case "ConnectionTopFixityType"
                        ConnectionTopFixityType = SubItems.InnerText

                    ' A fresh manager replaces the current one, so stages are never merged.
                    Case "Stages_WII"
                        StageManager = New ItemActiveStageManager
                        Call StageManager.ReadXML(SubItems.ChildNodes)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Empties ObjList, then adds one item per child named WallElement3D, in document order.
        ''' Built with False, these items leave the tag counter untouched.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef NodeList As System.Xml.XmlNodeList, ByRef ObjList As List(Of WallSegment2))

            ObjList.Clear()

            For Each SubItems As System.Xml.XmlNode In NodeList
                Select Case SubItems.LocalName
                    Case "WallElement3D"
                        Dim Itm As New WallSegment2(False)
                        Itm.ReadXML(SubItems.ChildNodes)
                        ObjList.Add(Itm)

                End Select
            Next
        End Sub


        ''' <summary>
        ''' Performs a linear search in which the first matching tag wins. It returns Nothing for a
        ''' null list, an empty list or no match.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef WallList As List(Of WallSegment2), ByRef Tag As String) As WallSegment2

            If WallList Is Nothing Then
                Return Nothing
            ElseIf WallList.Count = 0 Then
                Return Nothing
            Else
                Dim I As Integer
                For I = 0 To WallList.Count - 1
                    If WallList(I).Tag = Tag Then
                        Return WallList(I)
                    End If
                Next
                Return Nothing
            End If

        End Function

        ''' <summary>
        ''' Uses the same search as ReturnFromTag but returns the index, or -1 when there is no
        ''' match.
        ''' </summary>
        Public Shared Function ReturnIndexFromTag(ByRef WallList As List(Of WallSegment2), ByRef Tag As String) As Integer

            If WallList Is Nothing Then
                Return -1
            ElseIf WallList.Count = 0 Then
                Return -1
            Else
                Dim I As Integer
                For I = 0 To WallList.Count - 1
                    If WallList(I).Tag = Tag Then
                        Return I
                    End If
                Next
                Return -1
            End If

        End Function

        ''' <summary>
        ''' Returns True when the other element lies wholly at or below Bottom, or wholly at or
        ''' above Top, so touching ends count. Example: for 0 to 10, an element at 10 to 15 gives
        ''' True and one at 5 to 12 gives False.
        ''' </summary>
        Public Function ElementsOverlapSides(ByRef OtherElement As WallSegment2) As Boolean
            If OtherElement.Top <= Me.Bottom Then
                Return True
            End If

            If OtherElement.Bottom >= Me.Top Then
                Return True
            End If

            Return False
        End Function

        ''' <summary>
        ''' Check if any of my elements overlaps with any other elements in the list.
        ''' </summary>
        Public Function ListOfOverlapItems(ByRef OtherList As List(Of WallSegment2)) As List(Of Integer)
            ' Collects, in ascending order, the OtherList indices for which ElementsOverlapSides
            ' returns True.
            ListOfOverlapItems = New List(Of Integer)

            For I As Integer = 0 To OtherList.Count - 1

                If ElementsOverlapSides(OtherList(I)) Then
                    ListOfOverlapItems.Add(I)
                End If
            Next
        End Function


        ''' <summary>
        ''' Applies the same test as the element overload, with the other element's Top and Bottom
        ''' passed in directly.
        ''' </summary>
        Public Function ElementsOverlapSides(ByRef OtherElementTop As Double, ByRef OtherElementBot As Double) As Boolean
            If OtherElementTop <= Me.Bottom Then
                Return True
            End If

            If OtherElementBot >= Me.Top Then
                Return True
            End If

            Return False
        End Function
    End Class

End Module
