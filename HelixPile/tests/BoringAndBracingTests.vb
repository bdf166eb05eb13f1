Namespace HelixPile.Tests
    ' The CPT log imports of a borehole data file and of a Dingo file (BoreholeImport.8.vb,
    ' MOD_ImportDingo.7.vb), a boring's total depth from its layers (BoringHelpers.vb), and a
    ' bracing line split at a distance (BracingModel.vb).
    Public Class BoringAndBracingTests
        <Fact>
        Public Sub CptImportSkipsAReadingWithoutValuesAndGoesOn()
            ' Five readings of one log; the third and the last have a depth but neither cone nor
            ' corrected resistance, so they get no sample, and the rest of the log is still imported.
            Dim data As New Global.HelixPile.BoreholeImport.ProjectData2
            data.SoilLayers = New List(Of Global.HelixPile.BoreholeImport.CptReading)
            For Each depth In {1.0, 2.0, 3.0, 4.0, 5.0}
                Dim r As New Global.HelixPile.BoreholeImport.CptReading With {.Designation = "CPT1", .Depth = depth}
                If depth <> 3.0 AndAlso depth <> 5.0 Then r.LiquidLimit = 5.0 : r.PlasticLimit = 5.0 : r.Passing = 0.05
                data.SoilLayers.Add(r)
            Next
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel
            Call New Global.HelixPile.BoreholeImport.BoreholeRowExtractor().ImportCPTrecordsToDeepFND(data, project)
            Assert.Equal("CPT1", project.CptRecords.Single().Name)
        End Sub

        <Fact>
        Public Sub DingoCptImportSkipsAPointWithoutValuesAndGoesOn()
            ' The same in the Dingo file import (MOD_ImportDingo.7.vb): the points at 2 and 4 have
            ' neither qc nor qt.
            Dim d As New Global.HelixPile.MOD_ImportDingo.DingoFile
            d.CPTPoints = New List(Of Global.HelixPile.MOD_ImportDingo.CPTDataPointDingo)
            For Each depth In {1.0, 2.0, 3.0, 4.0}
                Dim p As New Global.HelixPile.MOD_ImportDingo.CPTDataPointDingo With {.LocationId = "CPT1", .Depth = depth}
                If depth <> 2.0 AndAlso depth <> 4.0 Then p.QcValue = 5.0 : p.FsValue = 0.05
                d.CPTPoints.Add(p)
            Next
            Dim project As New Global.HelixPile.CountryLookup.ProjectModel
            Call New Global.HelixPile.MOD_ImportDingo.DingoImporter().ImportCPTrecordsToDeepFND(d, project)
            Assert.Equal("CPT1", project.CptRecords.Single().Name)
        End Sub

        <Fact>
        Public Sub TotalDepthWithoutAStoredValueRunsFromTheTopLayer()
            ' Top layer at 100, last layer at 90, base units: 10 below the last layer, 20 in all.
            Dim b As New Global.HelixPile.BoringHelpers.Boring
            b.Layers(1).EL = 100
            b.Layers.Add(New Global.HelixPile.BoringHelpers.SoilLayer With {.EL = 90})
            Dim info As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2
            info.UnitSystem = 0
            Assert.Equal(20.0, b.ReturnTotalDepth(info), 6)
        End Sub

        <Fact>
        Public Sub SplitKeepsTheStartOfTheFirstPart()
            ' A level line from 0 to 10 split at 4: the first part runs from 0 to 4.
            Dim line As New Global.HelixPile.BracingModel.BracingLine
            line.Nodes.Add(New Global.HelixPile.NodeTools.Node(False) With {.X = 0, .Z = 5})
            line.Nodes.Add(New Global.HelixPile.NodeTools.Node(False) With {.X = 10, .Z = 5})
            Dim parts = line.SplitBracingLine(4.0)
            Assert.Equal({0.0, 4.0}, parts(0).Nodes.Select(Function(n) CDbl(n.X)).ToArray())
        End Sub
    End Class
End Namespace
