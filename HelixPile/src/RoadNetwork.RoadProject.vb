' Keeps a whole road network, its segments in Roads and their crossings in Intersections, whose
' RoadIndices point back into Roads, and derives everything else from those two lists. Import runs
' from DXF polylines or terrain meshes through reprojection and RoadSegment.ImportFromDXF; after a
' DXF import FindCrossSections fills Intersections. SaveToXML writes the network, and ReadXML
' reads a file into a new project. Route search treats intersections as a graph in which two are
' neighbours when they share a road, grows paths from both ends with GetNextIntersection until
' they meet, and GetIntermidiatepointsfromroads cuts the road points between two positions.
Imports System.Xml

Partial Friend Module RoadNetwork
    Public Class RoadProject
        Public Name, GoogleID As String
        Public BaseEL As Double = 0
        ''' <summary>
        ''' Shared, so ReadXML on any project changes it for every RoadProject.
        ''' </summary>
        Public Shared Draw As Boolean = True
        Public Roads As New List(Of RoadSegment)
        ''' <summary>
        ''' Each entry's RoadIndices are positions in Roads, so removing or reordering roads
        ''' invalidates them.
        ''' </summary>
        Public Intersections As New List(Of RoadIntersection)
        ''' <summary>
        ''' Moved and scaled together with Roads and Intersections but not written by SaveToXML.
        ''' </summary>
        Public SelectedRoads As New List(Of RoadSegment)
        ''' <summary>
        ''' Filled by getallroadsaslines, which appends without clearing.
        ''' </summary>
        Public OutputRoads As New List(Of RoadSegment)
        Public Sub New()
        End Sub


        ''' <summary>
        ''' Finds roads whose ends touch another road's end within a distance of 2 and continue it
        ''' at a matching angle, then writes the result to OutputRoads. For every ordered pair (i,
        ''' j) the ends are tested in the order start-start, start-end, end-start, end-end, and only
        ''' the first pair closer than 2 is checked with AngleCalc. Each accepted join appends [i,
        ''' j, end flag, 0] to Indeces, the end flag being 0 for road i's start and 1 for its end.
        ''' Every road needs at least two points.
        ''' </summary>
        Sub getallroadsaslines()
            Dim HelpingIndex1 As New List(Of Integer)
            Dim HelpingIndex2 As New List(Of Integer)
            Dim Indeces As New List(Of List(Of Integer))

            For i = 0 To Roads.Count - 1
                ' One flag per road is appended before its inner loop, so
                ' HelpingIndex1(HelpingIndex1.Count - 1) and HelpingIndex2(HelpingIndex2.Count -
                ' 1) are the start and end flags of road i.
                HelpingIndex1.Add(0)
                HelpingIndex2.Add(0)
                For j = 0 To Roads.Count - 1
                    If i <> j Then
                        Dim Temporaryindex As New List(Of Integer)
                        Dim Temporaryvalue1 = Roads(i).Points(0)
                        Dim Temporaryvalue2 = Roads(j).Points(0)
                        Dim DistanceStartStart = GeometryHelpers.Node_Distance(Temporaryvalue1, Temporaryvalue2)
                        Roads(j).Points(0) = Temporaryvalue2
                        Roads(i).Points(0) = Temporaryvalue1
                        If DistanceStartStart < 2 Then
                            Dim tempValue1, tempValue2, tempValue3, tempValue4 As NodeTools.Node
                            tempValue1 = Roads(i).Points(1)
                            tempValue2 = Roads(i).Points(0)
                            tempValue3 = Roads(j).Points(0)
                            tempValue4 = Roads(j).Points(1)
                            ' The four points run along road i into the joint and out along road
                            ' j, which is the order AngleCalc compares.
                            Dim Temp = AngleCalc(tempValue1, tempValue2, tempValue3, tempValue4)
                            Roads(j).Points(1) = tempValue4
                            Roads(j).Points(0) = tempValue3
                            Roads(i).Points(0) = tempValue2
                            Roads(i).Points(1) = tempValue1
                            ' Only the first aligned join at a road's start is recorded; later
                            ' matches at the same end of road i are ignored because its flag is
                            ' already 1.
                            If Temp = True AndAlso HelpingIndex1(HelpingIndex1.Count - 1) = 0 Then
                                Temporaryindex.Add(i)
                                Temporaryindex.Add(j)
                                Temporaryindex.Add(0)
                                Temporaryindex.Add(0)
                                Indeces.Add(Temporaryindex)
                                HelpingIndex1(HelpingIndex1.Count - 1) = 1
                            End If
                        Else
                            Dim tempStart = Roads(i).Points(0)
                            Dim tempEnd = Roads(j).Points(Roads(j).Points.Count - 1)
                            Dim DistanceStartEnd = GeometryHelpers.Node_Distance(tempStart, tempEnd)
                            Roads(j).Points(Roads(j).Points.Count - 1) = tempEnd
                            Roads(i).Points(0) = tempStart

                            ' Start of i against end of j: road j's last two points are passed in
                            ' reverse so the chain still runs from road i through the joint into
                            ' road j.
                            If DistanceStartEnd < 2 Then
                                Dim tempvalue1, tempvalue2, tempvalue3, tempvalue4 As NodeTools.Node
                                tempvalue1 = Roads(i).Points(1)
                                tempvalue2 = Roads(i).Points(0)
                                tempvalue3 = Roads(j).Points(Roads(j).Points.Count - 1)
                                tempvalue4 = Roads(j).Points(Roads(j).Points.Count - 2)
                                Dim Temp = AngleCalc(tempvalue1, tempvalue2, tempvalue3, tempvalue4)
                                Roads(j).Points(Roads(j).Points.Count - 2) = tempvalue4
                                Roads(j).Points(Roads(j).Points.Count - 1) = tempvalue3
                                Roads(i).Points(0) = tempvalue2
                                Roads(i).Points(1) = tempvalue1
                                If Temp = True AndAlso HelpingIndex1(HelpingIndex1.Count - 1) = 0 Then
                                    Temporaryindex.Add(i)
                                    Temporaryindex.Add(j)
                                    Temporaryindex.Add(0)
                                    Temporaryindex.Add(0)
                                    Indeces.Add(Temporaryindex)
                                    HelpingIndex1(HelpingIndex1.Count - 1) = 1
                                End If
                            Else
                                Dim tempvalue1 = Roads(i).Points(Roads(i).Points.Count - 1)
                                Dim tempvalue2 = Roads(j).Points(0)
                                Dim DistanceEndStart = GeometryHelpers.Node_Distance(tempvalue1, tempvalue2)
                                Roads(j).Points(0) = tempvalue2
                                Roads(i).Points(Roads(i).Points.Count - 1) = tempvalue1
                                ' End of i against start of j is recorded with end flag 1 and sets
                                ' the flag in HelpingIndex2.
                                If DistanceEndStart < 2 Then
                                    Dim Temp1, Temp2 As NodeTools.Node
                                    Temp1 = Roads(i).Points(Roads(i).Points.Count - 2)
                                    Temp2 = Roads(i).Points(Roads(i).Points.Count - 1)
                                    Dim Value1 = Roads(j).Points(0)
                                    Dim Value2 = Roads(j).Points(1)
                                    Dim Temp = AngleCalc(Temp1, Temp2, Value1, Value2)
                                    Roads(j).Points(1) = Value2
                                    Roads(j).Points(0) = Value1
                                    Roads(i).Points(Roads(i).Points.Count - 1) = Temp2
                                    Roads(i).Points(Roads(i).Points.Count - 2) = Temp1
                                    If Temp = True AndAlso HelpingIndex2(HelpingIndex2.Count - 1) = 0 Then
                                        Temporaryindex.Add(i)
                                        Temporaryindex.Add(j)
                                        Temporaryindex.Add(1)
                                        Temporaryindex.Add(0)
                                        Indeces.Add(Temporaryindex)
                                        HelpingIndex2(HelpingIndex2.Count - 1) = 1
                                    End If
                                Else
                                    Dim tempvalue3 = Roads(i).Points(Roads(i).Points.Count - 1)
                                    Dim tempvalue4 = Roads(j).Points(Roads(j).Points.Count - 1)
                                    Dim DistanceEndEnd = GeometryHelpers.Node_Distance(tempvalue3, tempvalue4)
                                    Roads(j).Points(Roads(j).Points.Count - 1) = tempvalue4
                                    Roads(i).Points(Roads(i).Points.Count - 1) = tempvalue3
                                    ' End-end is the last case tried and is reached only when none
                                    ' of the three pairs above was closer than 2.
                                    If DistanceEndEnd < 2 Then
                                        Dim tempvalue5, tempvalue6, tempvalue7, tempvalue8 As NodeTools.Node
                                        tempvalue5 = Roads(i).Points(Roads(i).Points.Count - 2)
                                        tempvalue6 = Roads(i).Points(Roads(i).Points.Count - 1)
                                        tempvalue7 = Roads(j).Points(Roads(j).Points.Count - 1)
                                        tempvalue8 = Roads(j).Points(Roads(j).Points.Count - 2)
                                        Dim Temp = AngleCalc(tempvalue5, tempvalue6, tempvalue7, tempvalue8)
                                        Roads(j).Points(Roads(j).Points.Count - 2) = tempvalue8
                                        Roads(j).Points(Roads(j).Points.Count - 1) = tempvalue7
                                        Roads(i).Points(Roads(i).Points.Count - 1) = tempvalue6
                                        Roads(i).Points(Roads(i).Points.Count - 2) = tempvalue5
                                        If Temp = True AndAlso HelpingIndex2(HelpingIndex2.Count - 1) = 0 Then
                                            Temporaryindex.Add(i)
                                            Temporaryindex.Add(j)
                                            Temporaryindex.Add(1)
                                            Temporaryindex.Add(0)
                                            Indeces.Add(Temporaryindex)
                                            HelpingIndex2(HelpingIndex2.Count - 1) = 1
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next j
            Next i
            ' Roads with neither end joined go to OutputRoads unchanged.
            For i = 0 To HelpingIndex2.Count - 1
                If HelpingIndex2(i) = 0 And HelpingIndex1(i) = 0 Then
                    OutputRoads.Add(Roads(i))
                End If
            Next
            ' A road joined at exactly one end is passed through getroadfromlists with the angle
            ' from its first to its last point; a road joined at both ends is added by neither
            ' loop.
            For i = 0 To HelpingIndex1.Count - 1
                If HelpingIndex1(i) > 0 And HelpingIndex2(i) = 0 Then
                    Dim StartAngle As Double = GeometryHelpers.FindAnglefromX(Roads(i).Points(0), Roads(i).Points(Roads(i).Points.Count - 1))
                    OutputRoads.Add(getroadfromlists(Roads(i), i, -1, Indeces, StartAngle))
                ElseIf HelpingIndex2(i) > 0 And HelpingIndex1(i) = 0 Then
                    Dim StartAngle As Double = GeometryHelpers.FindAnglefromX(Roads(i).Points(0), Roads(i).Points(Roads(i).Points.Count - 1))
                    OutputRoads.Add(getroadfromlists(Roads(i), i, -1, Indeces, StartAngle))
                End If
            Next

        End Sub
        ''' <summary>
        ''' Builds a road from the join records in indexLists whose first entry is index1 and whose
        ''' second is not index2, and skips all of them once startAngle holds the value of
        ''' GetDouble(2843). Each such record copies base elevation, draw flag, type and width, but
        ''' not Name or GoogleID, and appends its points to the same TempRoad, so several records
        ''' add several copies. Returns TempRoad when a record matched, otherwise the very road
        ''' object it was given, as Object since no type is declared.
        ''' </summary>
        Public Function getroadfromlists(ByRef road As RoadSegment, ByRef index1 As Integer, ByRef index2 As Integer, ByRef indexLists As List(Of List(Of Integer)), ByRef startAngle As Double)
            Dim TempRoad As New RoadSegment
            Dim Breakbut As Boolean = False
            For Each Res In indexLists
                If Res(0) = index1 And Res(1) <> index2 And startAngle <> BinaryResources.GetDouble(2843) Then
                    Breakbut = True
                    If Res(2) = 0 Then
                        TempRoad.BaseEL = road.BaseEL
                        TempRoad.Draw = road.Draw
                        TempRoad.RoadType = road.RoadType
                        TempRoad.Width = road.Width

                        ' For a start join (end flag 0) the points are added in reverse, starting
                        ' from the second-to-last: points p0..p3 give p2, p1, p0.
                        For i = 1 To road.Points.Count - 1
                            TempRoad.Points.Add(road.Points(road.Points.Count - 1 - i))
                        Next i
                        If TempRoad.Points.Count > 0 Then
                            Dim tempP1, tempP2 As NodeTools.Node
                            tempP1 = TempRoad.Points(0)
                            tempP2 = TempRoad.Points(TempRoad.Points.Count - 1)
                            Dim Angle = GeometryHelpers.FindAnglefromX(tempP1, tempP2)
                            TempRoad.Points(TempRoad.Points.Count - 1) = tempP2
                            TempRoad.Points(0) = tempP1
                            ' When the new direction, reduced with Mod by GetDouble(10), exceeds
                            ' startAngle's by more than GetDouble(2844), startAngle becomes the
                            ' stop value; Math.Abs is taken before Mod, so both sides are
                            ' non-negative.
                            If Math.Abs(Angle) Mod BinaryResources.GetDouble(10) > Math.Abs(startAngle) Mod BinaryResources.GetDouble(10) + BinaryResources.GetDouble(2844) Then
                                startAngle = BinaryResources.GetDouble(2843)
                            End If
                        End If
                        ' The recursive call walks on from the neighbour Res(1) while excluding a
                        ' step back to Res(0); its returned road is not kept, and what carries
                        ' back is startAngle, passed ByRef, where a stop value halts matching in
                        ' this call as well.
                        getroadfromlists(TempRoad, Res(1), Res(0), indexLists, startAngle)
                    Else
                        TempRoad.BaseEL = road.BaseEL
                        TempRoad.Draw = road.Draw
                        TempRoad.RoadType = road.RoadType
                        TempRoad.Width = road.Width
                        ' For an end join (end flag 1) the points are kept in order without the
                        ' first: p0..p3 give p1, p2, p3.
                        For i = 1 To road.Points.Count - 1
                            TempRoad.Points.Add(road.Points(i))
                        Next i
                        If TempRoad.Points.Count > 0 Then
                            Dim tempP1, tempP2 As NodeTools.Node
                            tempP1 = TempRoad.Points(0)
                            tempP2 = TempRoad.Points(TempRoad.Points.Count - 1)
                            Dim Angle = GeometryHelpers.FindAnglefromX(tempP1, tempP2)
                            TempRoad.Points(TempRoad.Points.Count - 1) = tempP2
                            TempRoad.Points(0) = tempP1
                            If Math.Abs(Angle) Mod BinaryResources.GetDouble(10) > Math.Abs(startAngle) Mod BinaryResources.GetDouble(10) + BinaryResources.GetDouble(2844) Then
                                startAngle = BinaryResources.GetDouble(2843)
                            End If
                        End If
                        getroadfromlists(TempRoad, Res(1), Res(0), indexLists, startAngle)
                    End If
                End If
            Next
            If Breakbut = True Then
                Return TempRoad
            Else
                Return road
            End If
        End Function
        ''' <summary>
        ''' Tests whether two end segments continue each other: true when the direction from P1 to
        ''' P2 matches that from P3 to P4, or when the three-point angle of P1, P2, P3 matches that
        ''' of P2, P3, P4, each within compareangles' range of 2. Or evaluates both comparisons.
        ''' </summary>
        Public Shared Function AngleCalc(ByRef P1 As NodeTools.Node, ByRef P2 As NodeTools.Node, ByRef P3 As NodeTools.Node, ByRef P4 As NodeTools.Node) As Boolean
            Dim Angle1 = GeometryHelpers.FindAngle_From3Points(P1, P2, P3)
            Dim Angle2 = GeometryHelpers.FindAngle_From3Points(P2, P3, P4)
            Dim AngleX1 = GeometryHelpers.FindAnglefromX(P1, P2)
            Dim AngleX2 = GeometryHelpers.FindAnglefromX(P3, P4)

            If compareangles(AngleX1, AngleX2, 2) Or compareangles(Angle1, Angle2, 2) Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Both angles are reduced with Mod by GetDouble(10) and accepted when they differ by at
        ''' most Range times GetDouble(242). Mod keeps the sign of the dividend, so it only removes
        ''' whole multiples and does not bring a negative angle and a positive one together.
        ''' </summary>
        Public Shared Function compareangles(ByRef FirstAngle As Double, ByRef SecondAngle As Double, Optional ByVal Range As Double = 2) As Boolean
            Dim Angle1 = FirstAngle Mod BinaryResources.GetDouble(10)
            Dim Angle2 = SecondAngle Mod BinaryResources.GetDouble(10)
            If Math.Abs(Angle1 - Angle2) <= Range * BinaryResources.GetDouble(242) Then
                Return True
            Else
                Return False
            End If
        End Function
        ''' <summary>
        ''' Multiplies every road point's X and Y by lm.L and, with Rounding, rounds them to lm.h
        ''' decimal places through Math.Round. Each node is replaced by a new one carrying only X
        ''' and Y, so Z ends up with the value a new Node starts with. Intersections get only their
        ''' Center scaled; their Points are left as they were.
        ''' </summary>
        Public Sub ModifyUnitsCadMapper(ByRef lm As UnitConversions.UnitConversion, ByRef Rounding As Boolean)
            For i = 0 To Roads.Count - 1
                For j = 0 To Roads(i).Points.Count - 1
                    Dim scaledNode As New NodeTools.Node(False)
                    scaledNode.X = Roads(i).Points(j).X * lm.L
                    scaledNode.Y = Roads(i).Points(j).Y * lm.L
                    Roads(i).Points(j) = scaledNode
                    If Rounding = True Then
                        Dim temp As New NodeTools.Node(False)
                        temp.X = Math.Round(scaledNode.X, lm.h)
                        temp.Y = Math.Round(scaledNode.Y, lm.h)
                        Roads(i).Points(j) = temp
                    End If
                Next j
            Next i
            For i = 0 To Intersections.Count - 1
                Dim scaledNode As New NodeTools.Node(False)
                scaledNode.X = Intersections(i).Center.X * lm.L
                scaledNode.Y = Intersections(i).Center.Y * lm.L
                Intersections(i).Center = scaledNode
                If Rounding = True Then
                    Dim Temp As New NodeTools.Node(False)

                    Temp.X = Math.Round(scaledNode.X, lm.h)
                    Temp.Y = Math.Round(scaledNode.Y, lm.h)
                    Intersections(i).Center = Temp
                End If
            Next i
        End Sub
        ''' <summary>
        ''' UnitSystem 1 scales by GetDouble(2845) and UnitSystem 2 by GetDouble(2846), both with
        ''' rounding; any other unit system leaves the coordinates alone.
        ''' </summary>
        Public Sub ModifyUnitsCadMapperRead(ByRef JJ As ProjectInfoHelper.ProjectInfo2, ByRef Rounding As Boolean)
            Dim XX As UnitConversions.UnitConversion
            Dim CibRefresh = False
            Select Case JJ.UnitSystem
                Case 1
                    XX.L = BinaryResources.GetDouble(2845)
                    CibRefresh = True
                Case 2
                    XX.L = BinaryResources.GetDouble(2846)
                    CibRefresh = True
            End Select
            If CibRefresh = True Then
                ModifyUnitsCadMapper(XX, True)
            End If
        End Sub
        ''' <summary>
        ''' Writes nothing when Intersections is empty. Otherwise, after an optional Yes/No prompt,
        ''' it deletes Roads.mrk in filepath, swallowing any exception such as for a missing file,
        ''' and writes Roads.chik there in UTF-8 through SaveToXML, which also closes the writer.
        ''' </summary>
        Public Sub StartSaveToXML(ByRef filepath As String, Optional ByVal Showmessage As Boolean = False)
            Dim lres As Integer
            If Intersections.Count > 0 Then
                If Showmessage = True Then
                    lres = MsgBox("", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "")
                Else
                    lres = MsgBoxResult.Yes
                End If
                If lres = MsgBoxResult.Yes Then
                    Try
                        My.Computer.FileSystem.DeleteFile(filepath & "\Roads.mrk")
                    Catch ex As Exception

                    End Try
                    Dim writer As New XmlTextWriter(filepath & "\Roads.chik", System.Text.Encoding.UTF8)
                    SaveToXML(writer)

                End If
            End If
        End Sub

        ''' <summary>
        ''' Writes a standalone document with a "Road_Project" root holding the project fields, then
        ''' every road's "Road" element and every intersection's "IntersectionPoint" element. The
        ''' writer is closed at the end, so the caller cannot reuse it. Draw is the shared flag,
        ''' written through implicit conversion as "True" or "False".
        ''' </summary>
        Public Sub SaveToXML(ByRef writer As XmlTextWriter)
            writer.WriteStartDocument(True)

            writer.WriteStartElement("Road_Project")

            writer.WriteElementString("Name", Name)
            writer.WriteElementString("GoogleID", GoogleID)
            writer.WriteElementString("Base_EL", BaseEL)
            writer.WriteElementString("Draw", Draw)

            For Each oRoad As RoadSegment In Roads
                oRoad.SaveToXML(writer)
            Next

            For Each Element As RoadIntersection In Intersections
                Element.SaveToXML(writer)
            Next

            writer.WriteEndElement()
            writer.Close()

        End Sub
        ''' <summary>
        ''' Returns a new project and leaves this one unchanged: endindexbeofore ends on the last
        ''' backslash or dot of path, the files of the folder named by the text before it are
        ''' listed, and only an exact match for path &amp; "\Road_Project.chik" is read, after an
        ''' optional Yes/No prompt. With no match, or on No, an empty RoadProject comes back, as
        ''' Object since no type is declared.
        ''' </summary>
        Public Function StartReadXML(ByRef path As String, Optional ByVal ShowMessages As Boolean = False)
            Dim Project As New RoadProject
            Dim endindexbeofore As Integer = 0
            For i = 0 To path.Length - 1
                If path(i) = "\" Or path(i) = "." Then
                    endindexbeofore = i
                End If
            Next
            Dim fs As String() = IO.Directory.GetFiles(path.Substring(0, endindexbeofore))
            For Each f As String In fs
                If f = path & "\Road_Project.chik" Then
                    Dim result As Integer
                    If ShowMessages = True Then
                        result = MsgBox("", MsgBoxStyle.YesNo + MsgBoxStyle.Question, "")
                    Else
                        result = MsgBoxResult.Yes
                    End If
                    If result = MsgBoxResult.Yes Then
                        Project = ReadXML(path & "\Road_Project.chik")
                    End If
                End If
            Next
            Return Project
        End Function
        ''' <summary>
        ''' Reads only the children of "RoadsCollection" nodes in the "Road_Project" list from
        ''' XmlStore; project fields, roads and intersections go into a new RoadProject, while the
        ''' "Draw" text is converted implicitly and assigned to the shared field.
        ''' </summary>
        Public Function ReadXML(ByRef path As String)
            Dim Project As New RoadProject
            Dim lists As XmlNodeList = XmlStore.ReturnXmlNodeList(path, "Road_Project")
            For Each l2 As XmlNode In lists
                If l2.LocalName = "RoadsCollection" Then
                    For Each n2 As XmlNode In l2
                        Select Case n2.LocalName
                            Case "Name"
                                Project.Name = n2.InnerText
                            Case "GoogleID"
                                Project.GoogleID = n2.InnerText
                            Case "Base_EL"
                                Project.BaseEL = n2.InnerText
                            Case "Draw"
                                Draw = n2.InnerText
                            Case "Road"
                                Dim TemporaryRoan As New RoadSegment
                                TemporaryRoan.ReadXML(n2.ChildNodes)
                                Project.Roads.Add(TemporaryRoan)
                            Case "IntersectionPoint"
                                Dim Temp As New RoadIntersection
                                Temp.ReadXML(n2.ChildNodes)
                                Project.Intersections.Add(Temp)
                        End Select
                    Next
                End If
            Next
            Return Project
        End Function
        '----------------------------------------Method Points
        Public Function getroutesfromstationtostatiojn(ByRef Road1indexes As List(Of Integer), ByRef Road2Indexes As List(Of Integer), ByRef Road1Point As SlabReinforcement.SlabPoint, ByRef Road2Point As SlabReinforcement.SlabPoint, Optional MaxIterations As Integer = 6)
            ' Searches intersections for a path between two points, each given with the roads it
            ' may lie on. The start side and the end side each begin as one path holding the
            ' distinct intersections GetIntersectionFromROad returns, -1 included when a road has
            ' none at the point. Each round first looks for an intersection common to a start path
            ' and an end path, then extends both sides by one hop; at most MaxIterations + 1
            ' rounds run, and paths grown in the last round are never checked. Returns the
            ' intersection indices, or Nothing.
            Dim Repetitions As Integer = 0
            Dim Routes As New List(Of Integer)
            Dim StopIterationRoad1 As Boolean = False
            Dim StopIterationRoad2 As Boolean = False
            Dim SameLinesNext As New List(Of List(Of Integer))
            Dim Road1DeltaIndex As New List(Of Integer)
            Dim SameLinesNext2 As New List(Of List(Of Integer))
            Dim Road2DeltaIndex As New List(Of Integer)
            Dim Road1inter, Road2Inter As New List(Of Integer)
            For Each RoadI In Road1indexes
                ' Duplicate intersections are skipped so each appears once in the first start
                ' path.
                Dim RoadInterindex As Integer = GetIntersectionFromROad(RoadI, Road1Point)
                Dim AddRoad1 As Boolean = True
                If Road1inter.Count > 0 Then
                    For i = 0 To Road1inter.Count - 1
                        If Road1inter(i) = RoadInterindex Then
                            AddRoad1 = False
                        End If
                    Next
                End If
                If AddRoad1 = True Then
                    Road1inter.Add(RoadInterindex)
                End If
            Next

            For Each RoadI In Road2Indexes
                Dim RoadInterindex As Integer = GetIntersectionFromROad(RoadI, Road2Point)
                Dim Add2 As Boolean = True
                If Road2Inter.Count > 0 Then
                    For i = 0 To Road2Inter.Count - 1
                        If Road2Inter(i) = RoadInterindex Then
                            Add2 = False
                        End If
                    Next
                End If
                If Add2 = True Then
                    Road2Inter.Add(RoadInterindex)
                End If
            Next
            ' SameLinesNext and SameLinesNext2 are lists of paths; each path is a list of
            ' intersection indices whose last entry is where it grows next.
            If Road1inter.Count > 0 And Road2Inter.Count > 0 Then
                SameLinesNext.Add(Road1inter)
                SameLinesNext2.Add(Road2Inter)
                While Repetitions <= MaxIterations
                    For i = 0 To SameLinesNext.Count - 1
                        For j = 0 To SameLinesNext2.Count - 1
                            For l = 0 To SameLinesNext(i).Count - 1
                                For k = 0 To SameLinesNext2(j).Count - 1
                                    ' A meeting at position l of the start path and k of the end
                                    ' path gives the start path up to l followed by the end path
                                    ' from k - 1 back to 0: [3, 7, 9] and [5, 9] meet at 9 and
                                    ' give [3, 7, 9, 5].
                                    If SameLinesNext(i)(l) = SameLinesNext2(j)(k) Then
                                        For m = 0 To l
                                            Routes.Add(SameLinesNext(i)(m))
                                        Next m
                                        Dim count = k
                                        For m = 1 To k
                                            Routes.Add(SameLinesNext2(j)(count - m))
                                        Next m
                                        ' Exit While leaves all the nested loops at once, so only
                                        ' the first meeting found is returned.
                                        Exit While
                                    End If
                                Next k
                            Next l
                        Next j
                    Next i
                    ' Once a side stops growing it stays frozen, and only the other side keeps
                    ' extending.
                    If StopIterationRoad1 = False Then
                        Dim SameLinesNextFinal1 As New List(Of List(Of Integer))
                        For i = 0 To SameLinesNext.Count - 1
                            Dim Temporaryfor As List(Of Integer)
                            Temporaryfor = SameLinesNext(i)
                            If Temporaryfor.Count > 0 Then
                                Dim ForNotLooping = 0
                                Dim SameLinesNextNew As New List(Of List(Of Integer))
                                Dim TempoBooleanNewSamelienes As New List(Of Boolean)
                                ' Neighbours are the intersections sharing a road with the path's
                                ' last intersection.
                                Road1DeltaIndex = GetNextIntersection(Temporaryfor(Temporaryfor.Count - 1))
                                If Road1DeltaIndex.Count > 0 Then
                                    For j = 0 To Road1DeltaIndex.Count - 1
                                        ' Each neighbour first gets a slot holding the unextended
                                        ' path object itself; the slot is replaced by a copy plus
                                        ' the neighbour unless the neighbour is already on the
                                        ' path, so a revisited neighbour leaves the old path in
                                        ' its slot.
                                        SameLinesNextNew.Add(Temporaryfor)
                                        TempoBooleanNewSamelienes.Add(True)
                                    Next
                                    For j = 0 To Road1DeltaIndex.Count - 1
                                        For k = 0 To Temporaryfor.Count - 1
                                            If Temporaryfor(k) = Road1DeltaIndex(j) Then
                                                TempoBooleanNewSamelienes(j) = False
                                                ForNotLooping += 1
                                            End If
                                        Next
                                    Next
                                    For l = 0 To Road1DeltaIndex.Count - 1
                                        If TempoBooleanNewSamelienes(l) = True Then
                                            Dim NewSamelinelis As New List(Of Integer)
                                            For Each TEMPLIST1 In SameLinesNextNew(l)
                                                NewSamelinelis.Add(TEMPLIST1)
                                            Next
                                            NewSamelinelis.Add(Road1DeltaIndex(l))
                                            SameLinesNextNew(l) = NewSamelinelis
                                        End If
                                    Next
                                    ' ForNotLooping counts matches between neighbours and path
                                    ' entries; when it equals the neighbour count, one more copy
                                    ' of the old path is added. A path whose last intersection has
                                    ' no neighbours contributes nothing and drops out.
                                    If SameLinesNextNew.Count = 0 Or ForNotLooping = TempoBooleanNewSamelienes.Count Then
                                        SameLinesNextNew.Add(Temporaryfor)
                                    End If
                                    For Each TEMPLIST1 In SameLinesNextNew
                                        SameLinesNextFinal1.Add(TEMPLIST1)
                                    Next
                                End If
                            End If
                        Next
                        ' The new generation replaces the old one only if it holds at least as
                        ' many paths; a smaller one stops this side for good.
                        If SameLinesNextFinal1.Count >= SameLinesNext.Count Then
                            SameLinesNext = SameLinesNextFinal1
                        Else
                            StopIterationRoad1 = True
                        End If
                    End If
                    ' The end side is extended the same way, with its own stop flag.
                    If StopIterationRoad2 = False Then
                        Dim SameLinesNextFinal2 As New List(Of List(Of Integer))
                        For i = 0 To SameLinesNext2.Count - 1
                            Dim Temporaryfor As List(Of Integer)
                            Temporaryfor = SameLinesNext2(i)
                            If Temporaryfor.Count > 0 Then
                                Dim ForNotLooping = 0
                                Dim SameLinesNextNew As New List(Of List(Of Integer))
                                Dim TempoBooleanNewSamelienes As New List(Of Boolean)
                                Road2DeltaIndex = GetNextIntersection(Temporaryfor(Temporaryfor.Count - 1))
                                If Road2DeltaIndex.Count > 0 Then
                                    For j = 0 To Road2DeltaIndex.Count - 1
                                        SameLinesNextNew.Add(Temporaryfor)
                                        TempoBooleanNewSamelienes.Add(True)
                                    Next
                                    For j = 0 To Road2DeltaIndex.Count - 1
                                        For k = 0 To Temporaryfor.Count - 1
                                            If Temporaryfor(k) = Road2DeltaIndex(j) Then
                                                TempoBooleanNewSamelienes(j) = False
                                                ForNotLooping += 1
                                            End If
                                        Next
                                    Next
                                    For l = 0 To Road2DeltaIndex.Count - 1
                                        If TempoBooleanNewSamelienes(l) = True Then
                                            Dim NewSamelinelis As New List(Of Integer)
                                            For Each TEMPLIST1 In SameLinesNextNew(l)
                                                NewSamelinelis.Add(TEMPLIST1)
                                            Next
                                            NewSamelinelis.Add(Road2DeltaIndex(l))
                                            SameLinesNextNew(l) = NewSamelinelis
                                        End If
                                    Next
                                    If SameLinesNextNew.Count = 0 Or ForNotLooping = TempoBooleanNewSamelienes.Count Then
                                        SameLinesNextNew.Add(Temporaryfor)
                                    End If
                                    For Each TEMPLIST1 In SameLinesNextNew
                                        SameLinesNextFinal2.Add(TEMPLIST1)
                                    Next
                                End If
                            End If
                        Next
                        If SameLinesNextFinal2.Count >= SameLinesNext2.Count Then
                            SameLinesNext2 = SameLinesNextFinal2
                        Else
                            StopIterationRoad2 = True

                        End If
                    End If
                    Repetitions += 1
                End While
            End If
            If Routes.Count > 0 Then
                getroutesfromstationtostatiojn = Routes
            Else
                getroutesfromstationtostatiojn = Nothing
            End If
        End Function
        ''' <summary>
        ''' Single-road form: each side starts from the one intersection GetIntersectionFromROad
        ''' finds, and paths meet only when their last entries are equal. A meeting gives the start
        ''' path in full, then the end path reversed without its shared last entry, so [2, 4, 6] and
        ''' [8, 6] give [2, 4, 6, 8]. The frontier is replaced every round without a size check, and
        ''' after MaxIterations + 1 rounds without a meeting the result is Nothing.
        ''' </summary>
        Public Function getroutesfromstationtostatiojn(ByRef Road1Index As Integer, ByRef Road2Index As Integer, ByRef Road1Point As SlabReinforcement.SlabPoint, ByRef Road2Point As SlabReinforcement.SlabPoint, Optional MaxIterations As Integer = 5)
            Dim Repetitions As Integer = 0
            Dim Routes As New List(Of Integer)
            Dim SameLinesNext As New List(Of List(Of Integer))
            Dim SameLinesNextFinal As New List(Of Integer)
            Dim SameLinesNextDelta2 As New List(Of List(Of Integer))
            Dim SameLinesNextFinal2 As New List(Of Integer)
            Dim FoundClosestRoads1, FoundClosestRoads2 As New List(Of Integer)
            Dim Road1Inter As Integer = GetIntersectionFromROad(Road1Index, Road1Point)
            Dim Add1 As Boolean = True
            ' FoundClosestRoads1 is still empty here, so the duplicate test never rejects and the
            ' list holds exactly the one intersection.
            If FoundClosestRoads1.Count > 0 Then
                For i = 0 To FoundClosestRoads1.Count - 1
                    If FoundClosestRoads1(i) = Road1Inter Then
                        Add1 = False
                    End If
                Next
            End If
            If Add1 = True Then
                FoundClosestRoads1.Add(Road1Inter)
            End If
            Dim Road2Inter As Integer = GetIntersectionFromROad(Road2Index, Road2Point)
            Dim Add2 As Boolean = True
            If FoundClosestRoads2.Count > 0 Then
                For i = 0 To FoundClosestRoads2.Count - 1
                    If FoundClosestRoads2(i) = Road2Inter Then
                        Add2 = False
                    End If
                Next
            End If
            If Add2 = True Then
                FoundClosestRoads2.Add(Road2Inter)
            End If
            SameLinesNext.Add(FoundClosestRoads1)
            SameLinesNextDelta2.Add(FoundClosestRoads2)
            While Repetitions <= MaxIterations
                If SameLinesNext.Count > 0 And SameLinesNextDelta2.Count > 0 Then
                    For i = 0 To SameLinesNext.Count - 1
                        For j = 0 To SameLinesNextDelta2.Count - 1
                            If SameLinesNext(i)(SameLinesNext(i).Count - 1) = SameLinesNextDelta2(j)(SameLinesNextDelta2(j).Count - 1) Then
                                For l = 0 To SameLinesNext(i).Count - 1
                                    Routes.Add(SameLinesNext(i)(l))
                                Next l
                                Dim TempNumber = SameLinesNextDelta2(j).Count - 1
                                For l = 1 To SameLinesNextDelta2(j).Count - 1
                                    Routes.Add(SameLinesNextDelta2(j)(TempNumber - l))
                                Next l

                                Exit While
                            End If
                        Next j
                    Next i
                End If
                ' Each path becomes one list: for every accepted neighbour it appends the path
                ' without its first entry followed by the neighbour, all into the same list. From
                ' [a] with one new neighbour b the result is [b]; from [a, b] with new neighbours
                ' c and d it is [b, c, b, d].
                Dim SameLinesNextNewRoadIndexes As New List(Of List(Of Integer))
                For i = 0 To SameLinesNext.Count - 1
                    Dim temporList As List(Of Integer)
                    temporList = SameLinesNext(i)
                    If temporList.Count > 0 Then
                        SameLinesNextFinal = GetNextIntersection(temporList(temporList.Count - 1))
                        If SameLinesNextFinal.Count > 0 Then
                            Dim Temporlis As New List(Of Integer)
                            ' A neighbour found anywhere in the current start-side paths sets
                            ' IsAlreadyVisited, and since the flag is not reset inside the
                            ' neighbour loop, the neighbours after it are skipped for this path as
                            ' well.
                            Dim IsAlreadyVisited As Boolean = False
                            For u = 0 To SameLinesNextFinal.Count - 1
                                For j = 0 To SameLinesNext.Count - 1
                                    For k = 0 To SameLinesNext(j).Count - 1
                                        If SameLinesNextFinal(u) = SameLinesNext(j)(k) Then
                                            IsAlreadyVisited = True
                                        End If
                                    Next
                                Next
                                If IsAlreadyVisited = False Then
                                    For l = 1 To temporList.Count - 1
                                        Temporlis.Add(temporList(l))
                                    Next
                                    Temporlis.Add(SameLinesNextFinal(u))
                                End If
                            Next
                            ' A path whose neighbours were all rejected still adds an empty list
                            ' here, while a path whose last intersection has no neighbours adds
                            ' nothing.
                            SameLinesNextNewRoadIndexes.Add(Temporlis)
                        End If
                    End If
                Next i
                SameLinesNext = SameLinesNextNewRoadIndexes
                ' The end side grows the same way, with neighbours checked against the end-side
                ' paths only.
                Dim SameLinesNextNewRoadIndexes2 As New List(Of List(Of Integer))
                For i = 0 To SameLinesNextDelta2.Count - 1
                    Dim temporList As List(Of Integer)
                    temporList = SameLinesNextDelta2(i)
                    If temporList.Count > 0 Then
                        SameLinesNextFinal2 = GetNextIntersection(temporList(temporList.Count - 1))
                        If SameLinesNextFinal2.Count > 0 Then
                            Dim Temporlis As New List(Of Integer)
                            Dim IsAlreadyVisited As Boolean = False
                            For u = 0 To SameLinesNextFinal2.Count - 1
                                For j = 0 To SameLinesNextDelta2.Count - 1
                                    For k = 0 To SameLinesNextDelta2(j).Count - 1
                                        If SameLinesNextFinal2(u) = SameLinesNextDelta2(j)(k) Then
                                            IsAlreadyVisited = True
                                        End If
                                    Next
                                Next
                                If IsAlreadyVisited = False Then
                                    For l = 1 To temporList.Count - 1
                                        Temporlis.Add(temporList(l))
                                    Next
                                    Temporlis.Add(SameLinesNextFinal2(u))
                                End If
                            Next
                            SameLinesNextNewRoadIndexes2.Add(Temporlis)
                        End If
                    End If
                Next i
                SameLinesNextDelta2 = SameLinesNextNewRoadIndexes2
                Repetitions += 1
            End While

            If Routes.Count > 0 Then
                getroutesfromstationtostatiojn = Routes
            Else
                getroutesfromstationtostatiojn = Nothing
            End If
        End Function
        ''' <summary>
        ''' Returns, in ascending order and each once, the indices of every other intersection
        ''' sharing at least one road index with intersection IntersectionNumber: if intersection 0
        ''' lists roads [1, 2] and intersection 3 lists [2, 5], 3 is a neighbour of 0.
        ''' IntersectionNumber must be a valid index into Intersections. The result is an Object
        ''' holding a List(Of Integer).
        ''' </summary>
        Public Function GetNextIntersection(ByRef IntersectionNumber As Integer)
            Dim SameRoadsIntersectionsIndexes As New List(Of Integer)
            For k = 0 To Intersections.Count - 1
                If k <> IntersectionNumber Then
                    For u = 0 To Intersections(k).RoadIndices.Count - 1
                        For j = 0 To Intersections(IntersectionNumber).RoadIndices.Count - 1
                            If Intersections(IntersectionNumber).RoadIndices(j) = Intersections(k).RoadIndices(u) Then


                                If SameRoadsIntersectionsIndexes.Count > 0 Then


                                    ' add is True when k is already in the list, so k is appended
                                    ' only when add stays False.
                                    Dim add As Boolean
                                    add = False
                                    For l = 0 To SameRoadsIntersectionsIndexes.Count - 1
                                        If SameRoadsIntersectionsIndexes(l) = k Then
                                            add = True
                                        End If
                                    Next
                                    If add = False Then
                                        SameRoadsIntersectionsIndexes.Add(k)
                                    End If
                                Else
                                    SameRoadsIntersectionsIndexes.Add(k)

                                End If

                            End If
                        Next
                    Next
                End If

            Next


            Return SameRoadsIntersectionsIndexes

        End Function
        ''' <summary>
        ''' Returns the first intersection that lists RoadIndex and whose Center has exactly the X
        ''' and Y of RoadPoint, or -1. The comparison is exact on Double, so RoadPoint must carry
        ''' coordinates copied from an intersection center, not a point measured near it.
        ''' </summary>
        Public Function GetIntersectionFromROad(ByRef RoadIndex As Integer, ByRef RoadPoint As SlabReinforcement.SlabPoint)
            For k = 0 To Intersections.Count - 1
                Dim intersection = Intersections(k)
                For u = 0 To intersection.RoadIndices.Count - 1
                    If intersection.RoadIndices(u) = RoadIndex And Intersections(k).Center.X = RoadPoint.X And Intersections(k).Center.Y = RoadPoint.Y Then
                        Return k
                    End If
                Next
            Next
            Return -1
        End Function
        ' Methods with Enitities-------------------------------------------
        Public Function createnodesfromlist(ByRef intersectionIndexes As List(Of Integer))
            ' Joins the road points between each consecutive pair of intersection indices into one
            ' list of SlabPoints carrying X and Y only. Fewer than two indices, or no points for
            ' any pair, give Nothing.
            If intersectionIndexes.Count > 0 Then

                Dim routePoints As New List(Of SlabReinforcement.SlabPoint)
                For i = 1 To intersectionIndexes.Count - 1
                    ' Pairs are consecutive entries, so indices [a, b, c] give the cuts for a-b
                    ' and b-c appended one after the other.
                    Dim tempLits As List(Of NodeTools.Node) = getNodesFromIntersections(intersectionIndexes(i - 1), intersectionIndexes(i))
                    If tempLits IsNot Nothing Then
                        For j = 0 To tempLits.Count - 1
                            Dim tempNode As New SlabReinforcement.SlabPoint
                            tempNode.X = tempLits(j).X
                            tempNode.Y = tempLits(j).Y
                            routePoints.Add(tempNode)
                        Next j
                    End If
                Next i
                If routePoints.Count > 0 Then
                    Return routePoints
                End If

            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Finds the first road listed by both intersections and returns the points
        ''' GetIntermidiatepointsfromroads cuts from it, with the first intersection's Center given
        ''' as both ends; Nothing when they share no road.
        ''' </summary>
        Public Function getNodesFromIntersections(ByRef InterIndex1 As Integer, ByRef InterIndex2 As Integer)

            For i = 0 To Intersections(InterIndex1).RoadIndices.Count - 1
                For j = 0 To Intersections(InterIndex2).RoadIndices.Count - 1
                    If Intersections(InterIndex1).RoadIndices(i) = Intersections(InterIndex2).RoadIndices(j) Then
                        Return CType(GetIntermidiatepointsfromroads(Intersections(InterIndex1).Center, Intersections(InterIndex1).Center, Roads(Intersections(InterIndex1).RoadIndices(i)), 2), List(Of NodeTools.Node))
                    End If
                Next
            Next
            Return Nothing
        End Function
        ''' <summary>
        ''' Converts the centers of the listed intersections, in order, to SlabPoints and thins them
        ''' with CreateLineFromNodes; an empty list gives Nothing, and every index must be valid in
        ''' Intersections.
        ''' </summary>
        Public Function getNodesFromIntersections2(ByRef p As List(Of Integer)) As Object
            Dim t As New List(Of SlabReinforcement.SlabPoint)

            If p.Count > 0 Then
                For i = 0 To p.Count - 1
                    Dim centerPoint As New SlabReinforcement.SlabPoint
                    centerPoint.X = Intersections(p(i)).Center.X
                    centerPoint.Y = Intersections(p(i)).Center.Y
                    t.Add(centerPoint)
                Next
            End If
            If t.Count > 0 Then
                Dim ProcessedList As List(Of SlabReinforcement.SlabPoint) = CreateLineFromNodes(t, BinaryResources.GetDouble(87))
                If ProcessedList IsNot Nothing Then
                    Return ProcessedList
                End If
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' Keeps the first and last point and, between them, only points closer to the last point
        ''' than the most recently kept one, so the kept line keeps approaching the end. With
        ''' distances to the end of 10 for the first point and 8, 9, 5 for the next ones, 8 and 5
        ''' are kept and 9 is dropped. p must hold at least one point; a single point comes back
        ''' twice.
        ''' </summary>
        Public Function CreateLineFromNodes(ByRef p As List(Of SlabReinforcement.SlabPoint), Optional ByVal MaxCrossSection As Double = 50) ' important for creating profiles of transit lines that go through intersections
            Dim CrossLines As New List(Of SlabReinforcement.SlabPoint)
            CrossLines.Add(p(0))
            For i = 1 To p.Count - 2
                Dim dist = GeometryHelpers.Node_Distance(p(i), p(p.Count - 1))
                Dim dist2 = GeometryHelpers.Node_Distance(CrossLines(CrossLines.Count - 1), p(p.Count - 1))
                If dist < dist2 Then
                    CrossLines.Add(p(i))
                End If
            Next i

            CrossLines.Add(p(p.Count - 1))
            If CrossLines.Count > 0 Then

                Return CrossLines

            End If
            Return Nothing

        End Function
        ''' <summary>
        ''' Builds a route between two roads from three attempts, taking the first that produces
        ''' points: a road listed in both index lists, cut between the two intersection points; two
        ''' roads that meet, cut along the first to their meeting center and along the second from
        ''' there; or a chain through other roads from GetIfRoadsIntersectionPoint2. The chosen
        ''' points are then trimmed against both roads and framed by Road1EndPoint and
        ''' Road2StartPoint. Returns Nothing when no attempt gives points.
        ''' </summary>
        Public Function checkAndReturnSubwayRoutesInside(ByRef index1 As List(Of Integer), ByRef index2 As List(Of Integer), ByRef Road1StartPoint As NodeTools.Node, ByRef Road1EndPoint As NodeTools.Node, ByRef Road2StartPoint As NodeTools.Node, ByRef Road2EndPoint As NodeTools.Node, ByRef IntersectionPoint1 As SlabReinforcement.SlabPoint, ByRef IntersectionPoint2 As SlabReinforcement.SlabPoint)
            Dim finalPointls As New List(Of NodeTools.Node)
            Dim finalPointls2 As New List(Of NodeTools.Node)
            Dim t2points As New List(Of NodeTools.Node)
            Dim tempLLOne As New RoadSegment
            tempLLOne.RoadType = 1

            For Each r1 In index1
                For Each r2 In index2
                    If r1 = r2 Then
                        ' Road r1 appears in both lists, so one road carries both intersection
                        ' points and the cut along it between them is the whole route.
                        finalPointls2 = GetIntermidiatepointsfromroads(IntersectionPoint1.ToNode(), IntersectionPoint2.ToNode(), Roads(r1), 2)
                        If finalPointls2 IsNot Nothing Then
                            If finalPointls2.Count > 0 Then
                                tempLLOne.Points = finalPointls2
                                finalPointls = finalPointls2
                                GoTo ProcessRoute
                            End If
                        End If
                    End If
                Next
            Next
            For Each r1 In index1
                For Each r2 In index2
                    ' The second attempt jumps to ProcessRoute as soon as the two roads share an
                    ' intersection, even when both cuts are empty; the third attempt is then not
                    ' tried and the result is Nothing.
                    Dim temporary As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint(r1, r2)
                    Dim newList As New List(Of NodeTools.Node)
                    If temporary IsNot Nothing Then
                        If temporary.Count > 0 Then
                            ' Only the first meeting center, temporary(0), serves as the joint
                            ' between the two roads.
                            finalPointls = GetIntermidiatepointsfromroads(IntersectionPoint1.ToNode(), temporary(0), Roads(r1), 2)
                            newList = GetIntermidiatepointsfromroads(temporary(0), IntersectionPoint2.ToNode(), Roads(r2), 2)
                            For i = 0 To newList.Count - 1
                                finalPointls.Add(newList(i))
                            Next i
                            If finalPointls.Count > 0 Then
                                tempLLOne.Points = finalPointls
                            End If
                            GoTo ProcessRoute
                        End If
                    End If
                Next
            Next
            For Each r1 In index1
                For Each r2 In index2
                    Dim temp As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint2(r1, r2, IntersectionPoint1.ToNode(), IntersectionPoint2.ToNode())
                    If temp IsNot Nothing Then
                        If temp.Count > 0 Then
                            finalPointls = temp
                            GoTo ProcessRoute
                        End If
                    End If
                Next
            Next
ProcessRoute:
            ' Points strictly inside the box spanned by either road's start and end are dropped,
            ' so the result runs from Road1EndPoint over the remaining points to Road2StartPoint.
            If finalPointls.Count > 0 Then
                Dim finalPonts As New List(Of NodeTools.Node)
                finalPonts.Add(Road1EndPoint)
                For i = 0 To finalPointls.Count - 1
                    Dim outsideRoad1 = CheckIsInsideLine(Road1StartPoint, Road1EndPoint, finalPointls(i)) = False
                    If outsideRoad1 And CheckIsInsideLine(Road2StartPoint, Road2EndPoint, finalPointls(i)) = False Then
                        finalPonts.Add(finalPointls(i))
                    End If
                Next
                finalPonts.Add(Road2StartPoint)
                t2points.Add(finalPonts(0))
                For i = 1 To finalPonts.Count - 1
                    Dim isFarEnough = getdistance(finalPonts(i), finalPonts(i - 1), BinaryResources.GetDouble(88))
                    If isFarEnough Then
                        t2points.Add(finalPonts(i))
                    End If
                Next
                Return finalPonts
            End If
            Return Nothing
        End Function
        ''' <summary>
        ''' True when the planar distance between the points is strictly greater than MinDistance; Z
        ''' is ignored, and the Boolean comes back as Object.
        ''' </summary>
        Public Function getdistance(ByRef PointA As NodeTools.Node, ByRef PointB As NodeTools.Node, ByRef MinDistance As Double)
            Dim isFarther As Boolean = False
            If Math.Sqrt((PointA.X - PointB.X) ^ 2 + (PointA.Y - PointB.Y) ^ 2) > MinDistance Then
                isFarther = True
            End If
            Return isFarther
        End Function
        ''' <summary>
        ''' True only when TestNode lies strictly between StartNode and EndNode in both X and Y,
        ''' that is strictly inside the box they span: with start (0,0) and end (10,10), (5,5) is
        ''' inside and (5,0) is not. For a horizontal or vertical line no point is ever inside.
        ''' </summary>
        Public Function CheckIsInsideLine(ByRef StartNode As NodeTools.Node, ByRef EndNode As NodeTools.Node, ByRef TestNode As NodeTools.Node)
            Dim tester As Boolean = False
            If (EndNode.X < TestNode.X And StartNode.X > TestNode.X) Or (EndNode.X > TestNode.X And StartNode.X < TestNode.X) Then
                If (EndNode.Y < TestNode.Y And StartNode.Y > TestNode.Y) Or (EndNode.Y > TestNode.Y And StartNode.Y < TestNode.Y) Then
                    tester = True
                End If
            End If
            Return tester
        End Function
        ''' <summary>
        ''' Returns every intersection whose Center matches CenterPoint exactly in X and Y; more
        ''' than one can match.
        ''' </summary>
        Public Function FindIntersectionFromCenter(ByRef CenterPoint As SlabReinforcement.SlabPoint)
            Dim Tempindex As New List(Of RoadIntersection)
            For Each Inter In Intersections
                If Inter.Center.X = CenterPoint.X And Inter.Center.Y = CenterPoint.Y Then
                    Tempindex.Add(Inter)
                End If
            Next
            Return Tempindex
        End Function
        ''' <summary>
        ''' Looks only at the first two road indices of each intersection, so every intersection
        ''' must list at least two, and roads merged in later at a shared center are not found.
        ''' </summary>
        Public Function GetIfIntersectionRoad(ByRef RoadIndex As Integer)
            Dim tempindexes As New List(Of RoadIntersection)
            For Each Inters In Intersections
                If Inters.RoadIndices(0) = RoadIndex Or Inters.RoadIndices(1) = RoadIndex Then
                    tempindexes.Add(Inters)
                End If
            Next
            Return tempindexes
        End Function
        ''' <summary>
        ''' Returns the center of each intersection that lists both roads, possibly an empty list
        ''' but never Nothing. When the two indices are equal, every intersection with that road
        ''' matches, and an index listed twice in one intersection adds its center more than once.
        ''' </summary>
        Public Function GetIfRoadsIntersectionPoint(ByRef RoadIndex1 As Integer, ByRef RoadIndex2 As Integer)
            Dim TempPointList As New List(Of NodeTools.Node)
            For Each Inters In Intersections
                For k = 0 To Inters.RoadIndices.Count - 1
                    For m = 0 To Inters.RoadIndices.Count - 1
                        If Inters.RoadIndices(k) = RoadIndex1 And Inters.RoadIndices(m) = RoadIndex2 Then
                            TempPointList.Add(Inters.Center)
                        End If
                    Next m
                Next k
            Next Inters
            Return TempPointList
        End Function
        ''' <summary>
        ''' Looks for a route from road RoadIndex1 to road RoadIndex2 through two other roads. The
        ''' first pass lists, for each intersection on each of the two roads, every other road there
        ''' together with that intersection's center; the second pass takes the first pair of such
        ''' roads that meet each other and joins three legs of points cut with
        ''' GetIntermidiatepointsfromroads. Returns an empty list when no pair meets.
        ''' </summary>
        Public Function GetIfRoadsIntersectionPoint2(ByRef RoadIndex1 As Integer, ByRef RoadIndex2 As Integer, ByRef Point1 As NodeTools.Node, ByRef Point2 As NodeTools.Node)
            Dim TempPointList As New List(Of NodeTools.Node)
            Dim IndexesTempList1 As New List(Of Integer)
            Dim IndexesTempList2 As New List(Of Integer)
            Dim PointTemp1 As New List(Of NodeTools.Node)
            Dim PointTemp2 As New List(Of NodeTools.Node)
            Dim Indexestemp3 As New List(Of Integer)
            Dim Indexestemp4 As New List(Of Integer)
            For i = 0 To Intersections.Count - 1
                Dim Inters As RoadIntersection
                Inters = Intersections(i)
                For k = 0 To Inters.RoadIndices.Count - 1
                    If Inters.RoadIndices(k) = RoadIndex1 Then
                        For m = 0 To Inters.RoadIndices.Count - 1
                            ' Each other road at an intersection of RoadIndex1 is recorded with
                            ' that intersection's center and index, keeping the three lists
                            ' parallel.
                            If RoadIndex1 <> Inters.RoadIndices(m) Then
                                IndexesTempList1.Add(Inters.RoadIndices(m))
                                PointTemp1.Add(Inters.Center)
                                Indexestemp3.Add(i)
                            End If
                        Next m
                    End If
                Next k
                For k = 0 To Inters.RoadIndices.Count - 1
                    If Inters.RoadIndices(k) = RoadIndex2 Then
                        For m = 0 To Inters.RoadIndices.Count - 1
                            If RoadIndex2 <> Inters.RoadIndices(m) Then
                                IndexesTempList2.Add(Inters.RoadIndices(m))
                                PointTemp2.Add(Inters.Center)
                                Indexestemp4.Add(i)
                            End If
                        Next m
                    End If

                Next k


            Next i
            For k = 0 To Indexestemp4.Count - 1
                For l = 0 To Indexestemp3.Count - 1
                    Dim finaltempList As New List(Of NodeTools.Node)
                    Dim DeltaList As New List(Of NodeTools.Node)
                    ' List5 holds the centers where the two neighbouring roads meet; its first
                    ' entry is the middle joint.
                    Dim List5 As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint(IndexesTempList1(l), IndexesTempList2(k))
                    If List5.Count > 0 Then
                        Dim Temporaryupper As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint(RoadIndex1, IndexesTempList1(l))
                        Dim TempList4 As List(Of NodeTools.Node)
                        Dim Temppoi2 As List(Of NodeTools.Node)
                        ' First leg: along RoadIndex1 from Point1 to where it meets the first
                        ' neighbour, then along that neighbour to the center recorded for it.
                        TempList4 = GetIntermidiatepointsfromroads(Point1, Temporaryupper(0), Roads(RoadIndex1), 2)
                        Temppoi2 = GetIntermidiatepointsfromroads(Temporaryupper(0), PointTemp1(l), Roads(IndexesTempList1(l)), 2)
                        For i = 0 To Temppoi2.Count - 1
                            TempList4.Add(Temppoi2(i))
                        Next i

                        ' Middle leg: along the first neighbour to the joint from List5, then
                        ' along the second neighbour to the center recorded for it.
                        finaltempList = GetIntermidiatepointsfromroads(PointTemp1(l), List5(0), Roads(IndexesTempList1(l)), 2)
                        DeltaList = GetIntermidiatepointsfromroads(List5(0), PointTemp2(k), Roads(IndexesTempList2(k)), 2)
                        For i = 0 To DeltaList.Count - 1
                            finaltempList.Add(DeltaList(i))
                        Next i

                        Dim temppo25 As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint(RoadIndex1, IndexesTempList1(l))
                        Dim tempLIst5 As List(Of NodeTools.Node)
                        Dim tempo26 As List(Of NodeTools.Node)
                        ' Last leg: along the second neighbour and then along RoadIndex2 to
                        ' Point2, turning at the first center shared by RoadIndex1 and the first
                        ' neighbour.
                        tempLIst5 = GetIntermidiatepointsfromroads(PointTemp2(k), temppo25(0), Roads(IndexesTempList2(k)), 2)
                        tempo26 = GetIntermidiatepointsfromroads(temppo25(0), Point2, Roads(RoadIndex2), 2)
                        For i = 0 To tempo26.Count - 1
                            tempLIst5.Add(tempo26(i))
                        Next

                        For Each norms In TempList4
                            TempPointList.Add(norms)
                        Next
                        For Each norms In finaltempList
                            TempPointList.Add(norms)
                        Next
                        For Each norms In tempLIst5
                            TempPointList.Add(norms)
                        Next
                        ' Returns on the first pair that meets; the end road's entries form the
                        ' outer loop and the start road's the inner one, which decides which route
                        ' is found first.
                        Return TempPointList
                    End If
                Next
            Next
            Return TempPointList

        End Function
        ''' <summary>
        ''' Same three-leg search as GetIfRoadsIntersectionPoint2, but each road's list is
        ''' deduplicated against the road index itself, which is RoadIndex1 or RoadIndex2, so each
        ''' list holds only its own road with the center of its first intersection, and a route
        ''' comes back only when the two roads meet directly.
        ''' </summary>
        Public Function GetIfRoadsIntersectionPoint3(ByRef RoadIndex1 As Integer, ByRef RoadIndex2 As Integer, ByRef Point1 As NodeTools.Node, ByRef Point2 As NodeTools.Node)
            Dim IndexesTempList1 As New List(Of Integer)
            Dim IndexesTempList2 As New List(Of Integer)
            Dim PointTemp1, PointTemp2 As New List(Of NodeTools.Node)
            Dim Indexestemp3, Indexestemp4 As New List(Of Integer)
            Dim FinalList As New List(Of NodeTools.Node)

            For i = 0 To Intersections.Count - 1
                Dim Inters As RoadIntersection
                Inters = Intersections(i)
                For k = 0 To Inters.RoadIndices.Count - 1
                    If Inters.RoadIndices(k) = RoadIndex1 Then
                        Dim deltaboolean As Boolean = True
                        For m = 0 To IndexesTempList1.Count - 1
                            If IndexesTempList1(m) = Inters.RoadIndices(k) Then
                                deltaboolean = False
                            End If
                        Next m
                        If deltaboolean = True Then
                            IndexesTempList1.Add(Inters.RoadIndices(k))
                            PointTemp1.Add(Inters.Center)
                            Indexestemp3.Add(i)
                        End If
                    End If
                Next k
                For k = 0 To Inters.RoadIndices.Count - 1
                    If Inters.RoadIndices(k) = RoadIndex2 Then
                        Dim deltaboolean As Boolean = True
                        For m = 0 To IndexesTempList2.Count - 1
                            If IndexesTempList2(m) = Inters.RoadIndices(k) Then
                                deltaboolean = False
                            End If
                        Next m
                        If deltaboolean = True Then
                            IndexesTempList2.Add(Inters.RoadIndices(k))
                            PointTemp2.Add(Inters.Center)
                            Indexestemp4.Add(i)

                        End If
                    End If
                Next k
            Next i
            For k = 0 To Indexestemp4.Count - 1
                For l = 0 To Indexestemp3.Count - 1
                    Dim List5 As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint(IndexesTempList1(l), IndexesTempList2(k))
                    If List5 IsNot Nothing Then
                        If List5.Count > 0 Then
                            Dim Temporaryupper As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint(RoadIndex1, IndexesTempList1(l))
                            Dim TempList4 As List(Of NodeTools.Node)
                            Dim Temppoi2 As List(Of NodeTools.Node)
                            TempList4 = GetIntermidiatepointsfromroads(Point1, Temporaryupper(0), Roads(RoadIndex1), 2)
                            Temppoi2 = GetIntermidiatepointsfromroads(Temporaryupper(0), PointTemp1(l), Roads(IndexesTempList1(l)), 2)
                            For i = 0 To Temppoi2.Count - 1
                                TempList4.Add(Temppoi2(i))
                            Next i
                            Dim TempList2, DeltaList As List(Of NodeTools.Node)
                            TempList2 = GetIntermidiatepointsfromroads(PointTemp1(l), List5(0), Roads(IndexesTempList1(l)), 2)
                            DeltaList = GetIntermidiatepointsfromroads(List5(0), PointTemp2(k), Roads(IndexesTempList2(k)), 2)
                            For i = 0 To DeltaList.Count - 1
                                TempList2.Add(DeltaList(i))
                            Next i

                            Dim Temporaryupper2 As List(Of NodeTools.Node) = GetIfRoadsIntersectionPoint(RoadIndex1, IndexesTempList1(l))
                            Dim cd1, cd2 As List(Of NodeTools.Node)

                            cd2 = GetIntermidiatepointsfromroads(PointTemp2(k), Temporaryupper2(0), Roads(IndexesTempList2(k)), 2)
                            cd1 = GetIntermidiatepointsfromroads(Temporaryupper2(0), Point2, Roads(RoadIndex2), 2)
                            For i = 0 To cd1.Count - 1
                                cd2.Add(cd1(i))
                            Next i

                            For Each i In TempList4
                                FinalList.Add(i)
                            Next
                            For Each i In TempList2
                                FinalList.Add(i)
                            Next
                            For Each i In cd2
                                FinalList.Add(i)
                            Next
                            Return FinalList
                        End If
                    End If
                Next
            Next
            Return FinalList
        End Function
        ''' <summary>
        ''' Cuts the stretch of road between the points matching Point_Initial and Point_Final,
        ''' where a point matches when both its X and Y differ by at most tolerance and the last
        ''' match along the road wins. If either end has no match or both match the same point, the
        ''' list is empty. On points p0..p4, forward from p1 to p3 gives p1, p2, p3, and backward
        ''' from p3 to p1 gives p2, p1. Returns the list as Object.
        ''' </summary>
        Public Function GetIntermidiatepointsfromroads(ByRef Point_Initial As NodeTools.Node, ByRef Point_Final As NodeTools.Node, ByRef road As RoadSegment, Optional ByVal tolerance As Double = 2)
            Dim Final_Point_ls_Road As New List(Of NodeTools.Node)
            Dim temp_Final_Point_ls_Road As New List(Of NodeTools.Node)


            Dim temp_index_1 As Integer = -1
            Dim temp_index_2 As Integer = -1
            For i = 0 To road.Points.Count - 1
                If Math.Abs(Point_Initial.X - road.Points(i).X) <= tolerance And Math.Abs(Point_Initial.Y - road.Points(i).Y) <= tolerance Then
                    temp_index_1 = i
                End If
                If Math.Abs(Point_Final.X - road.Points(i).X) <= tolerance And Math.Abs(Point_Final.Y - road.Points(i).Y) <= tolerance Then
                    temp_index_2 = i
                End If
            Next
            If temp_index_1 >= 0 And temp_index_2 >= 0 And temp_index_1 <> temp_index_2 Then
                If temp_index_1 < temp_index_2 Then
                    For i = temp_index_1 To temp_index_2
                        Final_Point_ls_Road.Add(road.Points(i))
                    Next
                End If
                If temp_index_1 > temp_index_2 Then
                    For i = temp_index_2 To temp_index_1
                        temp_Final_Point_ls_Road.Add(road.Points(i))
                    Next
                    ' Starting at 1 skips the slice's last element, the point matching
                    ' Point_Initial, so backward cuts do not include their starting point.
                    For i = 1 To temp_Final_Point_ls_Road.Count - 1
                        Final_Point_ls_Road.Add(temp_Final_Point_ls_Road(temp_Final_Point_ls_Road.Count - 1 - i))
                    Next
                End If
                Return Final_Point_ls_Road
            Else
                Return Final_Point_ls_Road
            End If
        End Function
        ''' <summary>
        ''' Returns the distance from TestPoint to the first road segment found within Range,
        ''' scanning roads and points in order, so not necessarily the nearest one; when none is
        ''' that close it returns Nothing as Object.
        ''' </summary>
        Public Function PointIsNearRoads(ByRef TestPoint As NodeTools.Node, Optional ByVal Range As Double = 2)
            For i = 0 To Roads.Count - 1
                For j = 1 To Roads(i).Points.Count - 1
                    Dim tempdist = DistancePointLineSegment(Roads(i).Points(j), Roads(i).Points(j - 1), TestPoint)
                    If tempdist <= Range Then
                        Return tempdist
                    End If
                Next j
            Next i
            Return Nothing
        End Function
        ''' <summary>
        ''' A zero-length segment makes the division 0/0; parameter is then NaN, neither comparison
        ''' holds, and the distance comes out NaN, which fails PointIsNearRoads' test against Range.
        ''' </summary>
        Private Function DistancePointLineSegment(ByVal PointA As NodeTools.Node, ByVal PointB As NodeTools.Node, ByVal RoadPoint As NodeTools.Node) As Double
            'Returns the shortest distance from RoadPoint to the line segment between PointA and PointB:
            'the perpendicular distance when the foot of the perpendicular lies inside the segment, otherwise the distance to the nearer end point

            Dim deltaX = PointB.X - PointA.X
            Dim deltaY = PointB.Y - PointA.Y

            'parameter of the projection along the segment; between 0 and 1 the nearest point lies inside the segment
            Dim parameter As Double = ((RoadPoint.X - PointA.X) * deltaX + (RoadPoint.Y - PointA.Y) * deltaY) / (deltaX * deltaX + deltaY * deltaY)

            Dim NearestPoint As New NodeTools.Node(False)
            'below 0 the nearest point is the starting point A
            If parameter < 0 Then
                NearestPoint = PointA.Clone(True)
                'above 1 the nearest point is the ending point B
            ElseIf parameter > 1 Then
                NearestPoint = PointB.Clone(True)
            Else
                'foot of the perpendicular from RoadPoint on the segment
                NearestPoint = New NodeTools.Node(False)
                NearestPoint.X = PointA.X + parameter * deltaX
                NearestPoint.Y = PointA.Y + parameter * deltaY
            End If

            Dim finalDeltaX As Double = RoadPoint.X - NearestPoint.X
            Dim finalDeltaY As Double = RoadPoint.Y - NearestPoint.Y

            Return Math.Sqrt(finalDeltaX * finalDeltaX + finalDeltaY * finalDeltaY)
        End Function
        ''' <summary>
        ''' Shows exactly the roads whose RoadType is in lrInd and hides all others; an empty list
        ''' hides every road.
        ''' </summary>
        Public Sub UpdateDrawForRoads(ByRef lrInd As List(Of Integer)) 'important for the Subway Lines
            For Each lr In Roads
                lr.Draw = False
                For Each ind In lrInd
                    If lr.RoadType = ind Then
                        lr.Draw = True
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' Reads the polylines of DXFfile into new road segments with the vertices' X and Y, typed
        ''' by layer: PrimaryRoads gets RoadTypeCode, SecondaryRoads RoadTypeAlt and PedestrainRoads
        ''' RoadTypeDefault, and polylines on other layers are dropped. Roads, including any present
        ''' before, is then replaced by convert_vertices using the map reference's easting, northing
        ''' and EPSG code, and FindCrossSections adds crossings to Intersections without clearing
        ''' the ones already there.
        ''' </summary>
        Public Sub ImportRoadsFromDxf(ByRef CI As CountryLookup.ProjectModel, ByRef MapRef As HelixPile.FRM_CoordinatesUtm, ByRef DXFfile As netDxf.DxfDocument, ByRef DwgLayer As String)
            Dim Temporaryins As New DxfSheetExporter
            Dim Entities As New HelixPile.ObbeNia.classEntitiesCollection

            Temporaryins.importEntities(Entities, DXFfile, "wrfwer")

            For Each polyline As HelixPile.ObbeNia.sPolylineType In Entities._polylines
                Dim Temproad As New RoadSegment
                Dim Templist As New List(Of NodeTools.Node)
                For Each vert As HelixPile.ObbeNia.sPolylineVertexType In polyline.vertex
                    Dim TempPoint As New NodeTools.Node(False)
                    TempPoint.X = vert.x
                    TempPoint.Y = vert.y
                    Templist.Add(TempPoint)
                Next
                Temproad.Points = Templist
                If polyline.layer = "PrimaryRoads" Then
                    Temproad.RoadType = Temproad.RoadTypeCode
                    Roads.Add(Temproad)
                ElseIf polyline.layer = "SecondaryRoads" Then
                    Temproad.RoadType = Temproad.RoadTypeAlt
                    Roads.Add(Temproad)

                ElseIf polyline.layer = "PedestrainRoads" Then
                    Temproad.RoadType = Temproad.RoadTypeDefault
                    Roads.Add(Temproad)
                End If
            Next
            Roads = convert_vertices(MapRef.EASTING, MapRef.NORTHING, MapRef.epsg, CI)
            FindCrossSections(Me)
        End Sub
        ''' <summary>
        ''' With DwgColor True every polyline read from the file is returned; otherwise only those
        ''' whose layer equals LayerName exactly.
        ''' </summary>
        Public Shared Function ImportAlignmentsFromDxf(ByRef DXFfile As netDxf.DxfDocument, ByRef DwgLayer As String, ByRef DwgColor As Boolean, ByRef LayerName As String) As List(Of HelixPile.ObbeNia.sPolylineType)
            Dim Temporaryins As New DxfSheetExporter
            Dim Entities As New HelixPile.ObbeNia.classEntitiesCollection
            Dim ListResult As New List(Of HelixPile.ObbeNia.sPolylineType)
            Temporaryins.importEntities(Entities, DXFfile, "Polylines")

            If DwgColor = True Then
                For Each polyline As HelixPile.ObbeNia.sPolylineType In Entities._polylines
                    ListResult.Add(polyline)
                Next polyline
            Else
                For Each polyline As HelixPile.ObbeNia.sPolylineType In Entities._polylines
                    If polyline.layer = LayerName Then
                        ListResult.Add(polyline)
                    End If
                Next polyline
            End If
            Return ListResult

        End Function
        ''' <summary>
        ''' Rebuilds every road in Roads and returns the new list without changing Roads itself;
        ''' segments with fewer than two points are left out. Each point is offset by (lon, lat),
        ''' reprojected from EPSG code epsg to the library's WGS84_GlobalMappingPlane and handed to
        ''' RoadSegment.ImportFromDXF, which turns it into local coordinates. The list comes back as
        ''' Object.
        ''' </summary>
        Public Function convert_vertices(ByVal lon As Double, ByVal lat As Double, ByVal epsg As Integer, ByVal project As CountryLookup.ProjectModel)
            Dim segments As New List(Of RoadSegment)
            Dim tm As ObbeNiaMark2.Entities.sTopoPoint
            Dim templst52 As New List(Of ObbeNiaMark2.Entities.sTopoPoint)
            For Each L As RoadSegment In Roads
                templst52 = New List(Of ObbeNiaMark2.Entities.sTopoPoint)
                Dim tempRoadType = L.RoadType
                Dim ff4 As New List(Of NodeTools.Node)
                Dim ff6 As New List(Of NodeTools.Node)
                For Each l1 As NodeTools.Node In L.Points
                    ' ff3 copies only X and Y, so the Z read from ff6 below is the value a new
                    ' Node starts with, not the source elevation.
                    Dim ff3 As New NodeTools.Node(False)
                    ff3.X = l1.X
                    ff3.Y = l1.Y
                    ff6.Add(ff3)
                    tm = New ObbeNiaMark2.Entities.sTopoPoint
                    tm.x = lon + l1.X
                    tm.y = lat + l1.Y
                    templst52.Add(tm)


                Next l1

                ' Reprojected points are paired with ff6 by index, so the reprojection must keep
                ' their order and count.
                templst52 = ObbeNiaMark2.Projections.Reprojection.ReprojectListFromCodes(templst52, epsg, ObbeNiaMark2.Projections.eEpsgProjectionsCodes.WGS84_GlobalMappingPlane)

                For i = 0 To templst52.Count - 1
                    Dim tn As ObbeNiaMark2.Entities.sTopoPoint = templst52(i)
                    Dim tempn As New NodeTools.Node(False)
                    tempn.X = tn.x
                    tempn.Y = tn.y
                    tempn.Z = ff6(i).Z
                    ff4.Add(tempn)
                Next i

                Dim Referencing As New GMap.NET.WindowsForms.GMapControl
                Dim templist36 As New List(Of NodeTools.Node)
                For i = 0 To ff4.Count - 1
                    Dim tempds As NodeTools.Node
                    tempds = ff4(i)
                    ' GMap.NET's PointLatLng takes latitude first, so X is passed as latitude and
                    ' Y as longitude.
                    Dim point As GMap.NET.GPoint = Referencing.FromLatLngToLocal(New GMap.NET.PointLatLng(tempds.X, tempds.Y))
                    Dim d1 As New NodeTools.Node(False)
                    d1.X = point.X
                    d1.Y = point.Y
                    templist36.Add(d1)
                Next
                Dim ab As New RoadSegment
                ab.Points = templist36
                ' ImportFromDXF replaces ab.Points with the projection of ff4, so the local points
                ' from FromLatLngToLocal do not remain; it also sets Width and Name while RoadType
                ' is still 0, and the original type is restored only afterwards.
                ab.ImportFromDXF(project.GeneralInfo, project, ff4, templist36)
                ab.RoadType = tempRoadType
                If ab.Points.Count > 1 Then
                    segments.Add(ab)
                End If
            Next L
            Return segments
        End Function
        ''' <summary>
        ''' Turns each terrain mesh in ras into one road segment: vertex heights become (z +
        ''' groundlevel) divided by GetDouble(448) when UnitSystem is 1 and by 1 otherwise,
        ''' positions are offset by (lon, lat) and reprojected as in convert_vertices, and
        ''' RoadSegment.ImportFromDXF converts them to local coordinates while
        ''' GenerateProjectVertices carries the heights over. A mesh that throws is reported in a
        ''' message box and skipped, and the next one is still processed.
        ''' </summary>
        Public Sub ConvertCoordinatesRoadsAndImport(ByVal ras As List(Of ObbeNiaMark2.Dtm.sDtmLite), ByVal lon As Double, ByVal lat As Double, ByVal epsg As Integer, ByVal LineType As String, ByVal project As CountryLookup.ProjectModel, ByVal UnitsOfUs As Integer, ByVal groundlevel As Double)
            Dim basemult As Double = 1
            If project.GeneralInfo.UnitSystem = 1 Then
                basemult = BinaryResources.GetDouble(448)
            End If

            Dim tm As ObbeNiaMark2.Entities.sTopoPoint

            Dim tmc As ObbeNiaMark2.Dtm.sDtmLite
            Dim templst52 As New List(Of ObbeNiaMark2.Entities.sTopoPoint)
            Dim triangles As New List(Of BuildingDamageAnalysis.Triangle)
            Dim tempVer As New List(Of NodeTools.Node)
            Dim tempVer2 As New List(Of NodeTools.Node)
            Dim tempc As Integer

            For Each tmc In ras
                templst52 = New List(Of ObbeNiaMark2.Entities.sTopoPoint)
                triangles = New List(Of BuildingDamageAnalysis.Triangle)
                tempVer = New List(Of NodeTools.Node)
                tempVer2 = New List(Of NodeTools.Node)

                For Each l As ObbeNiaMark2.Dtm.sDtmVertexL In tmc.vertexList
                    Dim ty As NodeTools.Node
                    ty = New NodeTools.Node(False)
                    ty.X = l.x
                    ty.Y = l.y
                    ty.Z = (l.z + groundlevel) / basemult
                    tempVer2.Add(ty)

                    tm = New ObbeNiaMark2.Entities.sTopoPoint

                    tm.x = lon + l.x
                    tm.y = lat + l.y
                    tm.z = 0
                    templst52.Add(tm)
                Next l

                tempc = 0
                For Each l As ObbeNiaMark2.Dtm.sDtmTriangleL In tmc.triangleList


                    Dim gf As New BuildingDamageAnalysis.Triangle
                    gf.N1 = l.v0
                    gf.N2 = l.v1
                    gf.N3 = l.v2
                    tempc += 1
                    triangles.Add(gf)
                Next l

                templst52 = ObbeNiaMark2.Projections.Reprojection.ReprojectListFromCodes(templst52, epsg, ObbeNiaMark2.Projections.eEpsgProjectionsCodes.WGS84_GlobalMappingPlane)
                For i = 0 To templst52.Count - 1
                    Dim tn As ObbeNiaMark2.Entities.sTopoPoint = templst52(i)
                    Dim tempNode As New NodeTools.Node(False)
                    tempNode.X = tn.x
                    tempNode.Y = tn.y
                    ' Heights are paired with the reprojected points by index, relying on the
                    ' reprojection keeping order and count.
                    tempNode.Z = tempVer2(i).Z
                    tempVer.Add(tempNode)
                Next i


                Dim Referencing As New GMap.NET.WindowsForms.GMapControl

                Dim templist36 As New List(Of NodeTools.Node)

                For i = 0 To tempVer.Count - 1
                    Dim tempds As NodeTools.Node
                    tempds = tempVer(i)
                    Dim point As GMap.NET.GPoint = Referencing.FromLatLngToLocal(New GMap.NET.PointLatLng(tempds.X, tempds.Y))
                    Dim d1 As New NodeTools.Node(False)
                    d1.X = point.X
                    d1.Y = point.Y
                    d1.Z = tempVer2(i).Z
                    templist36.Add(d1)
                Next


                Try
                    Dim tr As New RoadSegment
                    tr.ImportFromDXF(project.GeneralInfo, project, tempVer, templist36)
                    ' RoadType is never set for these segments, so they keep type 0 and the width
                    ' and name ImportFromDXF gives that type.
                    Roads.Add(tr)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try
            Next
        End Sub
        ''' <summary>
        ''' Tests every ordered pair of different roads, so each pair is met twice, once in each
        ''' order. After a pair returns True, bOK makes the next ordered pair be skipped instead of
        ''' tested and is then reset, so that pair is not examined in this pass.
        ''' </summary>
        Public Sub FindCrossSections(ByRef a1 As RoadProject)
            Dim bOK As Boolean = False
            For i = 0 To a1.Roads.Count - 1
                For j = 0 To a1.Roads.Count - 1
                    If i <> j Then
                        If bOK = False Then
                            bOK = FindInduvidualCrossSections(a1.Roads(i), a1.Roads(j), i, j)
                        Else
                            bOK = False
                        End If
                    End If
                Next
            Next
        End Sub
        ''' <summary>
        ''' Adds or merges the crossing of two roads and returns True, or returns False when they do
        ''' not cross or an intersection already lists the pair, in either order, as its first two
        ''' road indices. The mean of the crossing points is compared with each existing center; a
        ''' center within 1 in both X and Y takes over the new roads and angles it lacks instead of
        ''' a new intersection being added. Points (10, 10) and (10.4, 10.2) give (10.2, 10.1),
        ''' which merges into a center at (10.5, 10.6).
        ''' </summary>
        Public Function FindInduvidualCrossSections(ByRef roadapair1 As RoadSegment, ByRef roadapair2 As RoadSegment, ByRef roadapair10 As Integer, ByRef roadapair11 As Integer)
            Dim Crossie As New RoadIntersection
            Dim Insert As Boolean = True
            Dim Intersectiontype As Integer = GetintersectionType(roadapair1.RoadType, roadapair2.RoadType)
            Dim ishavingCrossSection As Boolean = False
            Dim PairIndexes As New List(Of Integer)
            PairIndexes.Add(roadapair10)
            PairIndexes.Add(roadapair11)
            Dim crossPoints As New List(Of NodeTools.Node)
            Crossie = GetCrossRoads(roadapair1, roadapair2, PairIndexes)
            If Crossie IsNot Nothing Then
                crossPoints = Crossie.Points
            Else
                crossPoints = Nothing
            End If
            If crossPoints IsNot Nothing Then
                If Intersections.Count > 0 Then
                    For k = 0 To Intersections.Count - 1
                        ' Every existing intersection must list at least two road indices for this
                        ' test.
                        If Intersections(k).RoadIndices(0) = PairIndexes(0) And Intersections(k).RoadIndices(1) = PairIndexes(1) Then
                            ishavingCrossSection = True
                            Insert = False
                        ElseIf Intersections(k).RoadIndices(1) = PairIndexes(0) And Intersections(k).RoadIndices(0) = PairIndexes(1) Then
                            ishavingCrossSection = True
                            Insert = False

                        End If

                    Next
                End If


                If ishavingCrossSection = False Then
                    For Each curr In Intersections
                        Dim pointstr As New NodeTools.Node(False)
                        Dim pointEnd As New NodeTools.Node(False)
                        For Each Element In crossPoints
                            pointEnd.X += Element.X
                            pointEnd.Y += Element.Y

                        Next
                        pointstr.X = pointEnd.X / crossPoints.Count
                        pointstr.Y = pointEnd.Y / crossPoints.Count
                        ' X and Y are tested separately against 1, a square around the center
                        ' rather than a distance.
                        If Math.Abs(curr.Center.X - pointstr.X) < 1 And Math.Abs(curr.Center.Y - pointstr.Y) < 1 Then
                            Insert = False


                            Dim Deltaindices As New List(Of Boolean)
                            ' Deltaindices marks which of the new angles belong to roads the
                            ' existing intersection does not list yet.
                            For Each s1 In Crossie.Angles
                                Deltaindices.Add(True)
                            Next
                            ' Angles and RoadIndices are walked in step, so in both intersections
                            ' they must have the same length, one angle per road.
                            For i = 0 To Crossie.Angles.Count - 1
                                For j = 0 To curr.Angles.Count - 1
                                    If curr.RoadIndices(j) = Crossie.RoadIndices(i) Then
                                        Deltaindices(i) = False
                                    End If
                                Next
                            Next
                            For i = 0 To Crossie.Angles.Count - 1
                                If Deltaindices(i) = True Then
                                    curr.Angles.Add(Crossie.Angles(i))
                                    curr.RoadIndices.Add(Crossie.RoadIndices(i))
                                End If
                            Next
                        End If
                    Next
                    If Insert = True Then
                        ' The new intersection's Center is the mean of crossPoints, worked out by
                        ' the constructor.
                        Intersections.Add(New RoadIntersection(PairIndexes, Intersectiontype, crossPoints, Crossie.Angles))
                    End If
                    Return True
                End If

            End If
            Return False
        End Function
        ''' <summary>
        ''' Intersects every segment of the first road with every segment of the second and returns
        ''' a RoadIntersection holding all crossing points, the two directions found at the first
        ''' crossing, and PairIndexes itself as RoadIndices; Nothing when nothing crosses. The
        ''' result is returned as Object.
        ''' </summary>
        Public Function GetCrossRoads(ByRef roadapair1 As RoadSegment, ByRef roadapair2 As RoadSegment, ByRef PairIndexes As List(Of Integer))
            Dim Crossie As New RoadIntersection
            Dim crossPoints As New List(Of NodeTools.Node)
            Dim Tolerance As Double = 1
            Dim AngleList As New List(Of Double)
            Dim line1IndexEx As New List(Of Integer)
            For i = 1 To roadapair1.Points.Count - 1
                For j = 1 To roadapair2.Points.Count - 1
                    Dim ListNoI As Boolean = False
                    Dim X1, X2, X3, X4, Y1, Y2, Y3, Y4 As Double
                    X1 = roadapair1.Points(i).X
                    Y1 = roadapair1.Points(i).Y
                    X2 = roadapair1.Points(i - 1).X
                    Y2 = roadapair1.Points(i - 1).Y
                    X3 = roadapair2.Points(j).X
                    Y3 = roadapair2.Points(j).Y
                    X4 = roadapair2.Points(j - 1).X
                    Y4 = roadapair2.Points(j - 1).Y
                    ' Slope and intercept describe each segment's infinite line, and X5, Y5 is
                    ' where the two lines meet. For (0,0)-(10,10) and (0,10)-(10,0) the slopes are
                    ' 1 and -1, the intercepts 0 and 10, so X5 = (10 - 0) / (1 + 1) = 5 and Y5 =
                    ' 5.
                    Dim Slope1 As Double = (Y2 - Y1) / (X2 - X1)
                    Dim Intercept1 As Double = Y1 - Slope1 * X1
                    Dim Slope2 As Double = (Y4 - Y3) / (X4 - X3)
                    Dim Intercept2 As Double = Y3 - Slope2 * X3
                    Dim Y5 As Double
                    ' Parallel non-vertical segments give Slope1 = Slope2, so this divides by zero
                    ' and yields infinity or NaN, which fails every range test below and records
                    ' no crossing.
                    Dim X5 As Double = (Intercept2 - Intercept1) / (Slope1 - Slope2)
                    Y5 = Slope1 * X5 + Intercept1
                    ' A vertical first segment is rejected when Y4 < Y1 and Y3 < Y2, or Y4 > Y1
                    ' and Y3 > Y2; otherwise the second line's height at X2 counts as a crossing
                    ' when it lies strictly between Y4 and Y3.
                    If X2 - X1 = 0 Then
                        If (Y4 < Y1 And Y3 < Y2) Or (Y4 > Y1 And Y3 > Y2) Then
                            ListNoI = True
                        Else
                            Y5 = Slope2 * X2 + Intercept2

                            If (Y4 < Y5 And Y5 < Y3) Or (Y4 > Y5 And Y5 > Y3) Then
                                Dim crossPoint As New NodeTools.Node(False)
                                crossPoint.X = X5
                                crossPoint.Y = Y5
                                crossPoints.Add(crossPoint)
                                AngleList.Add(GeometryHelpers.FindAnglefromX(X1, Y1, X2, Y2))
                                AngleList.Add(GeometryHelpers.FindAnglefromX(X3, Y3, X4, Y4))
                                line1IndexEx.Add(PairIndexes(0))
                                line1IndexEx.Add(PairIndexes(1))
                                X5 = X2
                            End If
                        End If
                    ElseIf X4 - X3 = 0 Then
                        ' A vertical second segment uses the same Y rejection and then needs Y5
                        ' strictly between Y2 and Y1.
                        If (Y4 < Y1 And Y3 < Y2) Or (Y4 > Y1 And Y3 > Y2) Then
                            ListNoI = True
                        Else
                            Y5 = Slope2 * X3 + Intercept2
                            If (Y2 < Y5 And Y5 < Y1) Or (Y2 > Y5 And Y5 > Y1) Then
                                Dim crossPoint As New NodeTools.Node(False)
                                crossPoint.X = X5
                                crossPoint.Y = Y5
                                crossPoints.Add(crossPoint)
                                AngleList.Add(GeometryHelpers.FindAnglefromX(X1, Y1, X2, Y2))
                                AngleList.Add(GeometryHelpers.FindAnglefromX(X3, Y3, X4, Y4))
                                line1IndexEx.Add(PairIndexes(0))
                                line1IndexEx.Add(PairIndexes(1))
                                X5 = X3
                            End If
                        End If
                    Else
                        ' General case: the meeting point must lie within both segments' X and Y
                        ' ranges, each widened by Tolerance (1) on both sides, so lines meeting
                        ' just past a segment end still count.
                        If ((X1 < X5 + Tolerance And X5 < X2 + Tolerance) Or (X1 + Tolerance > X5 And X5 + Tolerance > X2)) And ((X3 < X5 + Tolerance And X5 < X4 + Tolerance) Or (X3 + Tolerance > X5 And X5 + Tolerance > X4)) And ListNoI = False Then
                            If ((Y1 < Y5 + Tolerance And Y5 < Y2 + Tolerance) Or (Y1 + Tolerance > Y5 And Y5 + Tolerance > Y2)) And ((Y3 < Y5 + Tolerance And Y5 < Y4 + Tolerance) Or (Y3 + Tolerance > Y5 And Y5 + Tolerance > Y4)) Then
                                Dim crossPoint As New NodeTools.Node(False)
                                crossPoint.X = X5
                                crossPoint.Y = Y5
                                crossPoints.Add(crossPoint)
                                AngleList.Add(GeometryHelpers.FindAnglefromX(X1, Y1, X2, Y2))
                                AngleList.Add(GeometryHelpers.FindAnglefromX(X3, Y3, X4, Y4))
                                line1IndexEx.Add(PairIndexes(0))
                                line1IndexEx.Add(PairIndexes(1))
                            End If
                        Else
                            ListNoI = True
                        End If
                    End If
                Next
            Next
            Dim anglelist2 As New List(Of Double)
            Dim Istrue As Boolean = True
            ' Only the two directions from the first crossing are kept, even when the roads cross
            ' several times.
            If AngleList.Count > 2 Then
                For i = 0 To 1
                    anglelist2.Add(AngleList(i))
                Next
            Else
                anglelist2 = AngleList
            End If

            If crossPoints.Count > 0 And Istrue = True Then
                Crossie.Angles = anglelist2
                Crossie.Points = crossPoints
                Crossie.RoadIndices = PairIndexes
                Return Crossie
            Else
                Return Nothing
            End If
        End Function
        ''' <summary>
        ''' Maps a pair of road types to an intersection type in either order: 0-0 gives 0, 0-1
        ''' gives 1, 1-1 gives 2, and a pair with type 2 gives GetInt(2), GetInt(15) or GetInt(16)
        ''' for a partner of 0, 1 or 2; any other pair gives -1. And binds tighter than Or in VB, so
        ''' each ElseIf reads as two ordered pairs.
        ''' </summary>
        Public Function GetintersectionType(ByVal type1 As Integer, ByVal type2 As Integer)
            If type1 = 0 And type2 = 0 Then
                Return 0
            ElseIf type1 = 0 And type2 = 1 Or type1 = 1 And type2 = 0 Then
                Return 1
            ElseIf type1 = 1 And type2 = 1 Then
                Return 2
            ElseIf type1 = 0 And type2 = 2 Or type1 = 2 And type2 = 0 Then
                Return BinaryResources.GetInt(2)
            ElseIf type1 = 1 And type2 = 2 Or type1 = 2 And type2 = 1 Then
                Return BinaryResources.GetInt(15)
            ElseIf type1 = 2 And type2 = 2 Then
                Return BinaryResources.GetInt(16)
            Else
                Return -1
            End If
        End Function
        ''' <summary>
        ''' Moves the nodes of every road, selected road and intersection by the same offsets; a
        ''' RoadSegment object held in both Roads and SelectedRoads is moved twice.
        ''' </summary>
        Public Sub Move(ByRef dx As Double, ByRef dy As Double, ByRef dz As Double)
            For Each param In Roads
                param.Move(dx, dy, dz)
            Next

            For Each param In SelectedRoads
                param.Move(dx, dy, dz)
            Next
            For Each param In Intersections
                param.Move(dx, dy, dz)
            Next
        End Sub
        ''' <summary>
        ''' Scales roads, intersections and selected roads; as with Move, a segment object held in
        ''' both road lists is scaled twice.
        ''' </summary>
        Public Sub Scale(ByRef units1 As Double)
            For Each t In Roads
                t.scale(units1)
            Next

            For Each t In Intersections
                t.scale(units1)
            Next

            For Each t In SelectedRoads
                t.scale(units1)
            Next
        End Sub


    End Class
End Module
