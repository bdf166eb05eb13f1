Imports MathNet.Numerics.LinearAlgebra.Double

''' <summary>
''' Base of the finite elements (DispBeam2Dex, DispBeam3D, UniaxialSpring6Dofs3D). Element vectors
''' hold NumDofs entries per node, nodes in the order of nodesId. An element without mass, damping
''' or distributed load answers zero.
''' </summary>
Public Class Element
    Public nodesId() As Integer
    Public NumDofs As Integer
    Public NumNodes As Integer
    Public elementType As Integer
    Public hasDistributedLoad As Boolean = False
    ''' <summary>
    ''' In Visual Basic the bound 1 gives two entries, indices 0 and 1, in both load arrays. The
    ''' base class never reads or writes them.
    ''' </summary>
    Public leftLoad(1) As Double
    Public Rightload(1) As Double

    ''' <summary>
    ''' The base body leaves du, Klocal and Fin untouched, so an element that does not override it
    ''' hands the caller's matrices back unchanged. The same holds for the other empty overridable
    ''' subs.
    ''' </summary>
    Public Overridable Sub calculateStiffnessForce(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
    End Sub
    Public Overridable Sub calculateStiffnessForceElastic(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
    End Sub
    Public Overridable Sub calculateStiffnessElastic(ByRef Klocal As DenseMatrix)
    End Sub
    Public Overridable Sub calculateForce(ByRef du As DenseMatrix, ByRef Fin As DenseMatrix)
    End Sub
    Public Overridable Sub update()
    End Sub
    Public Overridable Function returnForceContributiontoDOF(ByVal nodeid As Integer, ByVal dofid As Integer) As Double
        Return 0
    End Function
    Public Overridable Sub changeStiffness(ByVal StiffnessValue As Double)
    End Sub
    Public Overridable Sub getStress(ByVal outputfile As Object, ByVal i As Object)
    End Sub
    Public Overridable Sub getStressStrainState(ByVal outputfile As Object, ByVal i As Object)
    End Sub
    Public Overridable Sub overwriteStressStrainState(ByRef sr As System.IO.StreamReader)
    End Sub
    Public Overridable Sub clearDistributedLoad()
    End Sub
    ''' <summary>
    ''' A new zero column is built on each call, sized from NumDofs and NumNodes, so 3 dofs on 2
    ''' nodes give 6 rows. The return type is Object, so callers must cast it back to a matrix.
    ''' </summary>
    Public Overridable Function getDistributedLoad() As Object
        Return New DenseMatrix(NumDofs * NumNodes, 1)
    End Function
    Public Overridable Sub addDistributedLoad(ByVal p1 As Double, ByVal p2 As Double)
    End Sub
    Public Overridable Sub addexternalDistributedLoad(ByVal p1 As Double, ByVal p2 As Double)
    End Sub
    ''' <summary>
    ''' Any index pair gets 0 here, and i and j are not checked against the element size.
    ''' </summary>
    Public Overridable Function getMassMatrix(ByVal i As Integer, ByVal j As Integer) As Double
        Return 0
    End Function
    Public Overridable Function getDampingMatrix(ByVal i As Integer, ByVal j As Integer) As Double
        Return 0
    End Function
End Class
