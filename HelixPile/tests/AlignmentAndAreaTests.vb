Namespace HelixPile.Tests
    ' A type 0 section drawn again and again keeps one sensor per profile point; a project area
    ' written by its own XML string writer reads back, and an area shape keeps its type and
    ' open flag through its own XML; an area load converted to other units scales its boundary
    ' points by the length factor and its pressure by the stress factor.
    Public Class AlignmentAndAreaTests
        <Fact>
        Public Sub TypeZeroSectionDrawnTwiceKeepsOneSensorPerProfilePoint()
            ' Three profile points at stations 0, 10, 20 (top 6, bottom 4, profile 5): each draw
            ' leaves 3 sensors and the second draw runs without an index error.
            Dim item As New Global.HelixPile.AlignmentModule.SectionItem
            item.TYPE = 0
            For k = 0 To 2
                item.Profile.Points.Add(New Global.HelixPile.SlabReinforcement.SlabPoint(k * 10, 0, 5))
                item.staarx.Add(k * 10) : item.TOPZ.Add(6) : item.BOTZ.Add(4)
            Next
            Dim bmp As New Drawing.Bitmap(100, 100)
            Dim g As Drawing.Graphics = Drawing.Graphics.FromImage(bmp)
            Dim s As New Global.HelixPile.GraphDrawing2.GraphSettings With {.Xmin = 0, .Ymax = 10, .XScale = 2, .YScale = 2}
            Dim x As Integer = 10, y As Integer = 10
            Dim p As New Drawing.Pen(Drawing.Color.Black), b As Drawing.Brush = Drawing.Brushes.Gray
            item.Draw(g, s, x, y, p, b)
            Assert.Equal(3, item.Sensors.Count)
            item.Draw(g, s, x, y, p, b)
            Assert.Equal(3, item.Sensors.Count)
        End Sub

        <Fact>
        Public Sub ProjectAreaReadsBackFromItsOwnXmlString()
            ' An area named "Site" of plan type (1) written to a string reads back as a new area
            ' with that name and type.
            Dim area As New Global.HelixPile.AreaDetector.ProjectArea With {.Name = "Site", .Type = 1}
            Dim xml As String = Global.HelixPile.AreaDetector.ProjectArea.writeToXMLString(area)
            Dim back As Global.HelixPile.AreaDetector.ProjectArea = Nothing
            Assert.True(Global.HelixPile.AreaDetector.ProjectArea.readXMLString(xml, back))
            Assert.NotNull(back)
            Assert.Equal("Site", back.Name)
            Assert.Equal(1, back.Type)
        End Sub

        <Fact>
        Public Sub AreaShapeKeepsTypeAndOpenFlagThroughItsXml()
            ' An open shape (IsOpen True) of plan type (1) reads back open and of type 1.
            Dim shape As New Global.HelixPile.AreaDetector.AreaShape(True) With {.Type = 1}
            Dim sb As New Text.StringBuilder
            Dim w As Xml.XmlWriter = Xml.XmlWriter.Create(sb)
            shape.WriteToXML(w, "0", "Path")
            w.Close()
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(sb.ToString)
            Dim back As New Global.HelixPile.AreaDetector.AreaShape
            back.ReadXML(doc.DocumentElement.ChildNodes)
            Assert.True(back.IsOpen)
            Assert.Equal(1, back.Type)
        End Sub

        <Fact>
        Public Sub AreaLoadConversionScalesBoundaryByLengthAndPressureByStress()
            ' Length factor 2, stress factor 3: a boundary point (1, 4) goes to (2, 8) and a
            ' stage pressure 5 to 15.
            Dim load As New Global.HelixPile.AreaLoads.AreaLoad
            load.Stages(0).Pressure = 5
            load.Surface.Points = {New Global.HelixPile.GraphDrawing2.DataPoint With {.X = 1, .Y = 4}}
            Dim u As New Global.HelixPile.UnitConversions.UnitConversion With {.L = 2, .SectionModulus = 3}
            load.ModifyUnits(u, False)
            Assert.Equal(15.0, load.Stages(0).Pressure, 9)
            Assert.Equal(2.0, load.Surface.Points(0).X, 9)
            Assert.Equal(8.0, load.Surface.Points(0).Y, 9)
        End Sub
    End Class
End Namespace
