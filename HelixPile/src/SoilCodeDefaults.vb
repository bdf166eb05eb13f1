' Holds shared soil-code state: an array of code sets, an array of code modes, a list of code
' sets, and a group of integer constants, plus one helper that formats a value range as a display
' string.
Partial Friend Module SoilCodeDefaults

    ''' <summary>
    ''' Declared without a size, so it stays Nothing until an array is assigned to it.
    ''' </summary>
    Public Columns() As SoilCodeSet
    Public CodeModes() As GeneralCodeMode
    Public Const Value00 = 0
    Public Const Value01 = 1
    Public Const Value02 = 2
    Public Const Value03 = 3
    Public Const Value04 = 4
    Public Const Value05 = 5
    Public Const Value06 = 6
    Public Const Value07 = 7
    Public Const Value09 = 9
    Public Const Value10 = 10
    Public Const Value12 = 12
    Public Const Value13 = 13
    Public Const Value29 = 29
    Public Const Value30 = 30
    Public Const Value31 = 31
    Public Const Value32 = 32
    Public Const Value33 = 33
    Public Const Value34 = 34
    Public Const Value35 = 35
    Public Const Value36 = 36
    Public Const Value38 = 38
    Public Const Value40 = 40
    Public Const Value44 = 44
    Public Const Value45 = 45
    Public Const Value46 = 46
    Public Const Value47 = 47
    Public Const Value48 = 48
    Public Const Value49 = 49
    Public Const Value53 = 53
    Public Const Value54 = 54
    Public Const Value55 = 55
    Public Const Value56 = 56
    Public Const Value57 = 57
    Public Const Value61 = 61
    Public Const Value62 = 62
    Public Const Value63 = 63
    Public Const Value64 = 64
    Public Const Value65 = 65
    ''' <summary>
    ''' Created empty when the module initializes, unlike the two arrays above.
    ''' </summary>
    Public ColumnList As New List(Of SoilCodeSet)
    ''' <summary>
    ''' Writes the rounded maximum first, then a decoded separator, then the rounded minimum, with
    ''' both rounded to the digit count from the resource lookup; Math.Round defaults to
    ''' round-half-to-even.
    ''' </summary>
    Public Function ReportAashtoLFstring(ByRef range As ValueRange) As String
        Return Math.Round(range.ValMax, BinaryResources.GetInt(2)) & TextDecoder.Decode("", 62008) & Math.Round(range.ValMin, BinaryResources.GetInt(2))
    End Function
End Module
