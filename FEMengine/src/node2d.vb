''' <summary>
''' A node: its id, coordinates (z is 0 in 2D), number of dofs, first global dof (1-based) and
''' which of its dofs are restrained.
''' </summary>
Public Class node2d
    Public nodeId As Integer
    Public x As Double
    Public y As Double
    Public z As Double
    Public numDof As Integer
    Public initialDof As Integer
    Public Restrains() As Boolean
End Class
