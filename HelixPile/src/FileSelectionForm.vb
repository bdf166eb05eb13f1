' Lists file paths by file name only for the user to pick from, with every entry selected at the
' start, and on OK returns the chosen full paths in SelectedFiles. Picks are mapped back by
' position, so list entry i always stands for AllFiles(i).
Partial Module ModMain

    Public Class FileSelectionForm

        Public Property SelectedFiles As List(Of String)
        Public Property AllFiles As List(Of String)

        Public Sub New(files As List(Of String))
            InitializeComponent()
            AllFiles = files
            SelectedFiles = New List(Of String)()
            PopulateFileList()
        End Sub

        Private Sub PopulateFileList()
            ' Cleared first so a repeated fill never leaves stale names whose positions no longer
            ' line up with AllFiles.
            listBoxFiles.Items.Clear()

            For Each filePath As String In AllFiles
                listBoxFiles.Items.Add(System.IO.Path.GetFileName(filePath))
            Next

            lblCount.Text = $"Found {AllFiles.Count} Excel files. Select files to process:"

            ' Select all by default
            For i As Integer = 0 To listBoxFiles.Items.Count - 1
                listBoxFiles.SetSelected(i, True)
            Next
        End Sub

        Private Sub ChkSelectAll_CheckedChanged(sender As Object, e As EventArgs)
            For i As Integer = 0 To listBoxFiles.Items.Count - 1
                listBoxFiles.SetSelected(i, chkSelectAll.Checked)
            Next
        End Sub

        Private Sub BtnOK_Click(sender As Object, e As EventArgs)
            ' Rebuilt from scratch on each click so earlier picks never linger.
            SelectedFiles.Clear()

            For Each selectedIndex As Integer In listBoxFiles.SelectedIndices
                ' List positions match AllFiles because PopulateFileList adds names in the same
                ' order; selecting entries 0 and 2 yields the first and third full paths.
                SelectedFiles.Add(AllFiles(selectedIndex))
            Next

            ' With nothing chosen the dialog stays open and DialogResult is left unset.
            If SelectedFiles.Count = 0 Then
                MessageBox.Show("Please select at least one file to process.", "No Files Selected",
                          MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If

            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub
    End Class

End Module
