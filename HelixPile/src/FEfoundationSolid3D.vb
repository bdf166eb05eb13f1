''' <summary>
''' Declares a class with no members, so it holds no state and defines no behaviour.
''' </summary>
Public Class FEfoundationSolid3D
End Class
