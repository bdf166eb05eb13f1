Public Class Lsection
    Public LowerBound As Single 'Length Unit
    Public UpperBound As Single
    Public Increment As Single 'length of the section
    Public NonHelicalIndex As Integer
    Public IsTampered As Boolean
    Public PreviousSection As Integer 'Section inde (in the array) of the leader of the tamper 
    ' the start, end and length of the section under the names its callers use (as in New(li, lf, dl, secindex))
    Public Property Li As Single
        Get
            Return LowerBound
        End Get
        Set(value As Single)
            LowerBound = value
        End Set
    End Property
    Public Property Lf As Single
        Get
            Return UpperBound
        End Get
        Set(value As Single)
            UpperBound = value
        End Set
    End Property
    Public Property dL As Single
        Get
            Return Increment
        End Get
        Set(value As Single)
            Increment = value
        End Set
    End Property
    ' the arc length along the pile to the section's far end, from which a taper is measured back
    Public ReadOnly Property ArcLength As Single
        Get
            Return UpperBound
        End Get
    End Property
    Sub New(Optional ByVal h = 3, Optional ByVal SecIndex = 0)
        LowerBound = NumericConstants.GetFloat(20)
        UpperBound = h
        Increment = h
        NonHelicalIndex = SecIndex
    End Sub
    Sub New(ByRef li As Double, ByRef lf As Double, ByRef dl As Double, ByRef secindex As Double)
        Me.LowerBound = li
        Me.UpperBound = lf
        Me.Increment = dl
        Me.NonHelicalIndex = secindex
    End Sub
    Public Function clone()
        Return New Lsection(0, 0) With {.LowerBound = LowerBound, .UpperBound = UpperBound, .Increment = Increment, .NonHelicalIndex = NonHelicalIndex, .PreviousSection = PreviousSection, .IsTampered = IsTampered}
    End Function
    Public Function isWithIn(ByVal x)
        If Math.Round(x, NumericConstants.GetInt(17)) >= Math.Round(LowerBound, NumericConstants.GetInt(17)) And Math.Round(x, NumericConstants.GetInt(17)) <= Math.Round(UpperBound, NumericConstants.GetInt(17)) Then
            Return True
        Else
            Return False
        End If
    End Function
End Class
