Module MOD_PYred
    ''' <summary>
    ''' Group interaction factors of one pile, one value per stage: Pred(stage) multiplies the pile's
    ''' P-y (or axial) response. IsYreduction says the axial factor divides the displacement instead
    ''' of multiplying the force.
    ''' </summary>
    Public Class PYred
        Public Pred As New List(Of Double)
        Public IsYreduction As Boolean
    End Class
End Module
