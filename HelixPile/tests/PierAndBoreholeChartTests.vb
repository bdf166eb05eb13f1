Namespace HelixPile.Tests
    ' A pier's state file read back step by step (Bent.importElementStatesPierElastic), a bolt's
    ' tension capacity in a project of unit system 0 (BoltCatalog.SteelBolt.FTensionBoltULT), and the
    ' borehole chart's columns, axis settings and text boxes as they are written to XML and read back,
    ' with the consolidation label values of a text box (BoreholeChartHelpers).
    Public Class PierAndBoreholeChartTests
        <Fact>
        Public Sub PierStateFileKeepsTheStrainsOfEveryStep()
            ' A bent of 5 elements (6 nodes) reads 2 steps of analysis 3: top stress and strain of the two
            ' fibres, then the foot's. The top steel strains are those of both steps, in order.
            Dim dir = System.IO.Path.Combine(System.IO.Path.GetTempPath(), System.IO.Path.GetRandomFileName())
            System.IO.Directory.CreateDirectory(dir)
            System.IO.File.WriteAllText(System.IO.Path.Combine(dir, "PierStates3pier0.txt"),
                                        "10 0.1 20 0.2 30 0.3 40 0.4" & vbLf & "11 0.5 21 0.6 31 0.7 41 0.8" & vbLf)
            Dim b As New Global.HelixPile.Bent(New Global.HelixPile.pointLornetia(0, 0, 10), 10, 0)
            b.generateNodes(0, 0, 0, 1)
            Try
                b.importElementStatesPierElastic(dir, 3)
            Finally
                System.IO.Directory.Delete(dir, True)
            End Try
            Assert.Equal({0.1, 0.2, 0.5, 0.6}, b.PierTopStStrain.Data)
            Assert.Equal(4, b.PierTopStStrain.n)
        End Sub

        <Fact>
        Public Sub BoltTensionInUnitSystemZeroTakesNoConversion()
            ' An A325 bolt of area 1: in a project of unit system 0 the capacity is that of unit system 1,
            ' the base system, whose conversion ratios are 1.
            Dim saved = Global.HelixPile.UnitConversions.MaterialTable
            Global.HelixPile.UnitConversions.MaterialTable = New Global.HelixPile.UnitConversions.UnitConversion(0) {}
            Global.HelixPile.UnitConversions.MaterialTable(0).CrossSectionArea = 2.0
            Global.HelixPile.UnitConversions.MaterialTable(0).PoissonRatio = 3.0
            Global.HelixPile.UnitConversions.MaterialTable(0).DensityFactor = 4.0
            Try
                Dim bolt As New Global.HelixPile.BoltCatalog.SteelBolt With {.ASTM_Type = Global.HelixPile.BoltCatalog.SteelBolt.BoltType3, .Ast = 1.0}
                Dim baseSystem As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2 With {.UnitSystem = 1}
                Dim systemZero As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2 With {.UnitSystem = 0}
                Dim expected = bolt.FTensionBoltULT(New Global.HelixPile.FormulaFormatting.FractionBuilder(), baseSystem)
                Assert.Equal(expected, bolt.FTensionBoltULT(New Global.HelixPile.FormulaFormatting.FractionBuilder(), systemZero))
            Finally
                Global.HelixPile.UnitConversions.MaterialTable = saved
            End Try
        End Sub

        Private Shared Function Written(write As Action(Of System.Xml.XmlWriter)) As System.Xml.XmlDocument
            Dim text As New System.IO.StringWriter()
            Using w = System.Xml.XmlWriter.Create(text)
                write(w)
            End Using
            Dim doc As New System.Xml.XmlDocument()
            doc.LoadXml(text.ToString())
            Return doc
        End Function

        <Fact>
        Public Sub SavedColumnAndTemplateListKeepTheirIdsAsAttributeValues()
            ' A column written with ID "7" (its fonts and its axis setting's fonts with their types) and a
            ' template list with ID "5": every attribute holds its value, none is a namespace.
            Dim column As New Global.HelixPile.BoreholeChartHelpers.BoreholeColumn
            column.AxisSettings.Add(New Global.HelixPile.BoreholeChartHelpers.BoreholeColumnAxisSetting)
            Dim doc = Written(Sub(w) column.WriteToXML(w, "7"))
            Assert.Contains(doc.DocumentElement.Attributes.Cast(Of System.Xml.XmlAttribute), Function(a) a.Value = "7" AndAlso a.NamespaceURI = "")
            Dim attributes = doc.SelectNodes("//@*").Cast(Of System.Xml.XmlAttribute).ToList()
            Assert.All(attributes, Sub(a) Assert.Equal("", a.NamespaceURI))
            Assert.Equal(6, attributes.Count)
            Dim list = Written(Sub(w) Global.HelixPile.BoreholeChartHelpers.BoreholeTemplate.WriteTemplatesToXML(w, "5", New List(Of Global.HelixPile.BoreholeChartHelpers.BoreholeTemplate)))
            Assert.Equal("5", list.DocumentElement.GetAttribute("Count"))
        End Sub

        <Fact>
        Public Sub ColumnReadsTheHeaderFontAndTheDataFontIntoTheirOwnFonts()
            Dim doc As New System.Xml.XmlDocument()
            doc.LoadXml("<c><HeaderFont><Size>17</Size></HeaderFont><myFont><Size>9</Size></myFont></c>")
            Dim column As New Global.HelixPile.BoreholeChartHelpers.BoreholeColumn
            column.ReadXML(doc.DocumentElement.ChildNodes)
            Assert.Equal(17.0F, column.HeaderFont.Size)
            Assert.Equal(9.0F, column.MyFont.Size)
        End Sub

        <Fact>
        Public Sub SavedColumnHoldsItsHeaderFont()
            ' Header font of size 17, data font of size 9: both sizes are written.
            Dim column As New Global.HelixPile.BoreholeChartHelpers.BoreholeColumn
            column.HeaderFont = New System.Drawing.Font(column.HeaderFont.FontFamily, 17)
            column.MyFont = New System.Drawing.Font(column.MyFont.FontFamily, 9)
            Dim sizes = Written(Sub(w) column.WriteToXML(w, "0")).SelectNodes("//Size").Cast(Of System.Xml.XmlNode).Select(Function(n) n.InnerText).ToList()
            Assert.Contains("17", sizes)
            Assert.Contains("9", sizes)
        End Sub

        <Fact>
        Public Sub SavedColumnReadsBackItsAxisSetting()
            Dim column As New Global.HelixPile.BoreholeChartHelpers.BoreholeColumn
            column.AxisSettings.Add(New Global.HelixPile.BoreholeChartHelpers.BoreholeColumnAxisSetting With {.ValMax = 40})
            Dim doc = Written(Sub(w) column.WriteToXML(w, "0"))
            Dim back As New Global.HelixPile.BoreholeChartHelpers.BoreholeColumn
            back.ReadXML(doc.DocumentElement.ChildNodes)
            Assert.Single(back.AxisSettings)
            Assert.Equal(40.0, back.AxisSettings(0).ValMax)
        End Sub

        <Fact>
        Public Sub SavedTextBoxReadsBackItsFont()
            Dim box As New Global.HelixPile.BoreholeChartHelpers.AdjustableText(New System.Drawing.Font("Arial", 13))
            Dim doc = Written(Sub(w) box.WriteToXML(w, 0))
            Dim back As New Global.HelixPile.BoreholeChartHelpers.AdjustableText
            back.ReadXML(doc.DocumentElement.ChildNodes)
            Assert.Equal(13.0F, back.MyFont.Size)
        End Sub

        <Fact>
        Public Sub ConsolidationLabelElevenShowsTheFinalSaturation()
            Dim record As New Global.HelixPile.TestDataModule.TestRecord2
            record.RawDataList.Add(New Global.HelixPile.ConsolidationData.ConsolidationRawData With {.SaturationInitial = 80, .SaturationFinal = 95})
            Dim label As New Global.HelixPile.BoreholeChartHelpers.AdjustableText With {
                .TextType = Global.HelixPile.BoreholeChartHelpers.AdjustableText.Code30, .DataSelector = 11}
            Assert.Equal("95", label.ReturnText(Nothing, Nothing, New Global.HelixPile.ProjectInfoHelper.ProjectInfo2, 0, 0, record))
        End Sub
    End Class
End Namespace
