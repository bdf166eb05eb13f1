' Draws the surface in plan view; only perimeter-based surfaces are drawn, through PlanRenderer2
' with the perimeter at PerimeterIndex and the surface colour.
Partial Module SurfaceModel
    Partial Public Class Surface3D
        Public Sub DrawPlan(ByRef W0 As Graphics, ByRef NODES As List(Of NodeTools.Node), ByRef C As List(Of GeometryHelpers.NodeWithLayers), ByRef D As List(Of Perimeters2.Perimeter), ByRef msw As Integer, ByRef msh As Integer, ByRef ZC As GraphDrawing2.GraphSettings, ByRef WM As ProjectInfoHelper.ProjectInfo2, ByRef msphi As Double)
            Select Case Me.Type

                Case 0

                Case 1

                Case 2

            End Select

            ' D must contain an entry at PerimeterIndex.
            If Me.UsePerimeter Then Call PlanRenderer2.DrawPlan_PerimeterSurface(W0, D(Me.PerimeterIndex), NODES, C, ZC, WM, msw, msh, msphi, MyColor, 0)

        End Sub

    End Class
End Module
