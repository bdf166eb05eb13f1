''' <summary>
''' The model a solver works on: its nodes by index, the indices of the restrained nodes, and the
''' number of dofs, which is the sum of the nodes' dofs.
''' </summary>
Public Class FemSolver
    Public Nodes As New List(Of node2d)
    Public RestrainedNodes As New List(Of Integer)
    Public ReadOnly Property NDofs As Integer
        Get
            Return Nodes.Sum(Function(n) n.numDof)
        End Get
    End Property
End Class
