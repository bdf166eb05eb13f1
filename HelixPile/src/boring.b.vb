' Describes a boring as a closed plan outline of 3D nodes with a top elevation zTOP and a
' BottomElevation, plus per-stage activity flags and stage-keyed soil assignments kept by the same
' rules as SoilZone. Each instance takes a text tag from the shared TagCounter, which is saved and
' restored with the list so new tags continue from the saved count, and ReturnFromTag finds a
' boring by it. ResetNodes pins every node to zTOP and, for one TYPE, rebuilds the outline from a
' project perimeter; ModifyBoring treats the span from zTOP to BottomElevation as one band and
' splices it into a BoringHelpers.Boring when a plan point falls inside the outline.
' GenerateGraphicsPath and SetExportCoordinates turn the outline into a screen path and into top
' and bottom coordinate rings.
Partial Module SoilModel
    ''' <summary>
    ''' Points are NodeTools.Node objects carrying X, Y and Z; the stage fields, bounds, Mesh and
    ''' mesh settings play the same roles as in SoilZone.
    ''' </summary>
    Public Class Boring
        Public TAG As String

        Public Name As String
        ''' <summary>
        ''' Shared by every Boring: each GetNextTag call advances it, including the one in every
        ''' constructor, and WriteXMLlist and ReadXMLlist persist it.
        ''' </summary>
        Public Shared TagCounter As Integer = -1
        ''' <summary>
        ''' Advances the counter and appends it to a fixed decoded prefix, so each call within a
        ''' session yields a tag not issued before.
        ''' </summary>
        Public Shared Function GetNextTag()
            TagCounter += BinaryResources.GetInt(0)
            Return TextDecoder.Decode("", 61770) & TagCounter
        End Function
        ''' <summary>
        ''' Linear search returning the first boring whose TAG equals Tag1, or Nothing; if two
        ''' borings share a tag, only the earlier one can be found.
        ''' </summary>
        Public Shared Function ReturnFromTag(ByRef B As List(Of Boring), ByRef Tag1 As String) As Boring
            For Each b1 In B
                If b1.TAG = Tag1 Then
                    Return b1
                End If
            Next
            Return Nothing
        End Function
        Public TYPE As Integer
        ''' <summary>
        ''' TYPE selects how ResetNodes treats the outline.
        ''' </summary>
        Public Const TypeFixed As Integer = 0
        Public Const TypeFree As Integer = 1
        ''' <summary>
        ''' Index into the project's Perimeters list, read only by ResetNodes.
        ''' </summary>
        Public PER_INDEX As Integer
        Public zTOP As Double = BinaryResources.GetDouble(8)
        Public BottomElevation As Double = BinaryResources.GetDouble(8)
        Public Points As New List(Of NodeTools.Node)
        Public IsActive As New List(Of Boolean)
        Public StageProperties As New List(Of StageProperty)
        Public Mesh As New PathDetection.PathShape
        Public xMin, Xmax, yMin, yMax As Double
        Public SoilIndex As New List(Of Integer)
        Public UseCustomFEmesh As Boolean = BinaryResources.GetInt(1) <> 0
        Public MeshDensity As Double = BinaryResources.GetDouble(9)
        ''' <summary>
        ''' Every construction takes the next tag and advances TagCounter, including those made by
        ''' Clone and ReadXMLlist, which then overwrite TAG as needed.
        ''' </summary>
        Public Sub New(Optional bolNoTagInit As Boolean = False)
            TAG = GetNextTag()
        End Sub
        ''' <summary>
        ''' Same as SoilZone.SetFromLine, but each vertex becomes a new Node built with a fixed
        ''' flag; Z is not set here and keeps whatever the Node constructor gives until ResetNodes
        ''' runs.
        ''' </summary>
        Public Sub SetFromLine(ByRef xx() As Double, ByRef YY() As Double, ByRef myStage As Integer, ByRef nStages As Integer,
                               Optional ByRef SoilIndex As Integer = 1)


            Dim N As Integer = xx.GetUpperBound(BinaryResources.GetInt(1))
            Me.Points.Clear()
            Dim SP1 As StageProperty
            If GeometryHelpers.Path_IsClockWise(xx, YY) Then
                If xx.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                    For i = xx.GetUpperBound(BinaryResources.GetInt(1)) To BinaryResources.GetInt(1) Step -1
                        Me.Points.Add(New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = xx(i), .Y = YY(i)})
                    Next
                End If
            Else
                If xx.GetUpperBound(BinaryResources.GetInt(1)) >= BinaryResources.GetInt(1) Then
                    For i = BinaryResources.GetInt(1) To xx.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                        Me.Points.Add(New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = xx(i), .Y = YY(i)})
                    Next
                End If
            End If
            Call ResetActive(nStages)
            Call SetActive(BinaryResources.GetInt(0) <> 0, myStage, nStages)
            SP1 = New StageProperty
            SP1.SoilIndex = SoilIndex
            SP1.MyStage = myStage
            StageProperties.Add(SP1)
            Call SetMinMaxXY()
        End Sub
        ''' <summary>
        ''' Keeps the existing nodes and only redoes the stage flags, appends a StageProperty and
        ''' recomputes the bounds.
        ''' </summary>
        Public Sub SetFromExistingPTS(ByRef myStage As Integer, ByRef nStages As Integer,
                                      Optional ByRef SoilIndex As Integer = 1)
            Call ResetActive(nStages)
            Call SetActive(BinaryResources.GetInt(0) <> 0, myStage, nStages)
            Dim SP1 As New StageProperty
            SP1.SoilIndex = SoilIndex
            SP1.MyStage = myStage
            StageProperties.Add(SP1)
            Call SetMinMaxXY()
        End Sub
        ''' <summary>
        ''' Works on a SoilZone list, forwarding to SoilZone.AddStage for each zone.
        ''' </summary>
        Public Shared Sub AddStage(ByRef S As List(Of SoilZone))
            For Each Z1 In S
                Call Z1.AddStage()
            Next
        End Sub
        Public Sub AddStage()
            Dim N As Integer = Me.IsActive.Count - BinaryResources.GetInt(0)
            If N >= BinaryResources.GetInt(1) Then
                Call Me.IsActive.Add(Me.IsActive(N))
            Else
                Call Me.IsActive.Add(BinaryResources.GetInt(0) <> 0)
            End If
        End Sub
        ''' <summary>
        ''' Resizes IsActive toward stage index iM; when growing, every new entry copies the flag at
        ''' the old end index, so activity carries forward into the added stages.
        ''' </summary>
        Public Sub AddStage(ByRef iM As Integer)
            Dim isEnd As Integer = -1
            If Not Me.IsActive Is Nothing Then
                isEnd = Me.IsActive.Count - BinaryResources.GetInt(0)
            End If
            If isEnd < iM Then
                Dim dY As Integer = isEnd + BinaryResources.GetInt(0)
                For i = dY To iM
                    Call Me.IsActive.Add(Me.IsActive(isEnd))
                Next
            ElseIf isEnd > iM Then
                Dim dY As Integer = iM
                For i = dY To isEnd + BinaryResources.GetInt(0)
                    Me.IsActive.Remove(i <> BinaryResources.GetInt(1))
                Next
            End If
        End Sub
        Public Shared Sub DeleteStage(ByRef myStage As Integer, ByRef B As List(Of Boring))
            For Each b1 In B
                Call b1.DeleteStage(myStage)
            Next
        End Sub
        ''' <summary>
        ''' Same renumbering as SoilZone.DeleteStage: entries at or after myStage move back one
        ''' stage and are clamped to the floor.
        ''' </summary>
        Public Sub DeleteStage(ByRef myStage As Integer)
            Call IsActive.RemoveAt(myStage)
            For Each p In Me.StageProperties
                If p.MyStage >= myStage Then
                    p.MyStage -= 1
                    p.MyStage = Math.Max(p.MyStage, BinaryResources.GetInt(1))
                End If
            Next
        End Sub
        Public Shared Sub InsertStage(ByRef myStage As Integer, ByRef B As List(Of Boring))
            For Each b1 In B
                Call b1.InsertStage(myStage)
            Next
        End Sub
        ''' <summary>
        ''' Duplicates the flag at myStage and shifts only entries strictly after it, as
        ''' SoilZone.InsertStage does.
        ''' </summary>
        Public Sub InsertStage(ByRef myStage As Integer)
            Dim State As Boolean = Me.IsActive(myStage)
            Call Me.IsActive.Insert(myStage, State)

            For Each p In Me.StageProperties
                If p.MyStage > myStage Then
                    p.MyStage += BinaryResources.GetInt(0)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Remaps SoilIndex values to their positions in SL, with the fixed default for unmatched
        ''' values, exactly as SoilZone.MatchSoilIndexes does.
        ''' </summary>
        Public Sub MatchSoilIndexes(ByRef SL As List(Of Integer))
            Dim i, j As Integer

            For i = Me.StageProperties.Count - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                If Not SL Is Nothing Then
                    For j = BinaryResources.GetInt(1) To SL.Count - BinaryResources.GetInt(0)
                        If Me.StageProperties(i).SoilIndex = SL(j) Then
                            Me.StageProperties(i).SoilIndex = j
                            GoTo Line1
                        End If
                    Next

                    Me.StageProperties(i).SoilIndex = BinaryResources.GetInt(0)
                End If
Line1:

            Next

        End Sub
        ''' <summary>
        ''' Rebuilds the flag list with the default flag for each stage up to Nstages.
        ''' </summary>
        Public Sub ResetActive(ByRef Nstages As Integer)
            Dim i As Integer

            Me.IsActive.Clear()
            For i = BinaryResources.GetInt(1) To Nstages
                Me.IsActive.Add(BinaryResources.GetInt(1) <> 0)
            Next
        End Sub
        ''' <summary>
        ''' Same range rule as SoilZone.SetActive: stages past the end are appended in order.
        ''' </summary>
        Public Sub SetActive(ByRef State As Boolean, ByRef Stage1 As Integer, ByRef Stage2 As Integer)
            Dim NC As Integer = Me.IsActive.Count - BinaryResources.GetInt(0)
            For i = Stage1 To Stage2
                If i <= NC Then
                    Me.IsActive(i) = State
                Else
                    Me.IsActive.Add(State)
                End If
            Next
        End Sub
        ''' <summary>
        ''' Deep copy of every field except Mesh; bolKeepTag decides whether the copy shares this
        ''' boring's TAG, in which case ReturnFromTag finds whichever of the two comes first in a
        ''' list, or takes a fresh tag.
        ''' </summary>
        Public Function Clone(ByVal bolKeepTag As Boolean) As Boring
            Dim y As New Boring(BinaryResources.GetInt(1) <> 0)
            Dim SP1 As StageProperty

            If bolKeepTag Then
                y.TAG = Me.TAG
            Else
                y.TAG = Boring.GetNextTag()
            End If

            y.Name = Me.Name

            For Each Pt1 In Me.Points
                ' Nodes are copied through Node.Clone with a fixed flag, so moving the copy does
                ' not move this boring's nodes.
                y.Points.Add(Pt1.Clone(BinaryResources.GetInt(0) <> 0))
            Next

            If Not Me.IsActive Is Nothing Then
                For Each b1 In Me.IsActive
                    y.IsActive.Add(b1)
                Next

            End If
            y.Xmax = Me.Xmax
            y.xMin = Me.xMin
            y.yMax = Me.yMax
            y.yMin = Me.yMin
            y.zTOP = Me.zTOP
            y.BottomElevation = Me.BottomElevation
            y.TYPE = Me.TYPE
            y.PER_INDEX = Me.PER_INDEX

            For Each i1 In Me.SoilIndex
                y.SoilIndex.Add(i1)
            Next

            For Each SP1 In Me.StageProperties
                y.StageProperties.Add(SP1.Clone)
            Next

            y.MeshDensity = Me.MeshDensity
            y.UseCustomFEmesh = Me.UseCustomFEmesh

            Return y
        End Function
        ''' <summary>
        ''' Clones every boring in order with the same fixed bolKeepTag flag.
        ''' </summary>
        Public Shared Function CloneList(ByRef b As List(Of Boring)) As List(Of Boring)
            Dim y As New List(Of Boring)
            For Each b1 In b
                y.Add(b1.Clone(BinaryResources.GetInt(0) <> 0))
            Next
            Return y
        End Function

        ''' <summary>
        ''' Edits each node's X and Y through the loop variable and refreshes the bounds; Z and both
        ''' elevations are unchanged, so this is a plan move only.
        ''' </summary>
        Public Sub Move(ByRef DX As Double, ByRef DY As Double)


            For Each i In Me.Points
                i.X += DX
                i.Y += DY
            Next

            Call Me.SetMinMaxXY()

        End Sub
        ''' <summary>
        ''' Forwards to SoilZone.ModifyUnits for each zone in a zone list.
        ''' </summary>
        Public Shared Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion, ByRef z As List(Of SoilZone))
            For Each i In z
                Call i.ModifyUnits(U)
            Next
        End Sub
        ''' <summary>
        ''' Scales node X, Y and Z, both elevations, the bounds and MeshDensity by U.L, so every
        ''' length of the boring stays in one unit.
        ''' </summary>
        Public Sub ModifyUnits(ByRef U As UnitConversions.UnitConversion)
            For Each i In Me.Points
                i.X *= U.L
                i.Y *= U.L
                i.Z *= U.L
            Next
            Me.BottomElevation *= U.L
            Me.zTOP *= U.L
            Me.xMin *= U.L
            Me.yMax *= U.L
            Me.Xmax *= U.L
            Me.yMin *= U.L
            Me.MeshDensity *= U.L
        End Sub

        ''' <summary>
        ''' Same clamping rule as SoilZone.GetActiveState.
        ''' </summary>
        Public Function GetActiveState(ByRef Stage As Integer) As Boolean
            If Me.IsActive.Count > BinaryResources.GetInt(1) Then
                Dim i As Integer
                i = Me.IsActive.Count - BinaryResources.GetInt(0)
                i = Math.Min(i, Stage)

                GetActiveState = Me.IsActive(i)
            Else
                GetActiveState = BinaryResources.GetInt(1) <> 0
            End If
        End Function
        ''' <summary>
        ''' Same resolution rule as SoilZone.GetSoilIndexAtStage: a seed entry starts the result and
        ''' the last entry passing the stage comparisons wins, with -1 and the default OCR when none
        ''' apply.
        ''' </summary>
        Public Function GetSoilIndexAtStage(ByRef CurrentStage As Integer, ByRef OCR As Double) As Integer
            Dim SoilIndex, iStage As Integer

            SoilIndex = -1
            iStage = BinaryResources.GetInt(1)

            OCR = BinaryResources.GetDouble(9)
            If Me.StageProperties.Count > BinaryResources.GetInt(1) Then
                SoilIndex = Me.StageProperties(BinaryResources.GetInt(1)).SoilIndex
                OCR = Me.StageProperties(BinaryResources.GetInt(1)).OCR
            End If

            For Each p In Me.StageProperties
                If p.MyStage < iStage = BinaryResources.GetInt(1) And p.MyStage > CurrentStage = BinaryResources.GetInt(1) Then
                    iStage = p.MyStage
                    SoilIndex = p.SoilIndex
                    OCR = p.OCR
                End If
            Next

            GetSoilIndexAtStage = SoilIndex
        End Function
        ''' <summary>
        ''' Bounds cover X and Y in plan only; node Z values are not considered.
        ''' </summary>
        Public Sub SetMinMaxXY()
            If Me.Points.Count > BinaryResources.GetInt(1) Then
                Dim i As Integer
                Me.Xmax = Me.Points(BinaryResources.GetInt(1)).X
                Me.yMax = Me.Points(BinaryResources.GetInt(1)).Y
                Me.xMin = Me.Points(BinaryResources.GetInt(1)).X
                Me.yMin = Me.Points(BinaryResources.GetInt(1)).Y
                If Me.Points.Count > BinaryResources.GetInt(0) Then
                    For i = BinaryResources.GetInt(1) To Me.Points.Count - BinaryResources.GetInt(0)
                        Me.Xmax = Math.Max(Me.Xmax, Me.Points(i).X)
                        Me.yMax = Math.Max(Me.yMax, Me.Points(i).Y)

                        Me.xMin = Math.Min(Me.xMin, Me.Points(i).X)
                        Me.yMin = Math.Min(Me.yMin, Me.Points(i).Y)
                    Next
                End If

            End If

        End Sub

        ''' <summary>
        ''' Builds per-stage soil indices with -1 for inactive stages; IsActive must cover every
        ''' stage up to Nstages.
        ''' </summary>
        Public Sub SetSoilIndexesForAllStages(ByRef Nstages As Integer)

            Me.SoilIndex.Clear()
            Dim i As Integer, Z As Double
            For i = BinaryResources.GetInt(1) To Nstages
                If Me.IsActive(i) Then
                    Me.SoilIndex.Add(Me.GetSoilIndexAtStage(i, Z))
                Else
                    Me.SoilIndex.Add(-1)
                End If
            Next


        End Sub

        Public Shared Sub WriteXMLlist(ByRef w As Xml.XmlWriter, ByRef Name As String, ByRef B As List(Of Boring))
            w.WriteStartElement(Name)
            w.WriteStartAttribute(TextDecoder.Decode("", 57680), TextDecoder.Decode("", 62992))

            ' TagCounter is written before the borings, so ReadXMLlist restores it before any
            ' boring from this list is created.
            w.WriteElementString(TextDecoder.Decode("", 60097), Boring.TagCounter)


            Dim i As Integer
            i = -1
            For Each B1 In B
                i += BinaryResources.GetInt(0)
                Call B1.WriteToXML(w, i)
            Next

            w.WriteEndElement()

        End Sub
        ''' <summary>
        ''' Appends borings to b, creating it when Nothing. For lists written by WriteXMLlist the
        ''' counter arrives first and each New Boring then advances it once more, so tags issued
        ''' after loading continue past the saved count.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef x1 As Xml.XmlNodeList, ByRef b As List(Of Boring))

            If b Is Nothing Then
                b = New List(Of Boring)
            End If

            For Each bb1 As Xml.XmlNode In x1
                Select Case bb1.LocalName

                    Case TextDecoder.Decode("", 60372)
                        Boring.TagCounter = CInt(bb1.InnerText)

                    Case TextDecoder.Decode("", 58754)
                        ' The constructor issues a tag of its own; ReadXML replaces it with the
                        ' saved TAG when the file has one.
                        Dim B1 As New Boring(BinaryResources.GetInt(1) <> 0)
                        B1.ReadXML(bb1.ChildNodes)
                        b.Add(B1)
                End Select
            Next

        End Sub
        ''' <summary>
        ''' Persists tag, name, type, perimeter index, nodes, flags, bounds, both elevations, soil
        ''' indices, stage properties and mesh settings; values go through implicit text conversion,
        ''' which ReadXML reverses.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)
            w.WriteStartElement(TextDecoder.Decode("", 58478))
            w.WriteStartAttribute(TextDecoder.Decode("", 58697), ID)

            w.WriteElementString(TextDecoder.Decode("", 63454), Me.TAG)
            w.WriteElementString(TextDecoder.Decode("", 57585), Me.Name)
            w.WriteElementString(TextDecoder.Decode("", 58073), Me.TYPE)
            w.WriteElementString(TextDecoder.Decode("", 57959), Me.PER_INDEX)

            Call XmlStore.WriteNodeListToXML(w, Me.Points, TextDecoder.Decode("", 59662), TextDecoder.Decode("", 61961))
            Call XmlStore.WriteBooleanListToXML(w, TextDecoder.Decode("", 60485), Me.IsActive, TextDecoder.Decode("", 61961))

            w.WriteElementString(TextDecoder.Decode("", 60894), Me.xMin)
            w.WriteElementString(TextDecoder.Decode("", 61180), Me.Xmax)
            w.WriteElementString(TextDecoder.Decode("", 57467), Me.yMin)
            w.WriteElementString(TextDecoder.Decode("", 58508), Me.yMax)


            w.WriteElementString(TextDecoder.Decode("", 60153), Me.zTOP)
            w.WriteElementString(TextDecoder.Decode("", 62055), Me.BottomElevation)

            Call XmlStore.WriteIntegerListToXML(w, TextDecoder.Decode("", 58127), Me.SoilIndex, TextDecoder.Decode("", 61961))

            Call StageProperty.WriteXMLlist(w, Me.StageProperties, TextDecoder.Decode("", 59276))

            w.WriteElementString(TextDecoder.Decode("", 60221), Me.MeshDensity)
            w.WriteElementString(TextDecoder.Decode("", 59264), Me.UseCustomFEmesh)

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Fields absent from the XML keep their current values; nodes are read by XmlStore with a
        ''' fixed flag, and bounds are recomputed from them at the end.
        ''' </summary>
        Public Sub ReadXML(ByRef x1 As Xml.XmlNodeList)

            For Each b As Xml.XmlNode In x1
                Select Case b.LocalName
                    Case TextDecoder.Decode("", 58666)
                        Me.TAG = b.InnerText
                    Case TextDecoder.Decode("", 59969)
                        Me.Name = b.InnerText

                    Case TextDecoder.Decode("", 60504)
                        Me.TYPE = b.InnerText

                    Case TextDecoder.Decode("", 59430)
                        Me.PER_INDEX = b.InnerText

                    Case TextDecoder.Decode("", 60198)
                        Call XmlStore.ReadNodeListXML(b.ChildNodes, Me.Points, BinaryResources.GetInt(1) <> 0)

                    Case TextDecoder.Decode("", 57744)
                        Call XmlStore.ReadBooleanListFromXML(b, Me.IsActive)
                    Case TextDecoder.Decode("", 62266)
                        Me.xMin = b.InnerText
                    Case TextDecoder.Decode("", 58262)
                        Me.Xmax = b.InnerText
                    Case TextDecoder.Decode("", 58290)
                        Me.yMin = b.InnerText
                    Case TextDecoder.Decode("", 58068)
                        Me.yMax = b.InnerText
                    Case TextDecoder.Decode("", 63042)
                        Call StageProperty.ReadList(b.ChildNodes, StageProperties)
                    Case TextDecoder.Decode("", 61187)

                        Call XmlStore.ReadIntegerListFromXML(b, Me.SoilIndex)


                    Case TextDecoder.Decode("", 63646)
                        Me.MeshDensity = b.InnerText
                    Case TextDecoder.Decode("", 61245)
                        Me.UseCustomFEmesh = b.InnerText
                    Case TextDecoder.Decode("", 58721)
                        Me.zTOP = b.InnerText
                    Case TextDecoder.Decode("", 61663)
                        Me.BottomElevation = b.InnerText
                End Select
            Next
            Call SetMinMaxXY()
        End Sub

        ''' <summary>
        ''' Same detection rule as SoilZone.ReturnDetectedList over a zone list; the zones must have
        ''' been drawn so their Mesh is set.
        ''' </summary>
        Public Shared Function ReturnDetectedList(ByRef xxx As Integer, ByRef iStage As Integer, ByRef PTZ As List(Of SoilZone)) As List(Of Integer)
            Dim i As Integer

            If PTZ.Count = 0 Then
                Return Nothing
            End If

            Dim temp1Detects As New List(Of Integer)

            i = -1
            For Each pt1 In PTZ
                i += BinaryResources.GetInt(0)
                If pt1.Mesh.IsDetected(xxx, iStage) Then
                    temp1Detects.Add(i)
                End If
            Next

            If temp1Detects.Count > BinaryResources.GetInt(1) Then
                Return temp1Detects
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Forwards to SoilZone.ModifyBoring for each zone in list order.
        ''' </summary>
        Public Shared Sub AdjustBoringForZones(ByRef B As BoringHelpers.Boring, ByRef Stage As Integer, ByRef Xat As Double,
                                               ByRef ocrs As List(Of EarthPressure.SoilLayer2), ByRef PTZ As List(Of SoilZone))
            For Each p1 In PTZ
                Call p1.ModifyBoring(B, Stage, Xat, ocrs)
            Next
        End Sub

        ''' <summary>
        ''' Splices this boring's soil into B when the boring is active and the plan point (Xat,
        ''' Yat) lies inside its outline: the band runs between zTOP and BottomElevation, and the
        ''' layer editing follows the same cases as SoilZone.ModifyBoring. Errors are shown in a
        ''' message box.
        ''' </summary>
        Public Sub ModifyBoring(ByRef B As BoringHelpers.Boring, ByRef Stage As Integer, ByRef Xat As Double, ByRef Yat As Double,
                                ByRef ocrs As List(Of EarthPressure.SoilLayer2))
            Try
                Dim ocr As Double
                If Not Me.GetActiveState(Stage) Then Exit Sub
                If Me.Points.Count <= BinaryResources.GetInt(3) Then
                    Exit Sub
                End If
                ' The bounds give a cheap rejection before the polygon test.
                If Xat < Me.xMin Or Xat > Me.Xmax Then Exit Sub
                If Yat < Me.yMin Or Yat > Me.yMax Then Exit Sub


                If GeometryHelpers.PointInPolygon(Me.Points, Xat, Yat) Then
                    ' ySects is sized from a fixed count and holds zTOP and BottomElevation, which
                    ' the sort below puts into the edge order the layer editing expects.
                    Dim ySects(BinaryResources.GetInt(3) - 1) As Double
                    ySects(BinaryResources.GetInt(1)) = Me.zTOP
                    ySects(BinaryResources.GetInt(0)) = Me.BottomElevation


                    Dim SoilIndex As Integer = Me.GetSoilIndexAtStage(Stage, ocr)

                    Call GeometryHelpers.Array_Sort(ySects, BinaryResources.GetInt(0) <> 0)
                    Call GeometryHelpers.Array_removeDuplicate(ySects)

                    If ySects.GetUpperBound(BinaryResources.GetInt(1)) = 0 Then
                        Exit Sub
                    End If

                    Dim NY As Integer = ySects.GetUpperBound(BinaryResources.GetInt(1))

                    'ensure that SYNU is not even.
                    If GeometryHelpers.IsEven(NY) Then
                        Call GeometryHelpers.Array_RemoveItem(ySects, NY - BinaryResources.GetInt(0))
                    End If

                    Dim EL As Double = B.Layers(BinaryResources.GetInt(1)).EL
                    Dim j As Integer

                    Dim i1 As Integer
                    Dim i2 As Integer
                    Dim l1 As BoringHelpers.SoilLayer
                    Dim l2 As Integer
                    For i = BinaryResources.GetInt(1) To ySects.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(3)
                        i1 = SurfaceLineModule.LayerIndexAtEL(B, ySects(i))
                        i2 = SurfaceLineModule.LayerIndexAtEL(B, ySects(i + BinaryResources.GetInt(0)))

                        ' The upper edge has no layer index at or above the threshold: the boring
                        ' layer is inserted at position GetInt(0) and what follows is trimmed by
                        ' the lower edge, as in SoilZone.ModifyBoring.
                        If i1 < BinaryResources.GetInt(0) Then

                            l1 = New BoringHelpers.SoilLayer
                            l1.EL = ySects(i)
                            l1.OCR = Math.Max(ocr, BinaryResources.GetDouble(9))
                            l1.SoilTypeIndex = SoilIndex
                            l1.Ko = EarthPressure.Ko_nOCR(ocrs(SoilIndex), ocr)

                            Call B.Layers.Insert(BinaryResources.GetInt(0), l1)

                            Select Case i2
                                Case Is < BinaryResources.GetInt(0)
                                    B.Layers(BinaryResources.GetInt(3)).EL = ySects(i + BinaryResources.GetInt(0))

                                Case Is = B.Layers.Count() - BinaryResources.GetInt(0)
                                    For j = B.Layers.Count() - BinaryResources.GetInt(3) To BinaryResources.GetInt(3) Step -1
                                        B.Layers.RemoveAt(j)
                                    Next
                                    Dim lastindex = B.Layers.Count - BinaryResources.GetInt(0)
                                    B.Layers(lastindex).EL = ySects(i + BinaryResources.GetInt(0))
                                Case Else
                                    'this should never occur!!!!. Hence ysect has more sections than boring...?
                                    i2 += BinaryResources.GetInt(0)
                                    'first set current el to 
                                    B.Layers(i2).EL = ySects(i + BinaryResources.GetInt(0))

                                    For j = i2 - BinaryResources.GetInt(0) To BinaryResources.GetInt(3) Step -1
                                        B.Layers.RemoveAt(j)
                                    Next

                            End Select
                        Else
                            ' Both edges fall in one layer: the boring's soil starts at the upper
                            ' edge and a copy of the host layer restarts at the lower edge; clay
                            ' with EL 12 and a boring spanning 9 to 4 leave clay at 12, the
                            ' boring's soil at 9 and clay again at 4.
                            If i1 = i2 Then
                                'we are within one layer
                                l1 = New BoringHelpers.SoilLayer
                                l1.EL = ySects(i)
                                l1.OCR = Math.Max(ocr, BinaryResources.GetDouble(9))
                                l1.SoilTypeIndex = SoilIndex
                                l1.Ko = EarthPressure.Ko_nOCR(ocrs(SoilIndex), ocr)

                                Dim l1b As New BoringHelpers.SoilLayer
                                B.Layers(i1).Copy(l1b)
                                l1b.EL = ySects(i + BinaryResources.GetInt(0))

                                If ySects(i) < B.Layers(i1).EL Then
                                    Call B.Layers.Insert(i1 + BinaryResources.GetInt(0), l1)
                                    l2 = i1 + BinaryResources.GetInt(3)
                                Else
                                    Call l1.Copy(B.Layers(i1))
                                    l2 = i1 + BinaryResources.GetInt(0)
                                End If

                                Call B.Layers.Insert(l2, l1b)

                            Else
                                'for i1
                                Dim l1b As New BoringHelpers.SoilLayer
                                Dim index3 As Integer

                                l1 = New BoringHelpers.SoilLayer
                                l1.EL = ySects(i)
                                l1.OCR = Math.Max(ocr, BinaryResources.GetDouble(9))
                                l1.SoilTypeIndex = SoilIndex
                                l1.Ko = EarthPressure.Ko_nOCR(ocrs(SoilIndex), ocr)


                                B.Layers(i2).Copy(l1b)
                                l1b.EL = ySects(i + BinaryResources.GetInt(0))

                                index3 = i2
                                If ySects(i) < B.Layers(i1).EL Then
                                    Call B.Layers.Insert(i1 + BinaryResources.GetInt(0), l1)
                                    l2 = i2 + BinaryResources.GetInt(0)
                                    index3 += BinaryResources.GetInt(0)
                                Else
                                    Call l1.Copy(B.Layers(i1))
                                    l2 = i2

                                End If
                                If ySects(i) < B.Layers(index3).EL Then
                                    Call B.Layers.Insert(index3, l1b)
                                Else
                                    Call l1b.Copy(B.Layers(index3))
                                End If

                                ' Removes layers whose EL lies strictly between the band edges,
                                ' walking backward so earlier positions stay valid.
                                For j = index3 - BinaryResources.GetInt(0) To i1 Step -1
                                    If B.Layers(j).EL > ySects(i + BinaryResources.GetInt(0)) And B.Layers(j).EL < ySects(i) Then
                                        Call B.Layers.RemoveAt(j)
                                    End If
                                Next

                            End If
                        End If
                    Next
                End If

            Catch ex As Exception
                ' The error text is shown and layers changed so far stay changed.
                Call MsgBox(ex.ToString())
            End Try
        End Sub


        Public Function IsIntersected(ByRef X1 As Double, ByRef bolCheckYAT As Boolean) As Boolean
            Try
                Return GeometryHelpers.PointInPolygon(Me.Points, X1, bolCheckYAT <> BinaryResources.GetInt(1))
            Catch ex As Exception
                ' Any exception in the polygon test yields the fixed default flag.
                Return BinaryResources.GetInt(1) <> 0
            End Try
        End Function

        ''' <summary>
        ''' Pins every node to zTOP; TypeFixed changes nothing more, while the TYPE matched by the
        ''' second case replaces the outline with the nodes of perimeter PER_INDEX in X1, each
        ''' placed at zTOP.
        ''' </summary>
        Public Sub ResetNodes(ByRef X1 As CountryLookup.ProjectModel)
            Dim i As Integer

            For Each pt In Me.Points
                pt.Z = Me.zTOP
            Next

            Select Case Me.TYPE
                Case TypeFixed

                    For Each pt In Me.Points
                        pt.Z = Me.zTOP
                    Next
                Case BinaryResources.GetInt(0)
                    ' An out-of-range PER_INDEX leaves the current nodes in place.
                    If Me.PER_INDEX >= BinaryResources.GetInt(1) AndAlso Me.PER_INDEX <= X1.Perimeters.Count - BinaryResources.GetInt(0) Then
                        Me.Points.Clear()
                        For i = BinaryResources.GetInt(1) To X1.Perimeters(Me.PER_INDEX).Points.Count - BinaryResources.GetInt(0)
                            Dim node As SlabReinforcement.SlabPoint = X1.Perimeters(Me.PER_INDEX).Points(i).ReturnNode3D(X1.Nodes, X1.Connectors)
                            ' Perimeter points that ReturnNode3D cannot resolve are skipped, so
                            ' the rebuilt outline may have fewer nodes than the perimeter has
                            ' points.
                            If node IsNot Nothing Then
                                Me.Points.Add(New NodeTools.Node(BinaryResources.GetInt(1) <> 0) With {.X = node.X, .Y = node.Y, .Z = Me.zTOP})
                            End If
                        Next
                    End If
            End Select

        End Sub
        ''' <summary>
        ''' Builds a closed screen path from the plan outline: optionally offset by yELoff, then
        ''' mapped with one Scale for both axes as X = xorigin + (x − Xmin)·Scale and Y = yorigin +
        ''' (Ymax − y)·Scale, rounded to whole pixels; xorigin = 100, Xmin = 0, Scale = 2 and x = 5
        ''' give 110. Errors are swallowed and the path built so far is returned.
        ''' </summary>
        Public Function GenerateGraphicsPath(ByRef SACC As GraphDrawing2.GraphSettings, ByRef xorigin As Integer, ByRef yorigin As Integer,
                                             ByRef Scale As Double, ByRef yELoff As Double) As Drawing2D.GraphicsPath
            Dim i, N As Integer

            Dim iX() As Integer
            Dim iY() As Integer
            Dim X() As Double
            Dim Y() As Double

            Dim ipath As New Drawing2D.GraphicsPath

            Try
                N = Me.Points.Count - BinaryResources.GetInt(0)
                ReDim iX(N)
                ReDim iY(N)
                ReDim X(N)
                ReDim Y(N)

                For i = BinaryResources.GetInt(1) To N
                    X(i) = Me.Points(i).X
                    Y(i) = Me.Points(i).Y
                Next

                ' A zero offset skips this step; Offset_Path writes back into the same X and Y
                ' arrays it reads.
                If yELoff <> BinaryResources.GetDouble(8) Then
                    'we need to offsettheToto
                    Call GeometryHelpers.Offset_Path(X, Y, X, Y, yELoff, BinaryResources.GetInt(1) <> 0)
                End If

                ' The starting point is converted before the loop because each pass draws a
                ' segment from the previous point.
                i = BinaryResources.GetInt(1)

                iX(i) = xorigin + (X(i) - SACC.Xmin) * Scale
                iY(i) = yorigin + (SACC.Ymax - Y(i)) * Scale

                For i = BinaryResources.GetInt(0) To N
                    iX(i) = xorigin + (X(i) - SACC.Xmin) * Scale
                    iY(i) = yorigin + (SACC.Ymax - Y(i)) * Scale

                    ipath.AddLine(iX(i - BinaryResources.GetInt(0)), iY(i - BinaryResources.GetInt(0)), iX(i), iY(i))
                Next
                ' Closing segment from the end point back to the start.
                ipath.AddLine(iX(N), iY(N), iX(BinaryResources.GetInt(1)), iY(BinaryResources.GetInt(1)))

            Catch ex As Exception
            End Try
            Return ipath
        End Function

        ''' <summary>
        ''' Adjusts every boring's flag list toward stage index myStage; a Nothing list is ignored.
        ''' </summary>
        Public Shared Sub AddStage(ByRef myStage As Integer,
                                   ByRef b As List(Of Boring))
            If b Is Nothing Then
            Else
                For Each b1 In b
                    b1.AddStage(myStage)

                Next
            End If
        End Sub
        ''' <summary>
        ''' Fills two rings from the same plan points, one at zTOP and one at BottomElevation,
        ''' describing the boring as a prism; all six arrays are resized from the node count before
        ''' filling.
        ''' </summary>
        Public Sub SetExportCoordinates(ByRef x1() As Double, ByRef y1() As Double, ByRef z1() As Double,
                                        ByRef X2() As Double, ByRef Y2() As Double, ByRef Z2() As Double)

            Dim i As Integer
            Dim N As Integer
            N = Me.Points.Count - BinaryResources.GetInt(0)

            ReDim x1(N)
            ReDim y1(N)
            ReDim z1(N)
            ReDim X2(N)
            ReDim Y2(N)
            ReDim Z2(N)

            For i = BinaryResources.GetInt(1) To N
                x1(i) = Me.Points(i).X
                y1(i) = Me.Points(i).Y
                z1(i) = Me.zTOP
                X2(i) = Me.Points(i).X
                Y2(i) = Me.Points(i).Y
                Z2(i) = Me.BottomElevation
            Next

        End Sub

    End Class
End Module
