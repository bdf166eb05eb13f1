Namespace HelixPile.Tests
    ' A soil reinforcement read back from the XML its own writer makes, its structural capacity
    ' computed for another reinforcement, the minimum geotechnical capacity at an intersection,
    ' and the arching pressures on wall 0 when the wall number is given as -1.
    Public Class AnchorAndArchingTests
        <Fact>
        Public Sub ReinforcementReadsBackWhatItsListWriterWrote()
            ' Name "R1", index 2, area 3 and coefficient 4 written by WriteXMLLIST come back as they were.
            Dim sr As New Global.HelixPile.AnchorModule.SoilReinforcement
            sr.Name = "R1" : sr.Index = 2 : sr.Area = 3 : sr.Coefficient = 4
            Dim text As New IO.StringWriter
            Using w = Xml.XmlWriter.Create(text)
                Global.HelixPile.AnchorModule.SoilReinforcement.WriteXMLLIST(w, New List(Of Global.HelixPile.AnchorModule.SoilReinforcement) From {sr}, "0")
            End Using
            Dim doc As New Xml.XmlDocument
            doc.LoadXml(text.ToString())
            Dim read As List(Of Global.HelixPile.AnchorModule.SoilReinforcement) = Nothing
            Global.HelixPile.AnchorModule.SoilReinforcement.ReadXMLLIST(doc.DocumentElement.ChildNodes, read)
            Assert.Equal({"R1", "2", "3", "4"}, {read(0).Name, CStr(read(0).Index), CStr(read(0).Area), CStr(read(0).Coefficient)})
        End Sub

        <Fact>
        Public Sub StructuralCapacityUsesTheFactorOfThePassedReinforcement()
            ' Factors: steel strip 0.5, geosynthetics 0.8. A steel strip computes a geogrid's
            ' capacity (ULS 10, width min(2, 3) = 2, reduction factors 1): 0.8 * 10 * 2 = 16.
            Dim strip As New Global.HelixPile.AnchorModule.SoilReinforcement With {.Type = 0, .Index = 0}
            Dim grid As New Global.HelixPile.AnchorModule.SoilReinforcement With {.Type = 1, .Index = 0, .GeoFactor = 2, .Spacing = 3}
            grid.ReinforcementForceC = {1.0} : grid.ReinforcementForceD = {1.0} : grid.ReinforcementForceI = {1.0}
            grid.CapLoss = {1.0} : grid.UseCapacityLoss = {False}
            Dim section As New Global.HelixPile.SummaryTableBuilder.DesignSection
            For w = 0 To 2
                Dim wall As New Global.HelixPile.StageHelpers.WallModel
                wall.Stages.Add(New Global.HelixPile.StageListHelpers.StageSettings)
                section.Walls.Add(wall)
            Next
            Dim codes As New Global.HelixPile.SoilCodeDefaults.SoilCodeSet(2)
            For Each c In codes.Cases
                c.UseSoilReinf_FS = True : c.FS_SteelStrip_Static = 0.5 : c.FS_Geosynthetics_Static = 0.8
            Next
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel
            project.SteelStrips.Add(New Global.HelixPile.ReinforcementLists.SteelStrip)
            project.Connections.Add(New Global.HelixPile.ReinforcementLists.GeoGrid With {.ULS = 10})
            Dim stage As Integer = 0
            Assert.Equal(16.0, strip.CalculateSTR_OneStage_OneSoilReinf(stage, grid, section, codes, project), 9)
        End Sub

        <Fact>
        Public Sub MinimumIntersectionCapacityWithXDescendingOnThePositiveSide()
            ' Force 100 over the length, 60 up to x 5 (x from 10 down to 0): the smaller of 60 and
            ' 100 - 60 is 40, on either side.
            Dim a As New Global.HelixPile.AnchorModule.StageArrays
            a.XValues = {10.0, 5.0, 0.0}
            a.YValues = {100.0, 60.0, 0.0}
            Dim info As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2
            Dim stage As Integer = 0, x As Double = 5, width As Double = 0, code As Double = 0
            Dim results As New List(Of Double)
            For Each side In {1, 0}
                results.Add(a.ReturnIntersectionGeoCap(stage, side, x, width, False, info, code, True))
            Next
            Assert.Equal({40.0, 40.0}, results)
        End Sub

        <Fact>
        Public Sub ArchingWithWallMinusOneActsOnWallZero()
            ' Wall nodes at 10, 7.5, 5, 2.5, 0; ground 10 on the left, 0 on the right; one support
            ' at 5 on wall 0 with no end wall (-1). Wall number -1 runs through and gives the same
            ' pressures (one a node) as wall number 0.
            Dim results As New List(Of Double())
            For Each k In {0, -1}
                Dim r As New Global.HelixPile.WallAnalysis.WallSolver
                r.RedimWallResults(0, 4)
                For j = 0 To 4
                    r.RES.EL(j) = 10 - 2.5 * j
                    r.ActiveSpringsA(j).Porosity(0) = 4
                    r.ActiveSpringsB(j).Porosity(0) = 4
                Next
                Dim y As New Global.HelixPile.SummaryTableBuilder.DesignSection
                Dim wall As New Global.HelixPile.StageHelpers.WallModel
                Dim st As New Global.HelixPile.StageListHelpers.StageSettings
                st.LeftSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.Y = 10}}
                st.RightSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.Y = 0}}
                wall.Stages.Add(st)
                y.Walls.Add(wall)
                Dim sup As New Global.HelixPile.SoilReinforcement.Support
                sup.IsActive = {True} : sup.Elevation = 5 : sup.WallIndex = 0 : sup.WallIndexEnd = -1
                y.Supports2.Add(sup)
                Dim larch() As Double = Nothing, rarch() As Double = Nothing
                Dim stage As Integer = 0, jstage As Integer = -1
                Call New Global.HelixPile.ArchingCalculator.ArchingSettings().GenerateArchingPressures(r, stage, y, k, larch, rarch, jstage)
                results.Add(larch)
            Next
            Assert.Equal(5, results(1).Length)
            Assert.Equal(results(0), results(1))
        End Sub
    End Class
End Namespace
