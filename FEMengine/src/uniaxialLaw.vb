''' <summary>
''' Base for uniaxial laws: getF and getK take an increment, and update commits it. Here the force
''' is zero, and getK falls back to getKel.
''' </summary>
Public Class uniaxialLaw
    Public MATid As Integer
    Public Sub New()
    End Sub
    Public Overridable Function copyMe()
        Return New uniaxialLaw With {.MATid = MATid}
    End Function
    Public Overridable Function getF(ByRef du As Double) As Double
        Return 0
    End Function
    Public Overridable Function getKel() As Double
        Return 0
    End Function
    Public Overridable Function getK(ByRef du As Double) As Double
        Return getKel()
    End Function
    Public Overridable Sub update()
    End Sub
End Class
