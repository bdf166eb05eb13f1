Namespace HelixPile.Tests
    ' A rectangular building's grade beams, and a building read back from its block-delimited
    ' string and from its XML elements.
    Public Class BuildingModelReadTests
        <Fact>
        Public Sub GradeBeamsAreLevelAndWeighted()
            ' Two by two columns, one floor, grade 10, base floor 0.5 thick, grade beams on, unit
            ' system 1: the first grade beam ends at its start elevation 9.5, not at zero, and the
            ' first beam across (index 2) has the unit weight of the first one along.
            Dim b As New Global.HelixPile.BuildingModel.Building With {.nXcol = 2, .nYcol = 2, .nFloors = 1, .GradeEL = 10, .FloorTBase = 0.5, .Height = 3, .Xwidth = 4, .Ywidth = 4}
            b.Create_RectBuilding(False, True, False, False, 0, New Global.HelixPile.ProjectInfoHelper.ProjectInfo2 With {.UnitSystem = 1})
            Assert.Equal({9.5, 9.5}, {b.Beams(0).StartZ, b.Beams(0).EndZ})
            Assert.Equal(b.Beams(0).Material.g, b.Beams(2).Material.g)
            Assert.NotEqual(0.0, b.Beams(2).Material.g)
        End Sub

        <Fact>
        Public Sub StringReadStepsOverTheWholeBlockDelimiter()
            ' "B1##!##True##!##": the short-version flag after the first delimiter reads True (the
            ' general parameters are left out, so the read stops where they should begin).
            Dim b As New Global.HelixPile.BuildingModel.Building
            Try
                b.String_ToBuilding("B1##!##True##!##", 0, Nothing, 0, ",")
            Catch ex As ArgumentOutOfRangeException
            End Try
            Assert.True(b.ShortVersion)
        End Sub

        <Fact>
        Public Sub XmlReadsColumnAndBeamSections()
            ' The column section element "omq" with area 5 and the beam section element "b" with
            ' area 7, as WriteToXML writes them, come back as the column and beam sections.
            Dim doc As New Xml.XmlDocument
            doc.LoadXml("<x><omq><A>5</A></omq><b><A>7</A></b></x>")
            Dim b As New Global.HelixPile.BuildingModel.Building
            b.ReadXML(doc.DocumentElement.ChildNodes)
            Assert.Equal({5.0, 7.0}, {b.ColumnSection.Area, b.BeamSection.Area})
        End Sub
    End Class
End Namespace
