' Builds a 2D frame model of nodes, beam elements and release springs, then solves it. The solve
' runs either in process by a linear stiffness method, or by writing CSV input for an outside
' solver and reading its results back. Callers add nodes first, then elements and fixities, then
' call solve, because elements and fixities look nodes up by id minus one. The isplastic flag
' decides both which element builder runs and which solve path is taken. Either path leaves
' per-fixed-DOF reactions for ReturnReactions and passes nodal displacements to every element.
Imports System.IO

Public Class FEManalysis
    ' Folders and program file of the outside plastic solver run by SolvePLastic, under UnitConversions.ColumnHeaderText and
    ' the program's folder. The code names them only by these names, so each value is its name: the input files are written to
    ' spr_FemWorkingPath ("-d"), the results read back from spr_FemSolvingPath ("-o"), the solver runs in spr_FemAnalysisExe.
    Private Const spr_FemWorkingPath As String = "\FemWorkingPath"
    Private Const spr_FemSolvingPath As String = "\FemSolvingPath"
    Private Const spr_FemAnalysisExe As String = "\FemAnalysisExe"
    Private Const FEMSolver_exe2D As String = "\FEMSolver_exe2D.exe"
    ''' <summary>
    ''' Must be set before any element is added: AddNewElements reads it to pick the builder, and
    ''' solve reads it again to pick the solve path.
    ''' </summary>
    Public isplastic As Boolean = False ' or True if Full Plastic
    ''' <summary>
    ''' Node ids are expected to equal list position plus one, since FixNode and the plastic builder
    ''' index this list with id minus 1.
    ''' </summary>
    Public nodelist As New List(Of FemNode)
    ''' <summary>
    ''' Holds Beam2D and Beam2DRi objects and is late bound, so every entry must answer K, P,
    ''' record, RecordElement, recordStage and displacement as the solvers call them.
    ''' </summary>
    Public elementlist As New List(Of Object)
    ''' <summary>
    ''' Springs come only from AddNewElementsPLastic and are written out only by SolvePLastic;
    ''' SolveElastic does not assemble them.
    ''' </summary>
    Public springlist As New List(Of springRelease2D)
    ''' <summary>
    ''' Global stiffness sized 3n by 3n with index 0 unused; node k (1-based) owns rows 3(k-1)+1 to
    ''' 3(k-1)+3 for Ux, Uy and Rz.
    ''' </summary>
    Private Ke As Single(,)
    Private Pe As Single(,)
    ''' <summary>
    ''' One value per fixed DOF, 1-based, ordered node by node and Ux, Uy, Rz within a node,
    ''' matching the fixed pass of renumberDefinition.
    ''' </summary>
    Private reactions As Single(,)
    Public Sub AddNewNode(x As Object, y As Object, id As Object)
        Dim newnode As New FemNode
        newnode.x = x : newnode.y = y : newnode.id = id
        nodelist.Add(newnode)
    End Sub
    Public Sub AddNewElements(id As Object, nodei As Object, nodej As Object, A As Object, E As Object, I As Object, ReleaseI As Object, ReleaseJ As Object, Optional plasticRelease As Object = False)
        If isplastic Then AddNewElementsPLastic(id, nodei, nodej, A, E, I, ReleaseI, ReleaseJ, plasticRelease) : Exit Sub
        If Not (ReleaseI And ReleaseJ) Then
            If ReleaseI Then
                Dim newelement As New Beam2DRi
                newelement.inputProperties(nodelist, nodei, nodej, E, I, A, 0)
                elementlist.Add(newelement)
            ElseIf Not ReleaseJ Then
                Dim newelement As New Beam2D
                newelement.inputProperties(nodelist, nodei, nodej, E, I, A, -1)
                elementlist.Add(newelement)
            End If
        End If
    End Sub
    Public Sub AddNewElementsPLastic(id As Object, nodei As Object, nodej As Object, A As Object, E As Object, I As Object, ReleaseI As Object, ReleaseJ As Object, plasticrelease As Object)
        If Not (ReleaseI And ReleaseJ) Then
            If ReleaseI Then
                Dim newnode As New FemNode
                newnode.x = nodelist(nodei - 1).x : newnode.y = nodelist(nodei - 1).y : newnode.id = nodelist.Count + 1
                nodelist.Add(newnode)
                Dim newelement As New Beam2D
                newelement.inputProperties(nodelist, nodei, nodej, E, I, A, newnode.id)

                elementlist.Add(newelement)
                Dim newspring As New springRelease2D
                newspring.inputProperties(nodelist, nodei, newnode.id, NumericConstants.GetInt(21) * (4 * E * I), plasticrelease) ' Rigid Link
                springlist.Add(newspring)
            ElseIf Not ReleaseJ Then
                Dim newelement As New Beam2D
                newelement.inputProperties(nodelist, nodei, nodej, E, I, A, -1)
                elementlist.Add(newelement)
            End If
        End If
    End Sub
    ''' <summary>
    ''' id is the 1-based position; fixities must be set before solve because both solve paths read
    ''' fixedUx, fixedUy and fixedRz.
    ''' </summary>
    Public Sub FixNode(id As Object, fixUx As Object, FixUy As Object, fixRz As Object)
        nodelist(id - 1).fix(fixUx, FixUy, fixRz)
    End Sub
    Public Function ReturnReactions()
        Return reactions
    End Function
    ''' <summary>
    ''' In plastic mode this returns SolvePLastic's Boolean, which is False when the outside solver
    ''' ends with any exit code other than -1; the elastic path always returns True.
    ''' </summary>
    Public Function solve()
        If isplastic = True Then Return SolvePLastic()
        SolveElastic()
        Return True
    End Function
    Public Sub SolveElastic()
        Dim matriz2 As Single(,)
        Dim matrizcalt2 As Single(,)
        ' ReDim without Preserve zeroes both arrays, so each solve assembles from scratch before
        ' the elements write into them.
        ReDim Ke(nodelist.Count * 3, nodelist.Count * 3)
        ReDim Pe(nodelist.Count * 3, 1)
        For i = 1 To elementlist.Count
            elementlist(i - 1).K(Ke)
            elementlist(i - 1).P(Pe)
        Next
        Dim Renumbering(nodelist.Count * 3) As Integer
        Dim NumFixed As Integer, NumFree As Integer
        ' Free DOFs are numbered first, then fixed ones. Example with two nodes, node 1 fully
        ' fixed: Renumbering(1..3) = 4,5,6, Renumbering(4..6) = 1,2,3, NumFree = 3, NumFixed = 3.
        renumberDefinition(nodelist, Renumbering, NumFixed, NumFree)

        '
        '   Now a new system of equations extracting the fixed nodes from the system
        '
        Dim Kf As Single(,), Pf As Single(,)
        ReDim Kf(nodelist.Count * 3, nodelist.Count * 3), Pf(nodelist.Count * 3, 1)
        For i = 1 To nodelist.Count * 3
            For j = 1 To nodelist.Count * 3
                ' Kf is Ke with rows and columns permuted so free DOFs come first; Pf is permuted
                ' the same way.
                Kf(i, j) = Ke(Renumbering(i), Renumbering(j))
            Next
            Pf(i, 1) = Pe(Renumbering(i), 1)
        Next
        Dim matrizcal3 As Single(,)
        ' Rows above NumFree are fixed DOFs: matrizcal3 holds fixed-DOF loads, matrizcalt2 free
        ' loads, Kff the free-free block, and matriz2 the fixed rows against the free columns.
        matrizcal3 = MatrixOperations.MatrixRange(Pf, NumFree + 1, NumFree + NumFixed, 1, 1)
        matrizcalt2 = MatrixOperations.MatrixRange(Pf, 1, NumFree, 1, 1)
        Dim Kff As Single(,)
        Kff = MatrixOperations.MatrixRange(Kf, 1, NumFree, 1, NumFree)
        matriz2 = MatrixOperations.MatrixRange(Kf, NumFree + 1, NumFree + NumFixed, 1, NumFree)
        Dim displacements As Single(,)
        ' Cholesky needs Kff symmetric positive definite, so the fixities must stop every
        ' rigid-body motion of the frame.
        displacements = CholeskySolver.CholeskyDecomposition(Kff, matrizcalt2)
        Dim aux As Single(,)
        aux = MatrixOperations.multiplyMatrix(matriz2, displacements)
        ' Reactions are the fixed-free block times the free displacements minus the fixed-DOF
        ' loads; fixed displacements are zero, so the fixed-fixed block adds nothing.
        reactions = MatrixOperations.diffMatrix(aux, matrizcal3)

        ' Only entries for free DOFs are mapped back through Renumbering, so fixed DOFs keep a
        ' zero displacement.
        Dim nodalDisp(NumFree + NumFixed, 1) As Single
        For i = 1 To NumFree
            nodalDisp(Renumbering(i), 1) = displacements(i, 1)
        Next
        For i = 1 To elementlist.Count
            elementlist(i - 1).record(nodalDisp)
        Next

    End Sub
    Public Function SolvePLastic()

        ' Define folders
        Dim WorkDIr As String = UnitConversions.ColumnHeaderText & spr_FemWorkingPath
        Dim DDNameOut As String = UnitConversions.ColumnHeaderText & spr_FemSolvingPath
        Dim FemAnalysis_solver As String = UnitConversions.ColumnHeaderText & spr_FemAnalysisExe
        Dim DeepEXParentPath As String = UnitConversions.ProjectFolder & UnitConversions.WarningMessage

        If Not IO.Directory.Exists(WorkDIr) Then IO.Directory.CreateDirectory(WorkDIr)
        If Not IO.Directory.Exists(DDNameOut) Then IO.Directory.CreateDirectory(DDNameOut)

        ' Record definition File
        Dim DDName As String
        DDName = WorkDIr & "\Definition.csv"
        ' StreamWriter(path) replaces any existing file, so input left over from an earlier run is
        ' overwritten.
        Using sw As New StreamWriter(DDName)
            For i = 0 To nodelist.Count - 1
                ' Each node line holds id, x, y and the constant 3.
                sw.WriteLine(nodelist(i).id & "," & nodelist(i).x & "," & nodelist(i).y & "," & 3)
            Next
        End Using
        ' Record element Files
        DDName = WorkDIr & "\elements.csv"
        Using sw As New StreamWriter(DDName)
            For i = 0 To elementlist.Count - 1
                ' Elements and then springs share elements.csv, each object writing its own lines.
                elementlist(i).RecordElement(sw)
            Next
            For i = 0 To springlist.Count - 1
                Dim newspring = springlist(i)
                newspring.record(sw)

            Next
        End Using

        DDName = WorkDIr & "\fixations.csv"
        Using sw As New StreamWriter(DDName)
            For i = 0 To nodelist.Count - 1
                ' Only nodes with at least one fixed component get a line, with flags written as 1
                ' for fixed and 0 for free.
                If nodelist(i).fixedUx = True Or nodelist(i).fixedUy = True Or nodelist(i).fixedRz = True Then
                    sw.WriteLine(nodelist(i).id & "," & Convert.ToInt32(nodelist(i).fixedUx) & "," & Convert.ToInt32(nodelist(i).fixedUy) & "," & Convert.ToInt32(nodelist(i).fixedRz))
                End If
            Next
        End Using
        DDName = WorkDIr & "\loadpattern.csv"
        ' Opening and closing the writer leaves loadpattern.csv and loadingnode.csv empty.
        Using sw As New StreamWriter(DDName)
        End Using
        DDName = WorkDIr & "\loadingnode.csv"
        Using sw As New StreamWriter(DDName)
        End Using
        DDName = WorkDIr & "\controlParameters.def"
        Using sw As New StreamWriter(DDName)
            sw.WriteLine("Maximum Displacement" & NumericConstants.GetDouble(1642))
            sw.WriteLine("Maximum Loading Stages" & 0)
            sw.WriteLine("nodeId,LoadingStage")
        End Using

        DDName = WorkDIr & "\StageDefinition.csv"
        Using sw As New StreamWriter(DDName)
            ' The stage 0 line is written first; elements and then springs append their own stage
            ' lines after it.
            sw.WriteLine("Stage" & 0 & "," & NumericConstants.GetDouble(241) & ",withNode," & NumericConstants.GetDouble(241) & ",withLoad," & 1)
            For i = 0 To elementlist.Count - 1
                elementlist(i).recordStage(sw)
            Next
            For i = 0 To springlist.Count - 1
                springlist(i).recordstage(sw)
            Next

        End Using

        ' Run the analysis
        Dim numcpus As Integer = 4
        Dim pro As New System.Diagnostics.ProcessStartInfo()
        pro.FileName = DeepEXParentPath & FEMSolver_exe2D
        ' -d passes the input folder and -o the output folder; the solver is given four CPUs.
        pro.Arguments = "-d """ & WorkDIr & """ -o """ & DDNameOut & """ -a structure 3 0 -cpus " & numcpus
        pro.WorkingDirectory = FemAnalysis_solver
        pro.WindowStyle = ProcessWindowStyle.Hidden
        Dim Analysis As Process = Process.Start(pro)
        ' Blocks the calling thread until the solver process ends.
        Analysis.WaitForExit()

        ' Only exit code -1 lets the results be read; any other returns False, and reactions and
        ' element displacements keep their earlier values.
        If Not Analysis.ExitCode = -1 Then Return False

        ' Read Solution
        Dim Renumbering(nodelist.Count * 3) As Integer
        Dim NumFixed As Integer, NumFree As Integer
        renumberDefinition(nodelist, Renumbering, NumFixed, NumFree)

        ' Sized to NumFixed with index 0 unused; count walks 1..NumFixed in renumberDefinition's
        ' fixed order, so the layout matches the elastic path.
        ReDim reactions(NumFixed, 1)
        Dim nmFile As String = DDNameOut & "\ReactionProfiles" & 0 & ".csv"
        Dim RP As New IO.StreamReader(nmFile)
        Dim count As Integer = 1
        Dim DisV As String()
        For i = 0 To nodelist.Count - 1
            ' One line per node in nodelist order, split on commas or spaces with empty pieces
            ' dropped; fields 1 to 3 are stored as the Ux, Uy and Rz reactions, but only for fixed
            ' components.
            Dim source As String = RP.ReadLine
            Dim splitter1 = New String() {",", " "}
            DisV = source.Split(splitter1, StringSplitOptions.RemoveEmptyEntries)
            If nodelist(i).fixedUx Then
                reactions(count, 1) = DisV(1) : count += 1
            End If
            If nodelist(i).fixedUy Then
                reactions(count, 1) = DisV(2) : count += 1
            End If
            If nodelist(i).fixedRz Then
                reactions(count, 1) = DisV(3) : count += 1
            End If
        Next
        RP.Close()


        Dim dispfile As String
        dispfile = DDNameOut & "\ImprovedStageDisplacements" & 0 & ".csv"
        Dim totalDisp(nodelist.Count * 3, 1) As Single
        Dim fs As New IO.StreamReader(dispfile)
        For i = 0 To nodelist.Count - 1
            Dim source As String = fs.ReadLine
            Dim splitter1 = New String() {",", " "}
            DisV = source.Split(splitter1, StringSplitOptions.RemoveEmptyEntries)
            ' Node i (0-based) fills 3i+1 to 3i+3, the same DOF layout as Ke; for example node 0
            ' fills 1, 2 and 3.
            totalDisp(3 * i + 1, 1) = DisV(0)
            totalDisp(3 * i + 2, 1) = DisV(1)
            totalDisp(3 * i + 3, 1) = DisV(2)
        Next
        fs.Close()
        For i = 1 To elementlist.Count
            ' Plastic results reach elements through displacement, while SolveElastic uses record.
            elementlist(i - 1).displacement(totalDisp)
        Next
        Return True
    End Function


    ' Renumber the matrix
    Public Sub renumberDefinition(ByRef nodelist, ByRef ReNumbering, ByRef NumFixed, ByRef NumFree)
        ' Fills ReNumbering(1..3n) with global DOF numbers, so the caller must size it to at least
        ' 3n+1. Each pass walks the nodes in order and Ux, Uy, Rz within a node; the parameters
        ' are untyped and late bound.
        Dim contador As Integer
        contador = 1
        For i = 1 To nodelist.count
            If Not nodelist(i - 1).fixedUx Then
                ReNumbering(contador) = (i - 1) * 3 + 1
                contador = contador + 1
            End If
            If Not nodelist(i - 1).fixedUy Then
                ReNumbering(contador) = (i - 1) * 3 + 2
                contador = contador + 1
            End If
            If Not nodelist(i - 1).fixedRz Then
                ReNumbering(contador) = (i - 1) * 3 + 3
                contador = contador + 1
            End If
        Next
        ' The second pass continues numbering from NumFree+1, placing every fixed DOF after all
        ' free ones.
        NumFree = contador - 1
        For i = 1 To nodelist.count
            If nodelist(i - 1).fixedUx Then
                ReNumbering(contador) = (i - 1) * 3 + 1
                contador = contador + 1
            End If
            If nodelist(i - 1).fixedUy Then
                ReNumbering(contador) = (i - 1) * 3 + 2
                contador = contador + 1
            End If
            If nodelist(i - 1).fixedRz Then
                ReNumbering(contador) = (i - 1) * 3 + 3
                contador = contador + 1
            End If
        Next
        ' NumFixed plus NumFree always equals three times the node count.
        NumFixed = contador - 1 - NumFree
        ' Matrix has been renumbered
    End Sub
    Public Sub exportStiffnessMatrix(url, ByRef K)
        ' Uses file number 1, so no other file may be open under that number during the call.
        FileOpen(1, url & "\stiffnessMatrix.csv", OpenMode.Output)
        For i = 1 To UBound(K, 1)
            Dim s = ""
            For j = 1 To UBound(K, 2)
                ' Index 0 is skipped, and each line starts with a comma because every value is
                ' prefixed with one.
                s = s & "," & K(i, j)
            Next
            PrintLine(1, s)
        Next
        FileClose(1)
    End Sub

End Class
