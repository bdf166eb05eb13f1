' Stand-in for Excel's interop library (Microsoft.Office.Interop.Excel). It is NOT Excel nor its
' interop: Office is not on these machines. The program reads workbooks through it (the Dingo
' import: CreateObject("Excel.Application"), Workbooks.Open, Worksheets, UsedRange.Value).
' What it does: Workbooks.Open reads an .xlsx/.xlsm workbook with the served EPPlus package, or a
' .csv file as one sheet, and gives its sheets' cell values. What it does not do: no formulas are
' computed (a cell gives its stored value), nothing is written back, no window is shown.
' Application carries the ProgId "Excel.Application" so that CreateObject finds it.

Namespace Global.Microsoft.Office.Interop.Excel

    <Global.System.Runtime.InteropServices.ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public ReadOnly Property Workbooks As New Workbooks()

        Public Sub Quit()
            Workbooks.Items.Clear()
        End Sub
    End Class

    Public Class Workbooks
        Friend ReadOnly Items As New List(Of Workbook)

        Public Function Open(ByVal Filename As String) As Workbook
            Dim book As New Workbook(Me)
            If IO.Path.GetExtension(Filename).Equals(".csv", StringComparison.OrdinalIgnoreCase) Then
                Dim sheet As New Worksheet(IO.Path.GetFileNameWithoutExtension(Filename))
                Dim lines = IO.File.ReadAllLines(Filename)
                For r = 0 To lines.Length - 1
                    Dim cells = lines(r).Split(","c)
                    For c = 0 To cells.Length - 1
                        If cells(c) <> "" Then sheet.Cells((r + 1, c + 1)) = cells(c)
                    Next
                Next
                book.Worksheets.Items.Add(sheet)
            Else
                Using package As New OfficeOpenXml.ExcelPackage(New IO.FileInfo(Filename))
                    For Each ws In package.Workbook.Worksheets
                        Dim sheet As New Worksheet(ws.Name)
                        If ws.Dimension IsNot Nothing Then
                            For r = ws.Dimension.Start.Row To ws.Dimension.End.Row
                                For c = ws.Dimension.Start.Column To ws.Dimension.End.Column
                                    Dim v = ws.Cells(r, c).Value
                                    If v IsNot Nothing Then sheet.Cells((r, c)) = v
                                Next
                            Next
                        End If
                        book.Worksheets.Items.Add(sheet)
                    Next
                End Using
            End If
            Items.Add(book)
            Return book
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _owner As Workbooks
        Public ReadOnly Property Worksheets As New Sheets()

        Friend Sub New(ByVal owner As Workbooks)
            _owner = owner
        End Sub

        ''' <summary>Closes the workbook; nothing is saved.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
            _owner.Items.Remove(Me)
        End Sub
    End Class

    ''' <summary>The sheets of a workbook, numbered from 1.</summary>
    Public Class Sheets
        Friend ReadOnly Items As New List(Of Worksheet)

        Public ReadOnly Property Count As Integer
            Get
                Return Items.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Object) As Worksheet
            Get
                If TypeOf Index Is String Then Return Items.First(Function(s) s.Name = CStr(Index))
                Return Items(CInt(Index) - 1)
            End Get
        End Property
    End Class

    Public Class Worksheet
        Public Property Name As String
        ''' <summary>Cell values by (row, column), from 1.</summary>
        Friend ReadOnly Cells As New Dictionary(Of (Integer, Integer), Object)

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        ''' <summary>From the first to the last row and column that hold a value.</summary>
        Public ReadOnly Property UsedRange As Range
            Get
                If Cells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, Cells.Keys.Min(Function(k) k.Item1), Cells.Keys.Min(Function(k) k.Item2),
                                 Cells.Keys.Max(Function(k) k.Item1), Cells.Keys.Max(Function(k) k.Item2))
            End Get
        End Property
    End Class

    Public Class Range
        Private ReadOnly _sheet As Worksheet
        Private ReadOnly _r1, _c1, _r2, _c2 As Integer

        Friend Sub New(ByVal sheet As Worksheet, ByVal r1 As Integer, ByVal c1 As Integer, ByVal r2 As Integer, ByVal c2 As Integer)
            _sheet = sheet : _r1 = r1 : _c1 = c1 : _r2 = r2 : _c2 = c2
        End Sub

        Public ReadOnly Property Rows As RangeCount
            Get
                Return New RangeCount(_r2 - _r1 + 1)
            End Get
        End Property

        Public ReadOnly Property Columns As RangeCount
            Get
                Return New RangeCount(_c2 - _c1 + 1)
            End Get
        End Property

        ''' <summary>One cell gives its value; more give an array from (1, 1), relative to the range.</summary>
        Public ReadOnly Property Value As Object
            Get
                Dim v As Object = Nothing
                If _r1 = _r2 AndAlso _c1 = _c2 Then
                    _sheet.Cells.TryGetValue((_r1, _c1), v)
                    Return v
                End If
                Dim data = CType(Array.CreateInstance(GetType(Object), New Integer() {_r2 - _r1 + 1, _c2 - _c1 + 1}, New Integer() {1, 1}), Object(,))
                For r = _r1 To _r2
                    For c = _c1 To _c2
                        If _sheet.Cells.TryGetValue((r, c), v) Then data(r - _r1 + 1, c - _c1 + 1) = v
                    Next
                Next
                Return data
            End Get
        End Property

        ''' <summary>As Value: no currency or date formats are kept, so the two agree.</summary>
        Public ReadOnly Property Value2 As Object
            Get
                Return Value
            End Get
        End Property
    End Class

    ''' <summary>The rows or columns of a range, as far as they are counted.</summary>
    Public Class RangeCount
        Public ReadOnly Property Count As Integer

        Friend Sub New(ByVal count As Integer)
            Me.Count = count
        End Sub
    End Class

    ''' <summary>A table of rows, read as a System.Data table.</summary>
    Public Class DataTable
        Inherits System.Data.DataTable
    End Class

End Namespace
