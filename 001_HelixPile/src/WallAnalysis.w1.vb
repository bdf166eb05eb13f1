Partial Module WallAnalysis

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
