''' <summary>
''' Represents one section fiber: a point at (Yloc, Zloc) with area A. Its stress, elastic
''' stiffness, tangent stiffness and update calls all pass straight through to its own uniaxialLaw.
''' FiberPatch holds only a law and has no behavior here.
''' </summary>
Public Class Fiber
    Public Yloc As Double
    Public Zloc As Double
    Public A As Double
    Public uniaxialLaw As uniaxialLaw
    Public Sub New(ByRef yloc As Double, ByRef zloc As Double, ByRef A As Double, ByRef uniaxiallaw As uniaxialLaw)
        Me.Yloc = yloc
        Me.Zloc = zloc
        Me.A = A
        Me.uniaxialLaw = uniaxiallaw
    End Sub
    ''' <summary>
    ''' Passes the law through copyMe rather than handing the clone this fiber's own law reference.
    ''' </summary>
    Public Function CloneMe() As Fiber
        Return New Fiber(Yloc, Zloc, A, CType(uniaxialLaw.copyMe, uniaxialLaw))
    End Function
    Public Function getStress(ByRef de As Double) As Double
        Return uniaxialLaw.getF(de)
    End Function
    Public Function getKelastic() As Double
        Return uniaxialLaw.getKel()
    End Function
    Public Function getKtangent(ByRef de As Double) As Double
        Return uniaxialLaw.getK(de)
    End Function
    Public Sub update()
        uniaxialLaw.update()
    End Sub
End Class
Public Class FiberPatch
    Public uniaxialLaw As uniaxialLaw
    Public Sub New()
    End Sub
End Class
