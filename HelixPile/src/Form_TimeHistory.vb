' Lets the user view and choose a ground-motion time history on a chart. The constructor plots the
' motion passed in (GMNGA) when it has a file name and a positive time step. Browse fills gmNew
' from a chosen file plus its row in Information.txt, then replots. Confirm calls gmNew.copyme
' with GMNGA and resets GMNGA's scale to 1. Every file read joins GMdatabasePath with a bare file
' name.
Option Compare Text
Public Class Form_TimeHistory
    Dim gmNew As New groundMotion
    Dim GMNGA As New groundMotion
    Dim GMdatabasePath As String
    ''' <summary>
    '''  Note thtat GMNGA has the lagetst data that is read from database, but gmNew is the selecetd ground motion
    ''' </summary>
    ''' <param name="GM"></param>
    ''' <param name="GMdatabasePath"></param>
    Public Sub New(ByRef GM As Object, GMdatabasePath As Object)

        ' This call is required by the designer.
        InitializeComponent()
        GMNGA = GM
        Me.GMdatabasePath = GMdatabasePath
        'Add any initialization after the InitializeComponent() call.
        If (GMNGA.FileName <> "" AndAlso GMNGA.dt > 0) Then
            ' Reads only when a file name and a positive time step are already set, and the file
            ' is looked up in the database folder.
            GMNGA.ReadNGAdatabase(Me.GMdatabasePath & "\" & GMNGA.FileName)
            GMNGA.chartplotTH(ResultChart, "Time History", True, Color.Black, True)
        End If
    End Sub

    Private Sub Button1_Click_1(a As Object, b As EventArgs) Handles BrowseButton.Click
        Dim OpenFileDialog1 As New System.Windows.Forms.OpenFileDialog
        Dim iResult As Windows.Forms.DialogResult
        iResult = OpenFileDialog1.ShowDialog()
        If iResult = System.Windows.Forms.DialogResult.OK Then
            Dim TableInformation As IO.StreamReader

            ' Only the name is kept and the dialog's folder is dropped, so the same file must
            ' exist in GMdatabasePath to be read below.
            gmNew.FileName = System.IO.Path.GetFileName(OpenFileDialog1.FileName)

            TableInformation = New IO.StreamReader(GMdatabasePath & "\" & "Information.txt")

            ' Each row is split on tabs and spaces. Under Option Compare Text the name match
            ' ignores case, and a later matching row overwrites an earlier one, e.g. row "12 A.AT2
            ' x 0.005" gives N = 12 and dt = 0.005.
            Do While (TableInformation.EndOfStream <> True)
                Dim breakmark As String = TableInformation.ReadLine()
                Dim delimiter(2) As String
                delimiter(0) = Chr(9)
                delimiter(1) = Chr(32)
                Dim column() As String = breakmark.Split(delimiter, System.StringSplitOptions.RemoveEmptyEntries)

                If column(1) = gmNew.FileName Then
                    gmNew.dt = column(3)
                    gmNew.N = column(0)
                End If
            Loop
            TableInformation.Close()

            ResultChart.Series.Clear()
            ' If no row matched, dt keeps its earlier value; the file is read only when dt is
            ' positive, but the chart is replotted either way.
            If (gmNew.dt > 0) Then
                gmNew.ReadNGAdatabase(GMdatabasePath & "\" & gmNew.FileName)
            End If

            gmNew.chartplotTH(ResultChart, "Time History", True, Color.Black, True)
        End If
    End Sub

    Private Sub Ok_Click(a As Object, b As EventArgs) Handles ConfirmButton.Click
        gmNew.copyme(GMNGA)
        GMNGA.scale = 1 '' Since GMNGA has the latest ground motion data, so no need to multiply scale

        Me.Close()
    End Sub

    Private Sub Cancel_Click(a As Object, b As EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub Button2_Click(a As Object, b As EventArgs) Handles TableButton.Click
        Dim col As New List(Of Object)
        ' gmNew is filled only by Browse, so before that the table shows gmNew as first
        ' constructed.
        col.Add(gmNew.time)
        col.Add(gmNew.ag)
        Dim header As New List(Of String)
        header.Add("Time")
        header.Add("Ground motion acc. (g)")
        Dim Tabular As New FRM_TabulatedData(col, header)
        Tabular.ShowDialog()
    End Sub
End Class
