' Stand-in for the API libraries of the structural-analysis host programs (SAP2000v1 and ETABSv1).
' It is NOT the real host nor its API: no host program runs on these machines, so this plain
' stand-in gives the load import (LoadImportData.vb, MOD_ExternalLoadImporter.vb) the members it
' calls. The same file is compiled twice: stubs/SAP2000v1 puts it in namespace SAP2000v1 and
' stubs/ETABSv1 in namespace ETABSv1 (by each project's root namespace).
'
' What it does: SapModel.File.OpenFile(path) reads a plain text model file of the format below and
' gives back its joints, load cases, combinations and joint reactions. Reactions of a combination
' are the factored sum of its cases' reactions. Results.JointReact and the "Joint Reactions"
' database table give the reactions of the cases and combinations selected for output.
' What it does not do: it runs no analysis (Analyze.RunAnalysis only checks a model is open; the
' reactions come from the file), converts no units (present units are the file's units), and
' File.Save writes the model back in the same plain format.
'
' Model file format (one record a line; fields split on tabs where the line has one, else on
' blanks; blank lines and lines starting with # are skipped):
'   UNITS   <eUnits name, e.g. kN_m_C>
'   JOINT   <name> <x> <y> <z>
'   CASE    <name>
'   COMBO   <name> <case> <factor> [<case> <factor> ...]
'   REACTION <joint> <case> <F1> <F2> <F3> <M1> <M2> <M3>
'   TABLE   <key>            then: FIELDS <field> ... ; ROW <value> ... (one ROW a record) ; END
' A TABLE section gives a database table as it stands; the key "Joint Reactions" is built from
' the REACTION records unless the file gives a table of that key.

''' <summary>Units of a model: force, length and temperature.</summary>
Public Enum eUnits
    lb_in_F = 1
    lb_ft_F = 2
    kip_in_F = 3
    kip_ft_F = 4
    kN_mm_C = 5
    kN_m_C = 6
    N_mm_C = 9
    N_m_C = 10
    kN_cm_C = 13
    N_cm_C = 15
End Enum

''' <summary>Whether a result request names an object or an element.</summary>
Public Enum eItemTypeElm
    ObjectElm = 0
    Element = 1
    GroupElm = 2
    SelectionElm = 3
End Enum

''' <summary>Starts the host program (here: a new stand-in host).</summary>
Public Class cHelper
    ''' <summary>Attaches to a running host; none runs here.</summary>
    Public Overridable Function GetObject(ByVal typeName As String) As cOAPI
        Throw New InvalidOperationException("No running host instance: this is a stand-in.")
    End Function

    Public Overridable Function CreateObject(ByVal fullPath As String) As cOAPI
        Return New cOAPI()
    End Function

    Public Overridable Function CreateObjectProgID(ByVal typeName As String) As cOAPI
        Return New cOAPI()
    End Function
End Class

Public Class Helper
    Inherits cHelper
End Class

''' <summary>The host application.</summary>
Public Class cOAPI
    Private _model As cSapModel

    Public ReadOnly Property SapModel As cSapModel
        Get
            Return _model
        End Get
    End Property

    Public Function ApplicationStart(Optional ByVal Units As eUnits = eUnits.kip_in_F, Optional ByVal Visible As Boolean = True, Optional ByVal FileName As String = "") As Integer
        _model = New cSapModel()
        _model.InitializeNewModel(Units)
        If FileName <> "" Then Return _model.File.OpenFile(FileName)
        Return 0
    End Function

    ''' <summary>Closes the host; with FileSave the open model is written back.</summary>
    Public Function ApplicationExit(ByVal FileSave As Boolean) As Integer
        If _model Is Nothing Then Return 1
        If FileSave AndAlso _model.FilePath <> "" Then _model.File.Save()
        _model = Nothing
        Return 0
    End Function
End Class

''' <summary>The model: its data and the API parts that reach it.</summary>
Public Class cSapModel
    Friend FilePath As String = ""
    Friend Units As eUnits = eUnits.kip_in_F
    Friend ReadOnly Joints As New List(Of Joint)
    Friend ReadOnly Cases As New List(Of String)
    Friend ReadOnly Combos As New Dictionary(Of String, List(Of KeyValuePair(Of String, Double)))
    Friend ReadOnly Reactions As New List(Of Reaction)
    Friend ReadOnly Tables As New Dictionary(Of String, List(Of String()))(StringComparer.OrdinalIgnoreCase)
    Friend ReadOnly SelectedCases As New HashSet(Of String)
    Friend ReadOnly SelectedCombos As New HashSet(Of String)

    Friend Class Joint
        Public Name As String
        Public X, Y, Z As Double
    End Class

    Friend Class Reaction
        Public Joint As String
        Public LoadCase As String
        Public F(5) As Double
    End Class

    Public ReadOnly Property File As New cFile(Me)
    Public ReadOnly Property Analyze As New cAnalyze(Me)
    Public ReadOnly Property LoadCases As New cLoadCases(Me)
    Public ReadOnly Property RespCombo As New cCombo(Me)
    Public ReadOnly Property PointObj As New cPointObj(Me)
    Public ReadOnly Property Results As New cAnalysisResults(Me)
    Public ReadOnly Property DatabaseTables As New cDatabaseTables(Me)

    Public Function InitializeNewModel(Optional ByVal Units As eUnits = eUnits.kip_in_F) As Integer
        FilePath = ""
        Me.Units = Units
        Joints.Clear() : Cases.Clear() : Combos.Clear() : Reactions.Clear() : Tables.Clear()
        SelectedCases.Clear() : SelectedCombos.Clear()
        Return 0
    End Function

    Public Function GetPresentUnits() As eUnits
        Return Units
    End Function

    Public Function GetDatabaseUnits() As eUnits
        Return Units
    End Function

    ''' <summary>Reactions of a case, or the factored sum for a combination; Nothing if neither has any at the joint.</summary>
    Friend Function ReactionAt(ByVal jointName As String, ByVal caseOrCombo As String) As Double()
        If Combos.ContainsKey(caseOrCombo) Then
            Dim sum As Double() = Nothing
            For Each part In Combos(caseOrCombo)
                Dim r = ReactionAt(jointName, part.Key)
                If r Is Nothing Then Continue For
                If sum Is Nothing Then sum = New Double(5) {}
                For k = 0 To 5
                    sum(k) += part.Value * r(k)
                Next
            Next
            Return sum
        End If
        Dim found = Reactions.FirstOrDefault(Function(r) r.Joint = jointName AndAlso r.LoadCase = caseOrCombo)
        If found Is Nothing Then Return Nothing
        Return CType(found.F.Clone(), Double())
    End Function

    ''' <summary>Selected cases first, then selected combinations, in model order.</summary>
    Friend Function SelectedOutput() As List(Of String)
        Dim names = Cases.Where(Function(c) SelectedCases.Contains(c)).ToList()
        names.AddRange(Combos.Keys.Where(Function(c) SelectedCombos.Contains(c)))
        Return names
    End Function

    Friend Function Read(ByVal path As String) As Integer
        If Not IO.File.Exists(path) Then Return 1
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Dim table As List(Of String()) = Nothing
        For Each raw In IO.File.ReadAllLines(path)
            Dim line = raw.Trim()
            If line = "" OrElse line.StartsWith("#") Then Continue For
            Dim f As String() = If(line.Contains(vbTab), line.Split(ControlChars.Tab).Select(Function(s) s.Trim()).ToArray(),
                                   line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
            Dim rest = f.Skip(1).ToArray()
            Select Case f(0).ToUpperInvariant()
                Case "UNITS" : Units = CType([Enum].Parse(GetType(eUnits), rest(0), True), eUnits)
                Case "JOINT" : Joints.Add(New Joint With {.Name = rest(0), .X = Double.Parse(rest(1), inv), .Y = Double.Parse(rest(2), inv), .Z = Double.Parse(rest(3), inv)})
                Case "CASE" : Cases.Add(rest(0))
                Case "COMBO"
                    Dim parts As New List(Of KeyValuePair(Of String, Double))
                    For k = 1 To rest.Length - 2 Step 2
                        parts.Add(New KeyValuePair(Of String, Double)(rest(k), Double.Parse(rest(k + 1), inv)))
                    Next
                    Combos(rest(0)) = parts
                Case "REACTION"
                    Dim r As New Reaction With {.Joint = rest(0), .LoadCase = rest(1)}
                    For k = 0 To 5
                        r.F(k) = Double.Parse(rest(k + 2), inv)
                    Next
                    Reactions.Add(r)
                Case "TABLE"
                    table = New List(Of String())
                    Tables(String.Join(" ", rest)) = table
                Case "FIELDS", "ROW" : table.Add(rest)
                Case "END" : table = Nothing
                Case Else : Return 2
            End Select
        Next
        FilePath = path
        Return 0
    End Function

    Friend Function Write(ByVal path As String) As Integer
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Dim lines As New List(Of String) From {"UNITS" & vbTab & Units.ToString()}
        For Each j In Joints
            lines.Add(String.Join(vbTab, "JOINT", j.Name, j.X.ToString("R", inv), j.Y.ToString("R", inv), j.Z.ToString("R", inv)))
        Next
        For Each c In Cases
            lines.Add("CASE" & vbTab & c)
        Next
        For Each c In Combos
            lines.Add(String.Join(vbTab, {"COMBO", c.Key}.Concat(c.Value.SelectMany(Function(p) {p.Key, p.Value.ToString("R", inv)}))))
        Next
        For Each r In Reactions
            lines.Add(String.Join(vbTab, {"REACTION", r.Joint, r.LoadCase}.Concat(r.F.Select(Function(v) v.ToString("R", inv)))))
        Next
        For Each t In Tables
            lines.Add("TABLE" & vbTab & t.Key)
            For k = 0 To t.Value.Count - 1
                lines.Add(If(k = 0, "FIELDS", "ROW") & vbTab & String.Join(vbTab, t.Value(k)))
            Next
            lines.Add("END")
        Next
        IO.File.WriteAllLines(path, lines)
        FilePath = path
        Return 0
    End Function
End Class

Public Class cFile
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
    End Sub

    Public Function OpenFile(ByVal FileName As String) As Integer
        _m.InitializeNewModel(_m.Units)
        Return _m.Read(FileName)
    End Function

    Public Function Save(Optional ByVal FileName As String = "") As Integer
        If FileName = "" Then FileName = _m.FilePath
        If FileName = "" Then Return 1
        Return _m.Write(FileName)
    End Function
End Class

Public Class cAnalyze
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
    End Sub

    ''' <summary>No analysis engine: the reactions are those the model file holds.</summary>
    Public Function RunAnalysis() As Integer
        Return If(_m.FilePath = "", 1, 0)
    End Function
End Class

Public Class cLoadCases
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
    End Sub

    Public Function GetNameList(ByRef NumberNames As Integer, ByRef MyName As String()) As Integer
        MyName = _m.Cases.ToArray()
        NumberNames = MyName.Length
        Return 0
    End Function
End Class

Public Class cCombo
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
    End Sub

    Public Function GetNameList(ByRef NumberNames As Integer, ByRef MyName As String()) As Integer
        MyName = _m.Combos.Keys.ToArray()
        NumberNames = MyName.Length
        Return 0
    End Function
End Class

Public Class cPointObj
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
    End Sub

    Public Function GetNameList(ByRef NumberNames As Integer, ByRef MyName As String()) As Integer
        MyName = _m.Joints.Select(Function(j) j.Name).ToArray()
        NumberNames = MyName.Length
        Return 0
    End Function

    ''' <summary>Coordinates of a joint; 1 when the model has no joint of that name.</summary>
    Public Function GetCoordCartesian(ByVal Name As String, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, Optional ByVal CSys As String = "Global") As Integer
        Dim j = _m.Joints.FirstOrDefault(Function(p) p.Name = Name)
        If j Is Nothing Then Return 1
        X = j.X : Y = j.Y : Z = j.Z
        Return 0
    End Function
End Class

Public Class cAnalysisResults
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
        Setup = New cAnalysisResultsSetup(m)
    End Sub

    Public ReadOnly Property Setup As cAnalysisResultsSetup

    ''' <summary>
    ''' Reactions at a joint, one row for each selected case and combination that has any there.
    ''' With no rows the arrays come back as Nothing and the result is 1.
    ''' </summary>
    Public Function JointReact(ByVal Name As String, ByVal ItemTypeElm As eItemTypeElm, ByRef NumberResults As Integer, ByRef Obj As String(), ByRef Elm As String(), ByRef LoadCase As String(), ByRef StepType As String(), ByRef StepNum As Double(), ByRef F1 As Double(), ByRef F2 As Double(), ByRef F3 As Double(), ByRef M1 As Double(), ByRef M2 As Double(), ByRef M3 As Double()) As Integer
        Dim rows As New List(Of KeyValuePair(Of String, Double()))
        For Each c In _m.SelectedOutput()
            Dim r = _m.ReactionAt(Name, c)
            If r IsNot Nothing Then rows.Add(New KeyValuePair(Of String, Double())(c, r))
        Next
        NumberResults = rows.Count
        If rows.Count = 0 Then
            Obj = Nothing : Elm = Nothing : LoadCase = Nothing : StepType = Nothing : StepNum = Nothing
            F1 = Nothing : F2 = Nothing : F3 = Nothing : M1 = Nothing : M2 = Nothing : M3 = Nothing
            Return 1
        End If
        Obj = rows.Select(Function(r) Name).ToArray()
        Elm = rows.Select(Function(r) Name).ToArray()
        LoadCase = rows.Select(Function(r) r.Key).ToArray()
        StepType = rows.Select(Function(r) If(_m.Combos.ContainsKey(r.Key), "Combination", "")).ToArray()
        StepNum = New Double(rows.Count - 1) {}
        F1 = rows.Select(Function(r) r.Value(0)).ToArray()
        F2 = rows.Select(Function(r) r.Value(1)).ToArray()
        F3 = rows.Select(Function(r) r.Value(2)).ToArray()
        M1 = rows.Select(Function(r) r.Value(3)).ToArray()
        M2 = rows.Select(Function(r) r.Value(4)).ToArray()
        M3 = rows.Select(Function(r) r.Value(5)).ToArray()
        Return 0
    End Function
End Class

Public Class cAnalysisResultsSetup
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
    End Sub

    Public Function DeselectAllCasesAndCombosForOutput() As Integer
        _m.SelectedCases.Clear()
        _m.SelectedCombos.Clear()
        Return 0
    End Function

    Public Function SetCaseSelectedForOutput(ByVal Name As String, Optional ByVal Selected As Boolean = True) As Integer
        If Not _m.Cases.Contains(Name) Then Return 1
        If Selected Then _m.SelectedCases.Add(Name) Else _m.SelectedCases.Remove(Name)
        Return 0
    End Function

    Public Function SetComboSelectedForOutput(ByVal Name As String, Optional ByVal Selected As Boolean = True) As Integer
        If Not _m.Combos.ContainsKey(Name) Then Return 1
        If Selected Then _m.SelectedCombos.Add(Name) Else _m.SelectedCombos.Remove(Name)
        Return 0
    End Function
End Class

Public Class cDatabaseTables
    Private Const JointReactionsKey As String = "Joint Reactions"
    Private ReadOnly _m As cSapModel
    Friend Sub New(ByVal m As cSapModel)
        _m = m
    End Sub

    ''' <summary>
    ''' A table as a flat array, record by record. The file's own table of that key comes first;
    ''' "Joint Reactions" is otherwise built from the reactions of the selected output.
    ''' An empty FieldKeyList gives all fields. 1 when the model has no table of that key.
    ''' </summary>
    Public Function GetTableForDisplayArray(ByVal TableKey As String, ByRef FieldKeyList As String(), ByVal GroupName As String, ByRef TableVersion As Integer, ByRef FieldsKeysIncluded As String(), ByRef NumberRecords As Integer, ByRef TableData As String()) As Integer
        Dim table As List(Of String()) = Nothing
        If Not _m.Tables.TryGetValue(TableKey, table) Then
            If Not String.Equals(TableKey, JointReactionsKey, StringComparison.OrdinalIgnoreCase) Then Return 1
            table = ReactionsTable()
        End If
        If table.Count = 0 Then Return 1
        Dim fields = table(0)
        Dim wanted = If(FieldKeyList, New String() {})
        Dim keep = Enumerable.Range(0, fields.Length).Where(Function(k) wanted.Length = 0 OrElse wanted.Contains(fields(k))).ToArray()
        FieldsKeysIncluded = keep.Select(Function(k) fields(k)).ToArray()
        NumberRecords = table.Count - 1
        TableData = table.Skip(1).SelectMany(Function(row) keep.Select(Function(k) If(k < row.Length, row(k), ""))).ToArray()
        TableVersion = 1
        Return 0
    End Function

    Private Function ReactionsTable() As List(Of String())
        Dim inv = Globalization.CultureInfo.InvariantCulture
        Dim table As New List(Of String()) From {New String() {"UniqueName", "OutputCase", "StepType", "StepNum", "FX", "FY", "FZ", "MX", "MY", "MZ"}}
        Dim selected = _m.SelectedOutput()
        For Each j In _m.Joints
            For Each c In selected
                Dim r = _m.ReactionAt(j.Name, c)
                If r Is Nothing Then Continue For
                table.Add({j.Name, c, If(_m.Combos.ContainsKey(c), "Combination", ""), ""}.Concat(r.Select(Function(v) v.ToString("R", inv))).ToArray())
            Next
        Next
        Return table
    End Function
End Class
