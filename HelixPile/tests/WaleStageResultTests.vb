Namespace HelixPile.Tests
    ' A wale's dead load shared among its beams, its stage envelope of stress checks, and the
    ' largest design ratio that its envelope and global envelope report.
    Public Class WaleStageResultTests
        <Fact>
        Public Sub SteelWaleDeadLoadIsSharedAmongItsBeams()
            ' A steel wale (type 0) of 2 beams weighing 12 each, radius factor 1: 12 / 2 = 6.
            ' The section's slab part reads one rebar and one concrete and rebar steel from the project data.
            Dim saved = Global.HelixPile.CountryLookup.Project3D
            Dim db As New Global.HelixPile.CountryLookup.ProjectModel
            db.Rebars = New Global.HelixPile.SlabDesign.Rebar(0) {}
            db.Concrete = New Global.HelixPile.MaterialRoutines.Material(0) {}
            db.RebarSteel = New Global.HelixPile.MaterialRoutines.Material(0) {}
            db.RebarSteel(0).Stresses = {0.0}
            Global.HelixPile.CountryLookup.Project3D = db
            Try
                Dim rec As New Global.HelixPile.BeamDesignHelpers.LoadRecord
                Dim wale As New Global.HelixPile.WaleSectionModule.WaleSection With {.Type = 0, .UseMultipleBeams = True, .nBeams = 2}
                wale.BM.W = 12
                Dim project As New Global.HelixPile.ProjectInfoHelper.ProjectInfo2
                project.Radius = 1
                Assert.Equal(6.0, rec.SetDeadLoadBase(project, wale, Nothing))
            Finally
                Global.HelixPile.CountryLookup.Project3D = saved
            End Try
        End Sub

        <Fact>
        Public Sub StageEnvelopeKeepsTheLargestStressCheck()
            ' Two active stages, stress checks 0.5 and 0.2, moment stress checks 0.1 and 0.9:
            ' the stress check envelope is 0.5 and the moment stress envelope 0.9.
            Dim rec As New Global.HelixPile.BeamDesignHelpers.LoadRecord
            rec.ResetInputStages(1) : rec.ResetResults(1) : rec.ActivateAll()
            rec.StressCheck = {0.5, 0.2} : rec.StressCheckM = {0.1, 0.9}
            rec.SetEnvelopeStages()
            Assert.Equal({0.5, 0.9}, {rec.Bending, rec.MaxStressMoment})
        End Sub

        <Fact>
        Public Sub EnvelopeRatioCountsTheMomentStressCheck()
            ' Envelope stress check 0.3, moment stress check 0.9, shear check 0.2: the largest is 0.9.
            Dim rec As New Global.HelixPile.BeamDesignHelpers.LoadRecord
            rec.Bending = 0.3 : rec.MaxStressMoment = 0.9 : rec.AxialForce2 = 0.2
            Assert.Equal(0.9, rec.ReturnMaxSTR(0, True, False))
        End Sub

        <Fact>
        Public Sub GlobalEnvelopeRatioCountsTheMomentStressCheck()
            ' Global stress check 0.3, moment stress check 0.9, shear check 0.2: the largest is 0.9.
            Dim rec As New Global.HelixPile.BeamDesignHelpers.LoadRecord
            rec.GlobalStressCheck = 0.3 : rec.GlobalStressMoment = 0.9 : rec.GlobalStressShear = 0.2
            Assert.Equal(0.9, rec.ReturnMaxSTR(0, False, True))
        End Sub
    End Class
End Namespace
