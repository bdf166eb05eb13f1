Namespace HelixPile.Tests
    ' Soil records saved and loaded with the project (MODsoils.WriteSoilsToXML / ReadSoilsFromXML,
    ' as MOD_DesignSection.17.vb calls them) and the pile displacements read back from the solver
    ' for a load at an angle (AnalysisFileIO.getDisplacements, as PileAnalysisModule2.13.vb calls it).
    Public Class SoilSpringRuleTests
        <Fact>
        Public Sub SavedSoilKeepsItsUnloadReloadRatioWhenTheProjectIsLoaded()
            Dim soil As New Global.HelixPile.EarthPressure.SoilLayer2
            soil.Name = "S1"
            soil.EurRatio = 5.0
            Dim soils As New List(Of Global.HelixPile.EarthPressure.SoilLayer2) From {soil}
            Dim text As New System.IO.StringWriter
            Using w As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(text)
                Global.HelixPile.MODsoils.WriteSoilsToXML(w, soils, "SoilProperties")
            End Using
            Dim doc As New System.Xml.XmlDocument
            doc.LoadXml(text.ToString())
            Dim loaded As New List(Of Global.HelixPile.EarthPressure.SoilLayer2)
            Global.HelixPile.MODsoils.ReadSoilsFromXML(doc.DocumentElement, loaded)
            Assert.Equal(5.0, loaded(0).EurRatio)
        End Sub

        <Fact>
        Public Sub DisplacementAlongTheRotatedAxisHasNoTransverseComponent()
            ' The reader turns the solver's columns by -2 x angle; at angle -22.5 that is 45 degrees,
            ' so a displacement of 1 along 45 degrees is 1 along the turned axis and 0 across it.
            Dim folder As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "g5disp" & Guid.NewGuid().ToString("N"))
            System.IO.Directory.CreateDirectory(folder)
            Dim c As String = Math.Sqrt(0.5).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
            System.IO.File.WriteAllText(System.IO.Path.Combine(folder, "DYdisplacements.txt"), c & " " & c & " 0" & vbLf)
            Dim saved = Global.HelixPile.CountryLookup.Project3D
            Dim db As New Global.HelixPile.CountryLookup.ProjectModel
            db.GeneralInfo.z = 1.0
            Global.HelixPile.CountryLookup.Project3D = db
            Try
                Dim result As New Global.HelixPile.MOD_HelicalPileResults.StressPoint
                result.PYpileRES = New Global.HelixPile.MOD_HelicalPileResults.PYpileResult(0) {}
                Global.HelixPile.AnalysisFileIO.getDisplacements(folder, result, -22.5F)
                Assert.Equal(1.0, result.PYpileRES(0).DX, 6)
                Assert.Equal(0.0, result.PYpileRES(0).DZ, 6)
            Finally
                Global.HelixPile.CountryLookup.Project3D = saved
                System.IO.Directory.Delete(folder, True)
            End Try
        End Sub
    End Class
End Namespace
