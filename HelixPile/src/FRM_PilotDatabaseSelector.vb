' Shows a modal dialog for choosing a pilot database file, checks the file and returns its path.
' The constructor builds the controls in code, then fills the read-only path box from the shared
' dbName, which Browse updates. OK runs its checks in order: the path is not empty, the file
' exists, the extension is .pdb or .accdb, and a test OLE DB connection opens. SelectedFilePath is
' set and the dialog closes with OK only when every check passes.
Imports System.IO
Imports System.Data.OleDb

Public Class FRM_PilotDatabaseSelector
    ''' <summary>
    ''' Shared by all instances, so a path browsed in one dialog fills the next one. Empty means
    ''' nothing has been chosen yet.
    ''' </summary>
    Public Shared dbName As String = ""
    Public Property SelectedFilePath As String = ""

    Public Sub New()
        ' Form initialization
        InitializeMyForm()
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.BackColor = Color.FromArgb(166, 166, 166)
        ' This runs after InitializeMyForm because txtFilePath exists only once that method has
        ' created it.
        If Not dbName = "" Then
            txtFilePath.Text = FRM_PilotDatabaseSelector.dbName
        End If

    End Sub

    Private Sub InitializeMyForm()
        Me.Text = "Pilot Database Selector"
        Me.Size = New Size(429, 185)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False

        ' Label
        lblMsg = New Label()
        lblMsg.Text = "Which pilot database do you wish to open?" & vbCrLf & "Please browse a valid pilot database path!"
        lblMsg.Location = New Point(13, 13)
        lblMsg.Size = New Size(404, 21)
        lblMsg.Font = New Font("Segoe UI", 12, FontStyle.Bold)

        ' File path textbox
        txtFilePath = New TextBox()
        txtFilePath.Location = New Point(21, 27)
        txtFilePath.Size = New Size(533, 71)
        txtFilePath.ReadOnly = True
        txtFilePath.BackColor = SystemColors.Window

        ' Browse button
        btnBrowse = New Button()
        btnBrowse.Text = "Browse>"
        btnBrowse.Location = New Point(360, 130)
        btnBrowse.Size = New Size(181, 73)


        ' OK button
        btnOK = New Button()
        btnOK.Text = "OK"
        btnOK.Location = New Point(777, 23)
        btnOK.Size = New Size(182, 38)
        ' With DialogResult set on the button, a click closes the dialog by itself. That is why
        ' btnOK_Click resets DialogResult to None on each failed check, to keep the dialog open.
        btnOK.DialogResult = DialogResult.OK

        ' Cancel button
        btnCancel = New Button()
        btnCancel.Text = "Cancel"
        btnCancel.Location = New Point(210, 23)
        btnCancel.Size = New Size(182, 38)
        btnCancel.DialogResult = DialogResult.Cancel

        ' Add controls to form
        Me.Controls.AddRange({lblMsg, txtFilePath, btnBrowse, btnOK, btnCancel})

        ' Set accept and cancel buttons
        Me.AcceptButton = btnOK
        ' Escape presses Cancel, which closes the dialog with Cancel and leaves SelectedFilePath
        ' unchanged.
        Me.CancelButton = btnCancel
    End Sub

    Private Sub btnBrowse_Click(sender As Object, e As EventArgs) Handles btnBrowse.Click
        Using openFileDialog = New OpenFileDialog()
            ' The All Files choice lets any extension through, so btnOK_Click checks the extension
            ' again.
            openFileDialog.Filter = "Pilot Database Files|*.pdb|All Files|*.*"
            openFileDialog.Title = "Select Pilot Database"
            openFileDialog.CheckFileExists = True
            openFileDialog.FilterIndex = 1
            If openFileDialog.ShowDialog(Me) = DialogResult.OK Then
                txtFilePath.Text = openFileDialog.FileName
                dbName = txtFilePath.Text
            End If
        End Using
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        ' Validate file path
        If String.IsNullOrEmpty(txtFilePath.Text) Then
            MessageBox.Show("Please select a pilot database file.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.DialogResult = DialogResult.None
            Return
        End If

        If Not File.Exists(txtFilePath.Text) Then
            MessageBox.Show("The selected file does not exist.", "Error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.DialogResult = DialogResult.None
            Return
        End If

        ' Check file extension
        Dim extension As String = Path.GetExtension(txtFilePath.Text).ToLower()
        ' Lowercasing makes the test ignore case: Pilots.ACCDB gives .accdb and passes, while
        ' Pilots.mdb gives .mdb and is rejected.
        If extension <> ".pdb" AndAlso extension <> ".accdb" Then
            MessageBox.Show("Selected file is not a valid Pilot Database file.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.DialogResult = DialogResult.None
            Return
        End If

        ' The connection is opened and closed only to prove the file opens as a database. Any
        ' exception shows its message and keeps the dialog open.
        Try
            ' Test bağlantıyı
            Dim testConnection As OleDbConnection = LoadTestHelpers.CreatePILOTConnection(txtFilePath.Text)
            testConnection.Open()
            testConnection.Close()
            testConnection.Dispose()
        Catch ex As Exception
            MessageBox.Show($"Database connect error:{vbCrLf}Error message:{vbCrLf}{ex.Message}",
                      "Connection Error",
                      MessageBoxButtons.OK,
                      MessageBoxIcon.Error)
            Me.DialogResult = DialogResult.None
            Return
        End Try

        ' This line is reached only after every check has passed.
        SelectedFilePath = txtFilePath.Text
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub
End Class
