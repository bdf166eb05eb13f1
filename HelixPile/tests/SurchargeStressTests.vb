Namespace HelixPile.Tests
    ' The program's elastic stress solutions under surcharges (MOD_ElasticitySurcharges.vb), which the
    ' surcharge and footing-load computations rest on, called as the program calls them.
    Public Class SurchargeStressTests
        Private Shared Function Corner(p As Double, z As Double, b As Double, l As Double) As Double
            Return Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Rect_Load_Sz3D_Corner(p, z, b, l)
        End Function

        <Fact>
        Public Sub PointLoadStressFollowsBoussinesqBelowTheLoadAndIsZeroAboveIt()
            Dim py As Double = 100, x As Double = 0, y As Double = 0, zLoad As Double = 0, v As Double = 0.3, theta As Double = 0
            Dim zBelow As Double = -2, zAbove As Double = 1
            ' 3 P z^3 / (2 pi R^5) with R = z = 2: 3 * 100 / (2 pi * 4)
            Assert.Equal(3 * 100 / (8 * Math.PI), Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Point_Load_Boussinesq_Sz_3D(py, x, y, zLoad, x, y, zBelow, v, theta), 6)
            Assert.Equal(0.0, Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Point_Load_Boussinesq_Sz_3D(py, x, y, zLoad, x, y, zAbove, v, theta))
        End Sub

        <Fact>
        Public Sub RectangleStressAddsCornerBlocksInsideAndSubtractsTheUnloadedOnesOutside()
            Dim p As Double = 100, z As Double = 5, bx As Double = 2, by As Double = 2, xc As Double = 0, yc As Double = 0
            ' Centre: four 1 by 1 corner blocks.
            Dim x0 As Double = 0, y0 As Double = 0
            Assert.Equal(4 * Corner(p, z, 1, 1), Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Rect_Load_Sz3D(p, z, bx, by, xc, yc, x0, y0), 9)
            ' Beside the area at (2, 0): a 3 by 2 block less the unloaded 1 by 2 block.
            Dim x1 As Double = 2
            Assert.Equal(2 * Corner(p, z, 1, 3) - 2 * Corner(p, z, 1, 1), Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Rect_Load_Sz3D(p, z, bx, by, xc, yc, x1, y0), 9)
            ' Diagonal at (2, 2): a 3 by 3 block less two 3 by 1 strips plus the 1 by 1 removed twice.
            Dim y1 As Double = 2
            Assert.Equal(Corner(p, z, 3, 3) - 2 * Corner(p, z, 1, 3) + Corner(p, z, 1, 1), Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Rect_Load_Sz3D(p, z, bx, by, xc, yc, x1, y1), 9)
        End Sub

        <Fact>
        Public Sub CornerStressMatchesTheInfluenceChartAndCarriesAQuarterAtTheSurface()
            ' Newmark's corner factor for m = n = 0.4 is 0.0602.
            Assert.Equal(6.02, Corner(100, 5, 2, 2), 2)
            Assert.Equal(25.0, Corner(100, 0, 2, 2), 9)
        End Sub

        <Fact>
        Public Sub SurfaceLineLoadVerticalStressTakesTheFlamantTermOfTheHorizontalLoad()
            ' Wall job's vertical stress under a surface line load (MOD_DeepCalculator.16.vb): a
            ' horizontal load Px adds 2 Px x z^2 / (pi r^4); Px 10, x 1, z 2 give 80 / (25 pi).
            Assert.Equal(80 / (25 * Math.PI), Global.HelixPile.MOD_DeepCalculator.DeepCalculatorSimple.SZ_LineLoad(10.0, 0.0, 0.3, 2.0, 1.0, True), 9)
        End Sub

        <Fact>
        Public Sub StripPieceIsReducedToALineLoadAtTheCentroidOfItsTrapezoid()
            ' A vertical piece 2 long with qz 10 at the top and 20 at the bottom
            ' (MOD_DeepCalculator.15.vb): resultant 30 at 2 (10 + 2 * 20) / (3 * 30) = 10/9 below the
            ' top. A point 1 aside and 3 below it: 2 * 30 * 3^3 / (pi * 10^2).
            Dim q1, q2, p1, p2, p As Global.HelixPile.GraphDrawing2.DataPoint
            q1.Y = 10 : q2.Y = 20 : p2.Y = -2
            p.X = 1 : p.Y = -10 / 9 - 3
            Assert.Equal(1620 / (100 * Math.PI), Global.HelixPile.MOD_DeepCalculator.DeepCalculatorSimple.DZ_StripLoad(q1, q2, p1, p2, p, 0.3, True), 9)
        End Sub

        <Fact>
        Public Sub MindlinHorizontalStressKeepsEqualStressesAt45DegreesAndStaysFiniteInUndrainedSoil()
            ' A load 1 below the surface and a point 2 below it on the diagonal (dx = dy = 1), so the
            ' stresses along x and y are equal and any direction between them gets the same value.
            Dim py As Double = 100, zSur As Double = 0, xL As Double = 0, yL As Double = 0, zL As Double = -1
            Dim xC As Double = 1, yC As Double = 1, zC As Double = -3
            Dim t0 As Double = 0, t45 As Double = Math.PI / 4
            Dim along As Double = Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Point_Load_Mindlin_Sx_3D(py, zSur, xL, yL, zL, xC, yC, zC, 0.3, t0)
            Assert.NotEqual(0.0, along)
            Assert.Equal(along, Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Point_Load_Mindlin_Sx_3D(py, zSur, xL, yL, zL, xC, yC, zC, 0.3, t45), 9)
            ' Poisson's ratio 0.5 (undrained) is a valid input and gives a finite stress.
            Dim undrained As Double = Global.HelixPile.MOD_ElasticitySurcharges.ElasticityEquations.Point_Load_Mindlin_Sx_3D(py, zSur, xL, yL, zL, xC, yC, zC, 0.5, t0)
            Assert.False(Double.IsInfinity(undrained) OrElse Double.IsNaN(undrained))
        End Sub

        <Fact>
        Public Sub FootingStressBesideTheLeftEdgeMirrorsTheRightEdgeAndAnEdgePointAtTheBaseIsANumber()
            ' A 2 by 2 footing at the origin carrying 400: the point below the line of its left edge
            ' takes the stress of its mirror below the right edge.
            Dim ft As New Global.HelixPile.FootingModule.Footing(True)
            ft.BaseWidthX = 2 : ft.BaseWidthY = 2 : ft.Pressures = {400.0}
            Dim xL As Double = -1, xR As Double = 1, y As Double = -3, z As Double = -2
            Dim right As Double = ft.qX_Footing_Rect_AtXYZ(0, xR, y, z)
            Assert.NotEqual(0.0, right)
            Assert.Equal(right, ft.qX_Footing_Rect_AtXYZ(0, xL, y, z), 9)
            ' On the right edge at the base elevation the zero-width corner blocks add nothing.
            Dim y0 As Double = 0, zBase As Double = 0
            Assert.False(Double.IsNaN(ft.qX_Footing_Rect_AtXYZ(0, xR, y0, zBase)))
        End Sub
    End Class
End Namespace
