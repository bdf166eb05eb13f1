Namespace HelixPile.Tests
    ' The strut quantities and costs of a stage (CostReports.Calculate_StrutCost_SumStrutQuantities),
    ' called as the cost report calls them. A strut of section type 2 takes its section from the
    ' timber list (Stiffeners), as the strut's own weight does (StrutHelpers.Return_Weight_ForceUnits).
    Public Class StrutCostTests
        <Fact>
        Public Sub TimberStrutGetsItsMassAndTheLaggingRates()
            Dim db As New Global.HelixPile.CountryLookup.ProjectModel
            db.GeneralInfo.UnitSystem = 1
            db.GeneralInfo.Span = 1.0
            db.StructuralMaterials = New Global.HelixPile.MaterialRoutines.Material(0) {}
            db.StructuralMaterials(0).UnitWeight = 0.5
            db.Stiffeners.Add(New Global.HelixPile.TimberSectionLibrary.TimberSection With {.Area = 4.0, .TimbMatIndex = 0})
            Dim strut As New Global.HelixPile.SoilReinforcement.Support
            strut.Type = 0
            strut.StrutSectionType = 2
            strut.Index = 0
            strut.Lfree = 3.0
            strut.Spacing = 2.0
            strut.IsActive = New Boolean() {True}
            Dim struts As New List(Of Global.HelixPile.SoilReinforcement.Support) From {strut}
            Dim inputs As New Global.HelixPile.CostReports.CostInputs
            inputs.C_WALL.SP_Lagging_M = 10.0
            inputs.C_WALL.SP_Lagging_I = 2.0
            Global.HelixPile.UnitConversions.MaterialTable = New Global.HelixPile.UnitConversions.UnitConversion(0) {}
            Dim result As New Global.HelixPile.CostReports.CostResult
            ' Mass = 4 * 0.5 * 3 / 2 = 3: material 3 * 10 = 30, installation 3 * 2 = 6 (factors 1).
            Global.HelixPile.CostReports.Calculate_StrutCost_SumStrutQuantities(1.0, 1.0, 0, result, inputs, struts, New List(Of Global.HelixPile.StrutFunctions.StrutSection), db.GeneralInfo, db)
            Assert.Equal(3.0, result.Factor57, 9)
            Assert.Equal(30.0, result.Factor55, 9)
            Assert.Equal(6.0, result.Factor54, 9)
        End Sub
    End Class
End Namespace
