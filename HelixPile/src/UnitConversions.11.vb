Partial Module UnitConversions
    Structure UserBeam
        Dim Ztop As Double
        Dim Zbot As Double
        Dim MomentOfInertia As Double
        Dim Thickness As Double
        Dim UserMatIndex As Integer
        Dim ElasticModulus As Double
        Dim ERC1 As Integer
        Dim ERC2 As Integer
    End Structure
    Partial Public Class FileSelectionForm

        ' --- Data Members ---
        Private _allFiles As List(Of String)
        Private _selectedFiles As List(Of String)
        ' --- Public Properties ---
        Public Property SelectedFiles As List(Of String)
            Get
                Return _selectedFiles
            End Get
            Set(ByVal Value As List(Of String))
                _selectedFiles = Value
            End Set
        End Property
        Public Property Files() As List(Of String)
            Get
                Return _allFiles
            End Get
            Set(ByVal Value As List(Of String))
                _allFiles = Value
            End Set
        End Property
        Public Sub New(ByVal FilesToSelect As List(Of String))
            ' Required for Windows Form Designer support
            MyBase.New()
            InitializeComponent()
            Me.Files = FilesToSelect
            Me.SelectedFiles = New List(Of String)
            ' Fill the list with the file names
            Me.PopulateFileList()
        End Sub

        Private Sub PopulateFileList()
            ' Add all file names to the list box
            Me._fileListBox.Items.Clear()
            For Each file As String In Me.Files
                Me._fileListBox.Items.Add(System.IO.Path.GetFileName(file))
            Next
            ' Update the label
            Me._summaryLabel.Text = String.Format("{0} Files", Me.Files.Count())
            ' Set default selection (none selected)
            For i As Integer = 0 To Me._fileListBox.Items.Count - 1
                Me._fileListBox.SetSelected(i, False)
            Next
        End Sub

        Private Sub ChkSelectAll_CheckedChanged(sender As Object, e As EventArgs)
            ' Sync all items to the state of the "Select All" checkbox
            For i As Integer = 0 To Me._fileListBox.Items.Count - 1
                Me._fileListBox.SetSelected(i, Me._selectAllCheckBox.Checked)
            Next
        End Sub
        Private Sub BtnOK_Click(sender As Object, e As EventArgs)

            ' Clear previous results and gather new ones
            Me.SelectedFiles.Clear()
            For Each index As Integer In _fileListBox.SelectedIndices

                Me.SelectedFiles.Add(Me.Files(index))
            Next
            If Me.SelectedFiles.Count = 0 Then
                MessageBox.Show("Please select at least one file.", "No Files Selected", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' Keep the dialog open
                Me.DialogResult = System.Windows.Forms.DialogResult.None
                Return  ' Return to allow user to select files
            End If
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()

        End Sub

    End Class

End Module
