Module JointResults

    'THIS RESULT CONTAINS THE LOAD PER SINGOLO METRO
    Public Class Joint
        Public Name As String
        Public X As Double
        Public Y As Double
        Public Z As Double
        Public RES As List(Of JointResult) = New List(Of JointResult)

        Public Shared Function ReturnFromNameMatch(ByRef RR As List(Of Joint), ByRef CaseName As String) As Joint
            If RR Is Nothing Then Return Nothing
            If RR.Count = 0 Then Return Nothing

            For Each R In RR
                If R.Name = CaseName Then Return R
            Next
            Return Nothing
        End Function
    End Class

    'THIS CLAS CONTAINS THE LOAD INFO FOR ONE CASE
    Public Class JointResult
        Public Label As String
        Public IsActive As Boolean = True 'If FALSE, no load has been imposed in this case 
        Public FX As Double 'positive coherent with FS and Pressures
        Public FY As Double 'positive coherent with FS and Pressures
        Public FZ As Double 'positive coherent with FS and Pressures
        Public MX As Double
        Public MY As Double
        Public MZ As Double
        Public Category As String
        Public Notes As String
        Sub New()
        End Sub
        Public Function IsZERO() As Boolean
            If Math.Abs(Me.FX) + Math.Abs(Me.FY) + Math.Abs(Me.FZ) + Math.Abs(Me.MX) + Math.Abs(Me.MY) + Math.Abs(Me.MZ) = 0 Then
                Return True
            Else
                Return False
            End If
        End Function

    End Class

End Module
