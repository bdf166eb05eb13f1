Partial Module UnitConversions
    Partial Public Class FileSelectionForm
        Inherits System.Windows.Forms.Form

        Private _fileListBox As ListBox
        Private _summaryLabel As Label
        Private _okButton As Button
        Private _cancelButton As Button
        Private _selectAllCheckBox As CheckBox

        Private Sub InitializeComponent()
            Me.Text = "Select Files For Execution"
            Me.Size = New Size(340, 861)
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.MaximizeBox = True
            Me.MinimizeBox = True
            ' Add a label to show the count
            _summaryLabel = New Label()
            _summaryLabel.Location = New Point(23, 23)
            _summaryLabel.Size = New Size(65, 42)
            _summaryLabel.Text = "100 Files"
            ' Add a "Select All" checkbox
            _selectAllCheckBox = New CheckBox()
            _selectAllCheckBox.Location = New Point(23, 80)
            _selectAllCheckBox.Size = New Size(45, 42)
            _selectAllCheckBox.Text = "Select All "
            _selectAllCheckBox.Checked = False  ' Default to false
            AddHandler _selectAllCheckBox.CheckedChanged, AddressOf ChkSelectAll_CheckedChanged

            ' Add the list box
            _fileListBox = New ListBox()
            _fileListBox.Location = New Point(23, 290)
            _fileListBox.Size = New Size(815, 1067)
            _fileListBox.SelectionMode = SelectionMode.MultiSimple
            _fileListBox.HorizontalScrollbar = False

            ' Add the "OK" Button
            _okButton = New Button()
            _okButton.Text = "OK"
            _okButton.Size = New Size(44, 76)
            _okButton.Location = New Point(831, 834)
            _okButton.DialogResult = System.Windows.Forms.DialogResult.OK
            AddHandler _okButton.Click, AddressOf BtnOK_Click
            ' Add the "Cancel" Button
            _cancelButton = New Button()
            _cancelButton.Text = "Cancel"
            _cancelButton.Size = New Size(45, 76)
            _cancelButton.Location = New Point(808, 834)
            _cancelButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
            ' Add all controls to form
            Me.Controls.AddRange(New Control() {_summaryLabel, _selectAllCheckBox, _fileListBox, _okButton, _cancelButton})
            ' Set accept/cancel buttons
            Me.AcceptButton = _okButton
            Me.CancelButton = _cancelButton
        End Sub

    End Class
End Module
