' True when the other node lies within 0.4 of this one in both x and y; z is ignored.
Partial Public Class sNodeCl

    Friend Function tautizontai(ByVal other As sNodeCl) As Boolean
        If Math.Abs(Me.x - other.x) < CDbl(0.4) And Math.Abs(Me.y - other.y) < CDbl(0.4) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
