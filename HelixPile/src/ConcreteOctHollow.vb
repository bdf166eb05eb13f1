''' <summary>
''' Declares no base class and holds only an empty constructor.
''' </summary>
Public Class ConcreteOctHollow
    Sub New()
    End Sub
End Class
