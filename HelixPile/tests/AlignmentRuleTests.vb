Namespace HelixPile.Tests
    ' Subway alignment building from station options, the branches kept between passes, a
    ' vertical profile edited inside one of its lines, and a station read back from its XML.
    Public Class AlignmentRuleTests
        Private Shared Function Pt(x As Double, y As Double) As Global.HelixPile.SlabReinforcement.SlabPoint
            Return New Global.HelixPile.SlabReinforcement.SlabPoint(x, y, 0)
        End Function

        ' A station option at (x, y) whose segments run from (0, 0) to each of the given points.
        Private Shared Function Candidate(x As Double, y As Double, ParamArray directions As Global.HelixPile.SlabReinforcement.SlabPoint()) As Global.HelixPile.StationPlanning.StationCandidate
            Dim c As New Global.HelixPile.StationPlanning.StationCandidate
            For Each d In directions
                c.Segments.Add(New Global.HelixPile.AlignmentModule.Station With {.PointOfRef = Pt(x, y)})
                c.Obstacles.Add(Pt(0, 0))
                c.Nodes.Add(d)
                c.RoadRefs.Add(New List(Of Integer))
            Next
            Return c
        End Function

        Private Shared Function Line(x1 As Double, y1 As Double, x2 As Double, y2 As Double) As Global.HelixPile.AlignmentModule.Alignment
            Dim a As New Global.HelixPile.AlignmentModule.Alignment
            a.Points.Add(New Global.HelixPile.AlignmentModule.AlignmentPoint(Pt(x1, y1)))
            a.Points.Add(New Global.HelixPile.AlignmentModule.AlignmentPoint(Pt(x2, y2)))
            Return a
        End Function

        <Fact>
        Public Sub StationsWithNoOptionNearTheEndKeepTheGivenEndStation()
            ' Options at (0, 0) and (1000, 0); the line runs (0, 0) to (700, 0) and the selection
            ' radius is 200, so no option lies near its end (300 away). The given end station
            ' (option 1) stays: the line is carried on to (1000, 0) and gets both stations.
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel
            project.StationSettings.TAG_SUBWAY_ALIGNMENT = ""
            project.StationSettings.MaxDistanceBetweenStations = 2000
            Dim first = Candidate(0, 0, Pt(10, 0)), last = Candidate(1000, 0, Pt(10, 0))
            project.StationSettings.StationOptions.Add(first)
            project.StationSettings.StationOptions.Add(last)
            Dim startCandidate = first, endCandidate = last
            Dim startIndex As Integer = 0, endIndex As Integer = 1
            Dim wc As Double = 0
            Dim result As Global.HelixPile.AlignmentModule.Alignment = Global.HelixPile.AlignmentModule.AligmentBuilder.CreateSubwayAligmentStations(startCandidate, endCandidate, startIndex, endIndex, Line(0, 0, 700, 0), project, wc, 0, 50, 200)
            Assert.Same(last, endCandidate)
            Assert.Equal(1, endIndex)
            Assert.Equal({0.0, 700.0, 1000.0}, result.Points.Select(Function(p) p.Point.X).ToArray())
            Assert.Equal({0.0, 1000.0}, result.Stations.Select(Function(s) s.PointOfRef.X).ToArray())
        End Sub

        <Fact>
        Public Sub StationsAlongALineMarkTheSegmentMostInLineWithIt()
            ' The line runs (0, 0) to (1000, 0). Options at (500, 50) and (300, 20) each have a
            ' diagonal segment 0 and a level segment 1; the level one is in line (angle 0), so
            ' segment 1 of each is marked olive and segment 0 is not. No option lies within 100
            ' of either end, so no line is built.
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel
            project.StationSettings.StationOptions.Add(Candidate(500, 50, Pt(10, 10), Pt(10, 0)))
            project.StationSettings.StationOptions.Add(Candidate(300, 20, Pt(10, 10), Pt(10, 0)))
            Global.HelixPile.AlignmentModule.AligmentBuilder.CreateSubwayAlignmentsNearAligment(Line(0, 0, 1000, 0), project, 0, 750, 100)
            For Each c In project.StationSettings.StationOptions
                Assert.NotEqual(Drawing.Color.Olive, c.Segments(0).MyColor)
                Assert.Equal(Drawing.Color.Olive, c.Segments(1).MyColor)
            Next
            Assert.Empty(project.Alignments)
        End Sub

        <Fact>
        Public Sub StationsNearTheStartOnlyBuildNoLine()
            ' One option at (50, 0), within 100 of the start of the line (0, 0) to (1000, 0) and
            ' far from its end: with no end option no line is built, and nothing fails.
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel
            project.StationSettings.StationOptions.Add(Candidate(50, 0, Pt(10, 0)))
            Global.HelixPile.AlignmentModule.AligmentBuilder.CreateSubwayAlignmentsNearAligment(Line(0, 0, 1000, 0), project, 0, 100, 100)
            Assert.Empty(project.Alignments)
        End Sub

        <Fact>
        Public Sub NewBranchesReturnTheBranchesFound()
            ' Potential branches at stations 1, 2 and 3 against identified ones at 2 and 3: the
            ' two rows for stations 2 and 3 come back.
            Dim identified As New List(Of List(Of Double)) From {New List(Of Double) From {2}, New List(Of Double) From {3}}
            Dim potential As New List(Of List(Of Double)) From {New List(Of Double) From {1, 10}, New List(Of Double) From {2, 20}, New List(Of Double) From {3, 30}}
            Dim project As Global.HelixPile.CountryLookup.ProjectModel = Nothing
            Dim result As List(Of List(Of Double)) = Global.HelixPile.AlignmentModule.AligmentBuilder.GetNewBranches(New Global.HelixPile.AlignmentModule.Alignment, project, identified, potential, 0)
            Assert.Equal({20.0, 30.0}, result.Select(Function(r) r(1)).ToArray())
        End Sub

        <Fact>
        Public Sub ProfileEditedInsideOneLineKeepsItsOtherLines()
            ' A profile of lines 0-10, 10-20 and 20-30; stations 12, 15 and 18 lie in the middle
            ' line, which is replaced by 12-15 and 15-18; 0-10 and 20-30 stay.
            Dim a As New Global.HelixPile.AlignmentModule.Alignment
            Dim vp As New Global.HelixPile.VerticalAlignments.VerticalAlignment
            For Each x In {0.0, 10.0, 20.0}
                Dim ln As New Global.HelixPile.VerticalAlignments.VerticalAlignmentLine
                ln.StartPoint.Station = x
                ln.EndPoint.Station = x + 10
                vp.Lines.Add(ln)
            Next
            a.VerticalProfiles.Add(vp)
            Dim stations As New List(Of Double) From {12, 15, 18}
            Dim nodes As New List(Of Global.HelixPile.SlabReinforcement.SlabPoint) From {Pt(12, 0), Pt(15, 0), Pt(18, 0)}
            a.SetOrAdjustElevationProfileMoveDZ(stations, nodes, 1)
            Assert.Equal({"0-10", "12-15", "15-18", "20-30"}, a.VerticalProfiles(0).Lines.Select(Function(l) l.StartPoint.Station & "-" & l.EndPoint.Station).ToArray())
        End Sub

        <Fact>
        Public Sub StationReadBackKeepsItsWallSectionTag()
            ' A station's XML with tunnel tag "T1" and, under the name Station.WriteToXML gives the
            ' wall tag (hidden string 60132), wall tag "W1": ReadXML gives back both tags.
            Dim doc As New System.Xml.XmlDocument
            Dim root = doc.AppendChild(doc.CreateElement("Wall"))
            root.AppendChild(doc.CreateElement("TUNNEL_SECTION_TAG")).InnerText = "T1"
            root.AppendChild(doc.CreateElement(Global.TextDecoder.Decode("", 60132))).InnerText = "W1"
            Dim back As New Global.HelixPile.AlignmentModule.Station
            back.ReadXML(root.ChildNodes)
            Assert.Equal("T1", back.TUNNEL_SECTION_TAG)
            Assert.Equal("W1", back.WALL_SECTION_TAG)
        End Sub
    End Class
End Namespace
