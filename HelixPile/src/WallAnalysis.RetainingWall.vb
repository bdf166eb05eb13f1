Partial Module WallAnalysis

    Partial Public Class RetainingWall
        ''' <summary>
        ''' Length of one wall element, the node step along the wall (L / Nd, as the wall's element
        ''' length and soil column thickness are taken elsewhere); 0 while the wall has no nodes.
        ''' </summary>
        Public ReadOnly Property dx As Double
            Get
                If Nd = 0 Then Return 0
                Return L / Nd
            End Get
        End Property
    End Class

    Partial Public Class WallSolver
        ''' <summary>
        ''' The stage water modes (WaterData.Mode) the flow solvers branch on. The finite element
        ''' flow mode is the code the twin solvers (RT walls, two walls) test before they run the
        ''' FEM flow iterations.
        ''' </summary>
        Public Class FlowMode
            Public Shared ReadOnly Finite_Element_Method As Integer = BinaryResources.GetInt(18)
        End Class
    End Class

End Module
