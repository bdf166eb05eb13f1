Namespace HelixPile.Tests
    ' The borehole import's soil and secondary codes (BoreholeImport.4.vb, BoreholeImport.6.vb).
    Public Class BoreholeImportRuleTests
        <Fact>
        Public Sub LayerCodeTrueGetsTheDefaultSoil()
            ' No case names "True", so it gets the default soil (p-y model 0), not the clause
            ' whose soil type line stood in its case list (p-y model 15).
            Dim sl = Global.HelixPile.BoreholeImport.BoreholeRowExtractor.CreateSoilFromCode(Nothing, "True", Nothing, 0)
            Assert.Equal(0, CInt(sl.PYmodel))
        End Sub

        <Fact>
        Public Sub LowerCaseLiquidLimitCodeIsRecognised()
            ' "wl" gives "wl".
            Assert.Equal("wl", New Global.HelixPile.BoreholeImport.BoreholeRowExtractor().GetGeologySecondaryCode("wl"))
        End Sub
    End Class
End Namespace
