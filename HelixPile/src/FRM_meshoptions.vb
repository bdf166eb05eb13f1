''' <summary>
''' Lets the user set mesh sizes on a design section. The constructor keeps the section and copies
''' its values into the controls; OK converts the text back and writes it to the same object, and
''' Cancel closes without writing. Validating handlers reset bad entries to defaults when focus
''' leaves a box.
''' </summary>
Public Class FRM_meshoptions
    Dim meshSettings As SummaryTableBuilder.DesignSection
    Friend Sub New(ByRef settings As SummaryTableBuilder.DesignSection)
        InitializeComponent()
        Me.meshSettings = settings
        Call uploadtoForm()
    End Sub
    Public Sub uploadtoForm()
        UserMeshCheckBox.Checked = Me.meshSettings.userMesh
        SoilFemTextBox.Text = Me.meshSettings.meshSoilFEM
        NpileFemTextBox.Text = Me.meshSettings.meshNpileFEM
        NpilePyTextBox.Text = Me.meshSettings.meshNpilePY
        RaftFemTextBox.Text = Me.meshSettings.meshraftFEM
        RefinementComboBox.SelectedIndex = Me.meshSettings.meshrefinement
        ' The soil size label shows the project's unit text.
        SoilUnitLabel.Text = CountryLookup.GeneralInfo().pan
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As System.EventArgs) Handles OkButton.Click
        Me.meshSettings.userMesh = UserMeshCheckBox.Checked
        ' CDbl and CInt throw on non-numeric text; the Validating handlers below replace such text
        ' when focus leaves a box.
        Me.meshSettings.meshSoilFEM = CDbl(SoilFemTextBox.Text)
        Me.meshSettings.meshNpileFEM = CInt(NpileFemTextBox.Text)
        Me.meshSettings.meshNpilePY = CInt(NpilePyTextBox.Text)
        Me.meshSettings.meshraftFEM = CDbl(RaftFemTextBox.Text)
        Me.meshSettings.meshrefinement = RefinementComboBox.SelectedIndex
        Me.Close()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As System.EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Accepts only positive whole numbers: "-3" or "2.5" is replaced by 2, and non-numeric text
    ''' also becomes 2, each with a critical message box.
    ''' </summary>
    Private Sub validateTextNpilePY(sender As Object, e As System.EventArgs) Handles NpilePyTextBox.Validating
        If (IsNumeric(sender.Text)) Then
            If (sender.Text <= 0 Or Integer.TryParse(sender.Text, Nothing) = False) Then
                sender.Text = 2
                MsgBox("Nem létezõ szám!", MsgBoxStyle.Critical)
            End If
        Else
            sender.Text = 2
            MsgBox("Ne adj meg szöveget!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Same rule as the NpilePy box, with 25 as the fallback.
    ''' </summary>
    Private Sub validateTextNpileFEM(sender As Object, e As System.EventArgs) Handles NpileFemTextBox.Validating
        If (IsNumeric(sender.Text)) Then
            If (sender.Text <= 0 Or Integer.TryParse(sender.Text, Nothing) = False) Then
                sender.Text = 25
                MsgBox("Nem létezõ szám!", MsgBoxStyle.Critical)
            End If
        Else
            sender.Text = 25
            MsgBox("Ne adj meg szöveget!", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Decimals are allowed here: "0.5" is kept, while "0" or non-numeric text becomes 1.
    ''' </summary>
    Private Sub validateTextsoilFEM(sender As Object, e As System.EventArgs) Handles SoilFemTextBox.Validating
        If (IsNumeric(sender.Text)) Then
            If (sender.Text <= 0) Then
                sender.Text = 1
                MsgBox("Nem létezõ szám!", MsgBoxStyle.Critical)
            End If
        Else
            sender.Text = 1
            MsgBox("Ne adj meg szöveget!", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub CHKB_UserMesh_CheckedChanged(sender As Object, e As EventArgs) Handles UserMeshCheckBox.CheckedChanged
        ' A user mesh enables the manual size groups and disables the automatic refinement choice;
        ' unchecking reverses both.
        PyGroup.Enabled = UserMeshCheckBox.Checked
        FemGroup.Enabled = UserMeshCheckBox.Checked
        RefinementComboBox.Enabled = (UserMeshCheckBox.Checked = False)
    End Sub

    Private Sub validateTextsoilFEM(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SoilFemTextBox.Validating

    End Sub


End Class
