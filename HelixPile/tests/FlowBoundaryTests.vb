Namespace HelixPile.Tests
    ' The surcharge stresses that the groundwater job adds on its flow grid
    ' (FlowBoundaryHelpers.20.vb, Calc_SZ3D_DueToUniformAreaSurcharge), called as
    ' Calculate_GWT_SurchargeStresses calls it: a load acts only on the grid columns on its own side
    ' of the wall. Columns are the first grid index, rows the second; the wall stands at X = 0.
    Public Class FlowBoundaryTests
        Private Shared Function Grid(xs() As Double, ys() As Double) As Global.HelixPile.FlowBoundaryHelpers.FlowNode(,)
            Dim nn(xs.Length - 1, ys.Length - 1) As Global.HelixPile.FlowBoundaryHelpers.FlowNode
            For c = 0 To xs.Length - 1
                For r = 0 To ys.Length - 1
                    nn(c, r).X = xs(c)
                    nn(c, r).Y = ys(r)
                Next
            Next
            Return nn
        End Function

        Private Shared Function Surcharge(level As Double) As Global.HelixPile.UniformSurchargeTools.UniformSurcharge
            ' A 4 by 4 area of 100 at the given level, behind the wall from X = 4 to 8.
            Dim s As New Global.HelixPile.UniformSurchargeTools.UniformSurcharge
            s.IsActive = {True}
            s.Z = {level}
            s.LoadValues = {100.0}
            s.X = {8.0, 8.0, 4.0, 4.0}
            s.Y = {-2.0, 2.0, 2.0, -2.0}
            Return s
        End Function

        <Fact>
        Public Sub AreaSurchargeBehindTheWallLoadsOnlyTheColumnsBehindIt()
            Dim wall As New Global.HelixPile.WallAnalysis.RetainingWall
            Dim stage As New Global.HelixPile.StageListHelpers.StageSettings
            stage.LeftSurface = {New Global.HelixPile.GraphDrawing2.DataPoint With {.X = -10, .Y = 0},
                                 New Global.HelixPile.GraphDrawing2.DataPoint With {.X = 10, .Y = 0}}
            Dim codes As New Global.HelixPile.SoilCodeDefaults.SoilCodeSet
            codes.Cases.Add(New Global.HelixPile.SoilCodeDefaults.SoilCodeCase With {.F_LV = 1})
            Dim section As New Global.HelixPile.WallDesign.Wall
            Dim model As Global.HelixPile.CountryLookup.ProjectModel = Nothing
            Dim stageIndex As Integer = 0

            ' Column 0 in front of the wall, columns 1 and 2 behind it; all rows below the ground.
            Dim nn = Grid({-5.0, 5.0, 6.0}, {-1.0, -2.0, -3.0})
            Dim load = Surcharge(0)
            Global.HelixPile.FlowBoundaryHelpers.Calc_SZ3D_DueToUniformAreaSurcharge(stageIndex, wall, nn, load, stage, codes, section, model)
            Assert.Equal(0.0, nn(0, 1).PoreRatio)
            Assert.True(nn(1, 1).PoreRatio > 0)
            Assert.True(nn(2, 2).PoreRatio > 0)

            ' A load level below every row loads no node, and the routine returns normally.
            Dim deep = Grid({-5.0, 5.0, 6.0}, {-1.0, -2.0, -3.0})
            Dim lowLoad = Surcharge(-10)
            Global.HelixPile.FlowBoundaryHelpers.Calc_SZ3D_DueToUniformAreaSurcharge(stageIndex, wall, deep, lowLoad, stage, codes, section, model)
            Assert.Equal(0.0, deep(1, 1).PoreRatio)
        End Sub
    End Class
End Namespace
