Partial Module FootingModule
    Partial Public Class Footing
        ' The footing shape codes, which only the left-out copy MOD_Footings.Footing held (lines as there).
        Public Const Shape_Rect As Integer = 0
        Public Const Shape_CIRC As Integer = 1
        Public Const Shape_TRIANGLE As Integer = 2
        Public Const Shape_HEX As Integer = 3
        Public Const Shape_OCT As Integer = 4
        Public Const Shape_USER As Integer = 5
    End Class
End Module
