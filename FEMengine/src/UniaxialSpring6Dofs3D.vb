' Models a two-node link in which each of six directions is carried by its own one-dimensional
' law, with no coupling between directions. For direction k the relative displacement du(k) -
' du(k+6) goes to UniaxialLaws(k). That law's tangent fills the block at rows and columns k and
' k+6 of the 12x12 stiffness, and its force fills row k of the internal force. update forwards to
' every law, so stiffness and force are evaluated before it is called.
Imports MathNet.Numerics.LinearAlgebra.Double
Public Class UniaxialSpring6Dofs3D
    Inherits Element
    ''' <summary>
    ''' Law k links degree of freedom k of the first node with degree of freedom k of the second.
    ''' Every method indexes 0 to 5, so six entries must be present.
    ''' </summary>
    Public UniaxialLaws(5) As UniaxialLaw
    ''' <summary>
    ''' Shared scratch force vector. Only rows 0 to 5 are ever written, so rows 6 to 11 keep the
    ''' zero they were created with.
    ''' </summary>
    Public Fitemp As New DenseMatrix(12, 1)
    Public T As New DenseMatrix(12, 12)

    ''' <summary>
    ''' The law array is stored by reference, not copied, so the element and the caller act on the
    ''' same law objects.
    ''' </summary>
    Sub New(ByRef nodei As node2d, ByRef nodej As node2d, ByRef uniaxLaws As uniaxialLaw())
        ReDim nodesId(1)
        NumDofs = 6
        NumNodes = 2
        UniaxialLaws = uniaxLaws
        nodesId(0) = nodei.nodeId
        nodesId(1) = nodej.nodeId
    End Sub

    Public Overrides Sub calculateStiffnessForce(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
        Dim dof As Integer

        ' Each direction writes the spring pattern [k -k; -k k]. For example, a tangent of 100 for
        ' direction 0 gives +100 at (0,0) and (6,6) and -100 at (0,6) and (6,0). Only these 24
        ' entries are written and all others keep what the caller passed in, so Klocal should
        ' arrive zeroed.
        Klocal(0, 0) = UniaxialLaws(0).getK(du(0, 0) - du(6, 0))
        Klocal(0, 6) = -UniaxialLaws(0).getK(du(0, 0) - du(6, 0))
        Klocal(6, 0) = -UniaxialLaws(0).getK(du(0, 0) - du(6, 0))
        Klocal(6, 6) = UniaxialLaws(0).getK(du(0, 0) - du(6, 0))

        Klocal(1, 1) = UniaxialLaws(1).getK(du(1, 0) - du(7, 0))
        Klocal(1, 7) = -UniaxialLaws(1).getK(du(1, 0) - du(7, 0))
        Klocal(7, 1) = -UniaxialLaws(1).getK(du(1, 0) - du(7, 0))
        Klocal(7, 7) = UniaxialLaws(1).getK(du(1, 0) - du(7, 0))

        Klocal(2, 2) = UniaxialLaws(2).getK(du(2, 0) - du(8, 0))
        Klocal(2, 8) = -UniaxialLaws(2).getK(du(2, 0) - du(8, 0))
        Klocal(8, 2) = -UniaxialLaws(2).getK(du(2, 0) - du(8, 0))
        Klocal(8, 8) = UniaxialLaws(2).getK(du(2, 0) - du(8, 0))

        Klocal(3, 3) = UniaxialLaws(3).getK(du(3, 0) - du(9, 0))
        Klocal(3, 9) = -UniaxialLaws(3).getK(du(3, 0) - du(9, 0))
        Klocal(9, 3) = -UniaxialLaws(3).getK(du(3, 0) - du(9, 0))
        Klocal(9, 9) = UniaxialLaws(3).getK(du(3, 0) - du(9, 0))

        Klocal(4, 4) = UniaxialLaws(4).getK(du(4, 0) - du(10, 0))
        Klocal(4, 10) = -UniaxialLaws(4).getK(du(4, 0) - du(10, 0))
        Klocal(10, 4) = -UniaxialLaws(4).getK(du(4, 0) - du(10, 0))
        Klocal(10, 10) = UniaxialLaws(4).getK(du(4, 0) - du(10, 0))

        Klocal(5, 5) = UniaxialLaws(5).getK(du(5, 0) - du(11, 0))
        Klocal(5, 11) = -UniaxialLaws(5).getK(du(5, 0) - du(11, 0))
        Klocal(11, 5) = -UniaxialLaws(5).getK(du(5, 0) - du(11, 0))
        Klocal(11, 11) = UniaxialLaws(5).getK(du(5, 0) - du(11, 0))
        ' Row k holds the law's force for the relative displacement of node i minus node j. For
        ' example, du(0)=0.03 and du(6)=0.01 give getF(0.02).
        For dof = 0 To 5
            Fitemp(dof, 0) = UniaxialLaws(dof).getF(du(dof, 0) - du(dof + 6, 0))
        Next
        ' The clone stops Fin from aliasing Fitemp, which the next call on this element
        ' overwrites.
        Fin = Fitemp.Clone

        Return
    End Sub

    ''' <summary>
    ''' Uses each law's elastic stiffness from getKel for the matrix, but the force still comes from
    ''' getF at the current relative displacement.
    ''' </summary>
    Public Overrides Sub calculateStiffnessForceElastic(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
        Dim dof As Integer

        Klocal(0, 0) = UniaxialLaws(0).getKel
        Klocal(0, 6) = -UniaxialLaws(0).getKel
        Klocal(6, 0) = -UniaxialLaws(0).getKel
        Klocal(6, 6) = UniaxialLaws(0).getKel

        Klocal(1, 1) = UniaxialLaws(1).getKel
        Klocal(1, 7) = -UniaxialLaws(1).getKel
        Klocal(7, 1) = -UniaxialLaws(1).getKel
        Klocal(7, 7) = UniaxialLaws(1).getKel

        Klocal(2, 2) = UniaxialLaws(2).getKel
        Klocal(2, 8) = -UniaxialLaws(2).getKel
        Klocal(8, 2) = -UniaxialLaws(2).getKel
        Klocal(8, 8) = UniaxialLaws(2).getKel

        Klocal(3, 3) = UniaxialLaws(3).getKel
        Klocal(3, 9) = -UniaxialLaws(3).getKel
        Klocal(9, 3) = -UniaxialLaws(3).getKel
        Klocal(9, 9) = UniaxialLaws(3).getKel

        Klocal(4, 4) = UniaxialLaws(4).getKel
        Klocal(4, 10) = -UniaxialLaws(4).getKel
        Klocal(10, 4) = -UniaxialLaws(4).getKel
        Klocal(10, 10) = UniaxialLaws(4).getKel

        Klocal(5, 5) = UniaxialLaws(5).getKel
        Klocal(5, 11) = -UniaxialLaws(5).getKel
        Klocal(11, 5) = -UniaxialLaws(5).getKel
        Klocal(11, 11) = UniaxialLaws(5).getKel

        For dof = 0 To 5
            Fitemp(dof, 0) = UniaxialLaws(dof).getF(du(dof, 0) - du(dof + 6, 0))
        Next
        Fin = Fitemp.Clone

        Return
    End Sub
    ''' <summary>
    ''' Writes the same 24 elastic entries as calculateStiffnessForceElastic and computes no force.
    ''' </summary>
    Public Overrides Sub calculateStiffnessElastic(ByRef Klocal As DenseMatrix)
        Klocal(0, 0) = UniaxialLaws(0).getKel
        Klocal(0, 6) = -UniaxialLaws(0).getKel
        Klocal(6, 0) = -UniaxialLaws(0).getKel
        Klocal(6, 6) = UniaxialLaws(0).getKel

        Klocal(1, 1) = UniaxialLaws(1).getKel
        Klocal(1, 7) = -UniaxialLaws(1).getKel
        Klocal(7, 1) = -UniaxialLaws(1).getKel
        Klocal(7, 7) = UniaxialLaws(1).getKel

        Klocal(2, 2) = UniaxialLaws(2).getKel
        Klocal(2, 8) = -UniaxialLaws(2).getKel
        Klocal(8, 2) = -UniaxialLaws(2).getKel
        Klocal(8, 8) = UniaxialLaws(2).getKel

        Klocal(3, 3) = UniaxialLaws(3).getKel
        Klocal(3, 9) = -UniaxialLaws(3).getKel
        Klocal(9, 3) = -UniaxialLaws(3).getKel
        Klocal(9, 9) = UniaxialLaws(3).getKel

        Klocal(4, 4) = UniaxialLaws(4).getKel
        Klocal(4, 10) = -UniaxialLaws(4).getKel
        Klocal(10, 4) = -UniaxialLaws(4).getKel
        Klocal(10, 10) = UniaxialLaws(4).getKel

        Klocal(5, 5) = UniaxialLaws(5).getKel
        Klocal(5, 11) = -UniaxialLaws(5).getKel
        Klocal(11, 5) = -UniaxialLaws(5).getKel
        Klocal(11, 11) = UniaxialLaws(5).getKel
    End Sub
    ''' <summary>
    ''' Fills Fitemp the same way as the stiffness routines, without touching any stiffness.
    ''' </summary>
    Public Overrides Sub calculateForce(ByRef du As DenseMatrix, ByRef Fin As DenseMatrix)
        Dim T As New DenseMatrix(12, 12)
        Dim dof As Integer
        For dof = 0 To 5
            Fitemp(dof, 0) = UniaxialLaws(dof).getF(du(dof, 0) - du(dof + 6, 0))
        Next
        Fin = Fitemp.Clone
        Return
    End Sub


    ''' <summary>
    ''' Calls update on each of the six laws in index order.
    ''' </summary>
    Public Overrides Sub update()
        Dim dof As Integer

        For dof = 0 To 5
            UniaxialLaws(dof).update()
        Next

        Return
    End Sub
    ''' <summary>
    ''' Writes one line per element: i+1 as a one-based number, then the six law values from
    ''' getF(0), each preceded by a space.
    ''' </summary>
    Public Overrides Sub getStress(outputfile, i)

        Dim stress(5, 0) As Double
        Dim outputData As String
        Dim dof As Integer
        For dof = 0 To 5
            stress(dof, 0) = UniaxialLaws(dof).getF(0)
        Next
        outputData = ""
        For dof = 1 To 6
            outputData = outputData & " " & stress(dof - 1, 0)
        Next
        outputfile.WriteLine(i + 1 & " " & outputData)
        Return
    End Sub
    ''' <summary>
    ''' Writes nothing for this element.
    ''' </summary>
    Public Overrides Sub getStressStrainState(outputfile, i)
        Return
    End Sub

    ''' <summary>
    ''' Reads nothing from sr, so the stream position is left unchanged.
    ''' </summary>
    Public Overrides Sub overwriteStressStrainState(ByRef sr As System.IO.StreamReader)
        Return
    End Sub

End Class
