' Holds the settings for reducing part of a finite element model: reduced nodes and elements,
' interface nodes and a method code. renumberingRED builds a DOF permutation that puts the
' retained DOFs first and all others last. ReducedModelElastic keeps a constant reduced stiffness
' Krr and a committed force Fi. The force methods write a trial force to Fitemp, and update
' commits it.
Imports MathNet.Numerics.LinearAlgebra.Double

Public Class ModelOrderRedution
    Public ReducedNodes As List(Of Integer)
    Public interfaceNodes As List(Of Integer)
    Public ReducedElements As List(Of Integer)
    Public enabled As Boolean = False

    ''' <summary>
    ''' Compared against the three method constants below.
    ''' </summary>
    Public reductionMethod As Integer
    Public Const reductionmethod_staticCondensation As Integer = 0
    Public Const reductionmethod_DynamicNewmarkSbstructure As Integer = 1
    Public Const reductionmethod_inelasticANN As Integer = 2

    'elastic reduction
    Public ElasticMOR As ReducedModelElastic

    'Dyamnic reduction
    Private binaryList() As Boolean
    Private MappingScheme() As Integer
    Private MappingSchemeInv() As Integer

    Public Sub New()
        ReducedNodes = New List(Of Integer)
        ReducedElements = New List(Of Integer)
        interfaceNodes = New List(Of Integer)
    End Sub
    Public Sub AssemblereducedModel_StaticElastic(ByRef FEM As FemSolver)

    End Sub
    Public Sub renumberingRED(ByRef FEM As FemSolver)
        Dim ii As Integer
        Dim jj As Integer
        Dim k As Integer
        'finding interface dofs
        Dim interfaceDofs(FEM.NDofs - 1) As Boolean
        For i = 0 To interfaceNodes.Count - 1
            For j = 0 To FEM.Nodes(interfaceNodes(i)).numDof - 1
                interfaceDofs(FEM.Nodes(interfaceNodes(i)).initialDof - 1 + j) = True
            Next
        Next
        'renumbering
        ReDim binaryList(FEM.NDofs - 1)
        ReDim MappingScheme(FEM.NDofs - 1)
        ReDim MappingSchemeInv(FEM.NDofs - 1)
        ' binaryList first takes the restraint flags of restrained nodes. The next loop then marks
        ' every non-interface DOF True. False is left only on interface DOFs that are not
        ' restrained.
        For i = 0 To FEM.RestrainedNodes.Count - 1
            For j = 0 To FEM.Nodes(FEM.RestrainedNodes(i)).numDof - 1
                binaryList(FEM.Nodes(FEM.RestrainedNodes(i)).initialDof - 1 + j) = FEM.Nodes(FEM.RestrainedNodes(i)).Restrains(j)
            Next
        Next
        For i = 0 To FEM.NDofs - 1
            If Not interfaceDofs(i) Then
                binaryList(i) = True
            End If
        Next
        ' ii counts the DOFs that will go to the end of the numbering.
        For i = 0 To binaryList.Count - 1
            If binaryList(i) Then
                ii = ii + 1
            End If
        Next
        jj = 0
        k = 0
        ' False DOFs get new indices from 0 upward, and True DOFs get indices from NDofs-ii
        ' upward, each group keeping its original order. For example, NDofs=5 with flags F,T,F,T,T
        ' gives ii=3 and maps 0→0, 1→2, 2→1, 3→3, 4→4. MappingSchemeInv holds the reverse map.
        For i = 0 To FEM.NDofs - 1
            If binaryList(i) = False Then
                MappingScheme(i) = jj
                MappingSchemeInv(jj) = i
                jj = jj + 1
            Else
                MappingScheme(i) = k + FEM.NDofs - ii
                MappingSchemeInv(k + FEM.NDofs - ii) = i
                k = k + 1
            End If
        Next
    End Sub
End Class
Public Class ReducedModelElastic
    Public nodesId() As Integer
    Public NodeDOFs() As Integer
    Public Kred As DenseMatrix
    Public isdynamic As Boolean = False
    Public dt As Double
    Public Krr As DenseMatrix
    Public MCu_ii(,) As Double
    Public MCu_ir(,) As Double
    Public MCa_ii(,) As Double
    Public MCa_ir(,) As Double
    Public MCu_rr(,) As Double
    Public ai() As Double
    Public ui() As Double
    Public xi() As Double
    Public ar() As Double
    Public ur() As Double
    Public xr() As Double
    Public Fi As DenseMatrix
    Public Fitemp As DenseMatrix = New DenseMatrix(6, 1)
    ''' <summary>
    ''' Keeps the Krr reference and sizes both force vectors to ii by 1.
    ''' </summary>
    Public Sub SetUpStatic(ByRef ii As Integer, ByRef Krr As DenseMatrix)
        Me.Krr = Krr
        Fi = New DenseMatrix(ii, 1)
        Fitemp = New DenseMatrix(ii, 1)

    End Sub
    ''' <summary>
    ''' The force is the committed Fi plus Krr*du, so du is measured from the last update. Klocal
    ''' receives the Krr reference itself, while Fin gets a clone of the trial force.
    ''' </summary>
    Public Sub calculateStiffnessForce(ByRef du As DenseMatrix, ByRef Klocal As DenseMatrix, ByRef Fin As DenseMatrix)
        Klocal = Krr
        Fitemp = Fi.Add(Krr.Multiply(du))
        Fin = Fitemp.Clone
    End Sub
    Public Sub calculateStiffness(ByRef Klocal As DenseMatrix)
        Klocal = Krr
    End Sub
    Public Sub calculateforce(ByRef du As DenseMatrix, ByRef Fin As DenseMatrix)
        Fitemp = Fi.Add(Krr.Multiply(du))
        Fin = Fitemp.Clone
    End Sub
    ''' <summary>
    ''' Makes the last trial force the base for the next force calculation.
    ''' </summary>
    Public Sub update()
        Fi = Fitemp.Clone
    End Sub
End Class
