Partial Module ModMain

    Partial Public Class FileSelectionForm
        Inherits Form

        Private listBoxFiles As ListBox
        Private lblCount As Label
        Private btnOK As Button
        Private btnCancel As Button
        Private chkSelectAll As CheckBox

        Private Sub InitializeComponent()
            Me.Text = "Select Excel Files to Process"
            Me.Size = New System.Drawing.Size(600, 500)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False

            ' Label to show count
            lblCount = New Label()
            lblCount.Location = New System.Drawing.Point(12, 12)
            lblCount.Size = New System.Drawing.Size(400, 20)
            lblCount.Text = "Found files:"

            ' Select All checkbox
            chkSelectAll = New CheckBox()
            chkSelectAll.Location = New System.Drawing.Point(12, 35)
            chkSelectAll.Size = New System.Drawing.Size(100, 20)
            chkSelectAll.Text = "Select All"
            chkSelectAll.Checked = True
            AddHandler chkSelectAll.CheckedChanged, AddressOf ChkSelectAll_CheckedChanged

            ' ListBox for files
            listBoxFiles = New ListBox()
            listBoxFiles.Location = New System.Drawing.Point(12, 60)
            listBoxFiles.Size = New System.Drawing.Size(560, 350)
            listBoxFiles.SelectionMode = SelectionMode.MultiExtended
            listBoxFiles.HorizontalScrollbar = True

            ' OK button
            btnOK = New Button()
            btnOK.Text = "Process Selected Files"
            btnOK.Size = New System.Drawing.Size(150, 30)
            btnOK.Location = New System.Drawing.Point(300, 420)
            btnOK.DialogResult = DialogResult.OK
            AddHandler btnOK.Click, AddressOf BtnOK_Click

            ' Cancel button
            btnCancel = New Button()
            btnCancel.Text = "Cancel"
            btnCancel.Size = New System.Drawing.Size(100, 30)
            btnCancel.Location = New System.Drawing.Point(460, 420)
            btnCancel.DialogResult = DialogResult.Cancel

            ' Add controls to form
            Me.Controls.AddRange(New Control() {lblCount, chkSelectAll, listBoxFiles, btnOK, btnCancel})

            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
        End Sub
    End Class

End Module
