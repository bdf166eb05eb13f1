' Translates the integer exploration-type constants 0 through 6 to code strings and descriptions,
' and translates codes back to integers. The forward lookups return an empty string for any value
' outside that range. The reverse lookup returns -1 for an unknown code, and the validity check
' relies on that -1. The listing, table and search methods loop from Sounding to Survey, so they
' depend on the constants staying contiguous. All members are Shared and keep no state.
Partial Friend Module EarthPressure

    ''' <summary>
    ''' Objeto que contiene propiedades de la prospección.
    ''' </summary>
    Public Class ExplorationType
#Region "Constantes del objeto"
        ''' <summary>
        ''' Perforaciones
        ''' </summary>
        Public Const Sounding As Integer = 0
        ''' <summary>
        ''' SPT
        ''' </summary>
        Public Const TestPit As Integer = 1
        ''' <summary>
        ''' CPT
        ''' </summary>
        Public Const Trench As Integer = 2
        ''' <summary>
        ''' Veleta
        ''' </summary>
        Public Const Borehole As Integer = 3
        ''' <summary>
        ''' DMT
        ''' </summary>
        Public Const Auger As Integer = 4
        ''' <summary>
        ''' Pressuremeter
        ''' </summary>
        Public Const Probe As Integer = 5
        ''' <summary>
        ''' Otra
        ''' </summary>
        Public Const Survey As Integer = 6
#End Region

        ''' <summary>
        ''' Each constant selects one code; any other value, such as 7 or -1, falls to Case Else and
        ''' gives "".
        ''' </summary>
        Public Shared Function GetExplorationTypeCode(typeValue As Integer) As String
            Select Case typeValue
                Case ExplorationType.Sounding
                    Return qc.CodeBoreHole
                Case ExplorationType.TestPit
                    Return qc.CodeSPT
                Case ExplorationType.Trench
                    Return qc.CodeCPT
                ' Borehole is written without the class prefix, but it names the same constant,
                ' value 3, as the qualified cases.
                Case Borehole
                    Return qc.CodeVane
                Case ExplorationType.Auger
                    Return qc.CodeDMT
                Case ExplorationType.Probe
                    Return qc.CodePresuremeter
                Case ExplorationType.Survey
                    Return qc.CodeOther
                Case Else
                    Return ""
            End Select
        End Function

        Public Shared Function GetExplorationTypeDescription(typeValue As Integer) As String
            Select Case typeValue
                Case ExplorationType.Sounding
                    Return qc.DescriptionBoreHole
                Case ExplorationType.TestPit
                    Return qc.DescriptionSPT
                Case ExplorationType.Trench
                    Return qc.DescriptionCPT
                Case Borehole
                    Return qc.DescriptionVane
                Case ExplorationType.Auger
                    Return qc.DescriptionDMT
                Case ExplorationType.Probe
                    Return qc.DescriptionPresuremeter
                Case ExplorationType.Survey
                    Return qc.DescriptionOther
                Case Else
                    Return ""
            End Select
        End Function

        ''' <summary>
        ''' The input is trimmed and upper-cased before matching, so a code matches only if its
        ''' constant is upper case. A Nothing code throws on Trim.
        ''' </summary>
        Public Shared Function GetExplorationTypeFromCode(code As String) As Integer
            Select Case code.Trim().ToUpper()
                Case qc.CodeBoreHole
                    Return ExplorationType.Sounding
                Case qc.CodeSPT
                    Return ExplorationType.TestPit
                Case qc.CodeCPT
                    Return ExplorationType.Trench
                Case qc.CodeVane
                    Return Borehole
                Case qc.CodeDMT
                    Return ExplorationType.Auger
                Case qc.CodePresuremeter
                    Return ExplorationType.Probe
                Case qc.CodeOther
                    Return ExplorationType.Survey
                Case Else
                    ' -1 is the not-found value because it lies outside 0–6, and
                    ' IsValidExplorationTypeCode tests for exactly this number.
                    Return -1
            End Select
        End Function

        Public Shared Function IsValidExplorationTypeCode(code As String) As Boolean
            ' True exactly when the reverse lookup matched one of the seven codes.
            Return (GetExplorationTypeFromCode(code) <> -1)
        End Function


        ''' <summary>
        ''' The codes are listed in constant order, so a code's index in the list equals its type
        ''' value, for example index 1 holds the TestPit code.
        ''' </summary>
        Public Shared Function GetAllExplorationTypeCodes() As List(Of String)
            Return New List(Of String) From {
                qc.CodeBoreHole,
                qc.CodeSPT,
                qc.CodeCPT,
                qc.CodeVane,
                qc.CodeDMT,
                qc.CodePresuremeter,
                qc.CodeOther
            }
        End Function

        Public Shared Function GetAllExplorationTypes() As Dictionary(Of Integer, String)
            Dim types As New Dictionary(Of Integer, String)

            ' The loop makes keys 0 through 6, each paired with its description. A constant added
            ' outside this range would be left out.
            For i As Integer = ExplorationType.Sounding To ExplorationType.Survey
                types.Add(i, GetExplorationTypeDescription(i))
            Next

            Return types
        End Function

        Public Shared Function GetExplorationTypesAsDataTable() As DataTable
            Dim table As New DataTable()
            table.Columns.Add(qc.Id, GetType(Integer))
            table.Columns.Add(qc.Code, GetType(String))
            table.Columns.Add(qc.Description, GetType(String))

            ' Values are passed in the same order as the columns were added: id, code,
            ' description.
            For i As Integer = ExplorationType.Sounding To ExplorationType.Survey
                table.Rows.Add(i, GetExplorationTypeCode(i), GetExplorationTypeDescription(i))
            Next

            Return table
        End Function

        Public Shared Function GetExplorationTypeInfo(typeValue As Integer) As String
            ' For an out-of-range value both lookups return "", so the text becomes "Exploración #
            ' - ".
            Return $"Exploración #{GetExplorationTypeCode(typeValue)} - {GetExplorationTypeDescription(typeValue)}"
        End Function

        Public Shared Function FindExplorationTypesByDescription(searchText As String) As List(Of KeyValuePair(Of Integer, String))
            Dim results As New List(Of KeyValuePair(Of Integer, String))
            ' The search is a case-insensitive substring match. A blank or all-space searchText
            ' trims to "", which every description contains, so all seven types are returned. A
            ' Nothing searchText throws on Trim.
            Dim searchLower As String = searchText.Trim().ToLower()

            For i As Integer = ExplorationType.Sounding To ExplorationType.Survey
                If GetExplorationTypeDescription(i).ToLower().Contains(searchLower) Then
                    results.Add(New KeyValuePair(Of Integer, String)(i, GetExplorationTypeDescription(i)))
                End If
            Next

            Return results
        End Function
    End Class
End Module
