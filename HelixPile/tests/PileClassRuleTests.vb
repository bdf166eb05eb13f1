Namespace HelixPile.Tests
    ' Rules of the pile job called as the program calls them: the steel section that the pile's
    ' structural check takes for a shaft inside an outer pipe (PileAnalysisModule4.39.vb,
    ' PassToSteelBeam, called per point with the point's section type).
    Public Class PileClassRuleTests

        <Fact>
        Public Sub ShaftInsideAnOuterPipeTakesTheSumOfBothInertiasAsTorsionConstant()
            ' An anchor's default concrete section reads the project's rebar and material lists.
            With Global.HelixPile.CountryLookup.Project3D
                If .Rebars Is Nothing Then .Rebars = New Global.HelixPile.SlabDesign.Rebar(29) {}
                If .Concrete Is Nothing Then .Concrete = New Global.HelixPile.MaterialRoutines.Material(0) {}
                If .RebarSteel Is Nothing Then .RebarSteel = New Global.HelixPile.MaterialRoutines.Material(0) {} : .RebarSteel(0).Ft = New Double(0) {}
            End With
            Dim anchor As New Global.HelixPile.MOD_Helical.Helical_Anchor
            anchor.Dp = 0.2 : anchor.Tp = 0.01 : anchor.A = 0.006 : anchor.I = 0.00002 : anchor.J = 0.00004
            anchor.HasExternalPipe = True
            anchor.ExternalPipe.Dp = 0.3 : anchor.ExternalPipe.Tp = 0.01
            anchor.ExternalPipe.A = 0.009 : anchor.ExternalPipe.I = 0.0001
            Dim res As New Global.HelixPile.MOD_HelicalPileResults.HelicalPileResults
            res.TlossSteel = New Double() {0.0}
            Dim beam As New Global.HelixPile.SteelBeamXml.SteelBeamSection
            Dim analyzer As New Global.HelixPile.PileAnalysisModule4.PileAnalyzer
            ' Section type 4: outer pipe with the inner shaft counted, Ixx = 0.0001 + 0.00002.
            analyzer.PassToSteelBeam(beam, anchor, 0, 4, res)
            Assert.Equal(0.00012, beam.Ixx, 12)
            ' A round section's torsion constant is Ixx + Iyy = 0.00024, as the pipe's own J = 2 I.
            Assert.Equal(0.00024, beam.J, 12)
        End Sub
    End Class
End Namespace
