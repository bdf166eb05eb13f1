''' <summary>
''' Integer codes for content kinds, from NONE (0) through media, table, chart, shape and text to
''' controls; the codes sit in separate ranges (0–7, 10–11, 101–103, 1001–1002), so neighbouring
''' kinds need not have neighbouring codes.
''' </summary>
Friend Class ContentKinds
    Public Const NONE As Integer = 0
    Public Const Image As Integer = 1
    Public Const Video As Integer = 2
    Public Const Audio As Integer = 3
    Public Const Table As Integer = 4
    Public Const Chart As Integer = 5
    Public Const Shape As Integer = 6
    Public Const TEXT As Integer = 7
    Public Const Button As Integer = 10
    Public Const Checkbox As Integer = 11
    Public Const GroupBox As Integer = 1001
    Public Const Frame As Integer = 1002
    Public Const Field As Integer = 101
    Public Const Label As Integer = 102
    Public Const ComboBox As Integer = 103
End Class
