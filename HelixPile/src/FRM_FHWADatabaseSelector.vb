' Shows a modal dialog where the user picks either an Access database file or a SQL Server
' connection string, and on a valid OK exposes the result through SelectedConnectionString. The
' constructor builds the controls, checks the Access option and refills the path from the shared
' dbName. Either radio button's change calls UpdateUI, so only the inputs for the chosen source
' are enabled. btnOK_Click checks the input and builds the string before it sets DialogResult to
' OK; Cancel closes the dialog with DialogResult.Cancel.
Imports System.ComponentModel
Imports System.IO

Partial Public Class FRM_FHWADatabaseSelector
    ''' <summary>
    ''' Stays empty until OK succeeds, so callers should read it only after ShowDialog returns OK.
    ''' </summary>
    Public Property SelectedConnectionString As String = ""
    ''' <summary>
    ''' Shared by all instances: Browse writes it and the constructor reads it, so the last picked
    ''' file reappears the next time the dialog opens.
    ''' </summary>
    Public Shared dbName As String = ""
    Public Sub New(Optional ByVal GeneralDescription As String = "FHWA")
        InitializeMyForm(GeneralDescription)
        ShowIcon = False
        ShowInTaskbar = False
        BackColor = Color.FromArgb(245, 246, 247)
        rbAccessFile.Checked = True
        ' An empty dbName leaves the path box blank.
        If dbName <> "" Then txtFilePath.Text = dbName
    End Sub
    ''' <summary>
    ''' The description goes into both the caption and the title label, e.g. "FHWA" gives "GLOBAL
    ''' SPT DATABASE - FHWA LIBRARY".
    ''' </summary>
    Private Sub InitializeMyForm(Optional ByVal description As String = "FHWA")
        Text = "GLOBAL SPT DATABASE - " & description & " LIBRARY"
        Size = New Size(861, 831)
        StartPosition = FormStartPosition.CenterParent
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        lblTitle = New Label With {.Text = "SELECT SPT GLOBAL " & description & " DATABASE", .Location = New Point(26, 26), .Size = New Size(812, 42), .Font = New Font("Arial", 12, FontStyle.Bold)}
        rbAccessFile = New RadioButton With {.Text = "Using Windows Operating System (OS) File Access Database (SPT_BaseData.accdb)", .Location = New Point(42, 54), .Size = New Size(831, 71)}
        txtFilePath = New TextBox With {.Location = New Point(37, 364), .Size = New Size(788, 71), .ReadOnly = True, .BackColor = SystemColors.Window}
        btnBrowse = New Button With {.Text = "Browse...", .Location = New Point(809, 405), .Size = New Size(364, 73)}
        rbSqlServer = New RadioButton With {.Text = "Using SQL Server", .Location = New Point(42, 38), .Size = New Size(831, 71)}
        txtConnectionString = New TextBox With {.Location = New Point(37, 44), .Size = New Size(834, 71), .Text = "Server=YOUR_IP_HERE;Database=SPT_BaseData;User Id=your_username;Password=your_password;", .Enabled = False}
        ' DialogResult None keeps Ok, and Enter through AcceptButton, from closing the form on its
        ' own; btnOK_Click sets OK only after its checks pass.
        btnOK = New Button With {.Text = "Ok", .Location = New Point(1544, 1530), .Size = New Size(364, 76), .DialogResult = DialogResult.None}
        btnCancel = New Button With {.Text = "Cancel", .Location = New Point(1575, 1530), .Size = New Size(364, 76), .DialogResult = DialogResult.Cancel}
        Controls.AddRange({lblTitle, rbAccessFile, txtFilePath, btnBrowse, rbSqlServer, txtConnectionString, btnOK, btnCancel})
        AcceptButton = btnOK
        CancelButton = btnCancel
        ' Sets the enabled state of the inputs for the constructor's Access selection.
        UpdateUI()
    End Sub
    Private Sub rbAccessFile_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbAccessFile.CheckedChanged
        UpdateUI()
    End Sub
    Private Sub rbSqlServer_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles rbSqlServer.CheckedChanged
        UpdateUI()
    End Sub
    Private Sub UpdateUI()
        ' Access mode enables the path box and Browse and greys the connection string box; SQL
        ' Server mode does the reverse.
        If rbAccessFile.Checked = True Then
            txtFilePath.Enabled = True : btnBrowse.Enabled = True : txtConnectionString.Enabled = False : txtConnectionString.BackColor = SystemColors.Control
        Else
            txtFilePath.Enabled = False : btnBrowse.Enabled = False : txtConnectionString.Enabled = True : txtConnectionString.BackColor = SystemColors.Window
        End If
    End Sub
    Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
        Using ofd As New OpenFileDialog()
            ofd.Filter = "Microsoft Access Databases|*.accdb;*.mdb"
            ofd.Title = "Select SPT Database File"
            ofd.CheckFileExists = True
            If ofd.ShowDialog(Me) = DialogResult.OK Then
                txtFilePath.Text = ofd.FileName
                ' Saving the path in the shared field lets a later instance start with it.
                dbName = txtFilePath.Text
            End If
        End Using
    End Sub
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
        If rbAccessFile.Checked Then
            ' Each failed check shows a warning and returns, which leaves the dialog open and
            ' SelectedConnectionString unchanged.
            If String.IsNullOrEmpty(txtFilePath.Text) Then MessageBox.Show("Please enter the database file path.", "Input Required", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
            If Not File.Exists(txtFilePath.Text) Then MessageBox.Show("The specified database file does not exist.", "Invalid Path", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
            ' Lowercasing lets "Data.ACCDB" match; .accdb maps to the ACE 12.0 provider, .mdb to
            ' Jet 4.0, and any other extension is rejected.
            Dim ext = Path.GetExtension(txtFilePath.Text).ToLower()
            If ext = ".accdb" Then
                SelectedConnectionString = $"Provider=Microsoft.ACE.OLEDB.12.0;Data Source={txtFilePath.Text}"
            ElseIf ext = ".mdb" Then
                SelectedConnectionString = $"Provider=Microsoft.Jet.OLEDB.4.0;Data Source={txtFilePath.Text}"
            Else
                MessageBox.Show("Invalid database file extension.", "Validation Error", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
            End If
        Else
            If String.IsNullOrWhiteSpace(txtConnectionString.Text) Then MessageBox.Show("Please enter the connection string.", "Input Required", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
            ' The SQL Server text is only trimmed, with no further checks on its content.
            SelectedConnectionString = txtConnectionString.Text.Trim()
        End If
        ' Setting DialogResult to OK is what makes ShowDialog return OK to the caller.
        DialogResult = DialogResult.OK
        Close()
    End Sub
End Class
