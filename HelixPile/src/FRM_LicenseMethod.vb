''' <summary>
''' Modal picker for an integer from 0 to 3: the constructor unchecks option controls based on the
''' incoming value, blocks in ShowDialog, then copies the checked option into VAL only if the OK
''' handler set GetVals.
''' </summary>
Public Class FRM_LicenseMethod

    Public VAL As Int32
    Public GetVals As Boolean
    Public Sub New(ByRef MyVal As Int32)
        InitializeComponent()
        Select Case MyVal
            Case 0
                OptionOne.Checked = False
                OtherOptionsCheck.Checked = False
            Case 2
                OptionThree.Checked = False
                OtherOptionsCheck.Checked = False
            Case 1
                OptionZero.Checked = False
                OtherOptionsCheck.Checked = False
            Case 3
                OptionTwo.Checked = False
        End Select
        ' Without OK, GetVals stays False and VAL keeps this incoming value.
        VAL = MyVal
        Me.ShowDialog()
        If GetVals Then
            ' Later checks overwrite earlier ones, so OptionTwo wins if several are checked.
            If OptionOne.Checked Then VAL = 1
            If OptionZero.Checked Then VAL = 0
            If OptionThree.Checked Then VAL = 3
            If OptionTwo.Checked Then VAL = 2
        End If
    End Sub
    Private Sub BTN_OK_Click(a As Object, b As EventArgs) Handles OkButton.Click
        GetVals = True
        ' Hiding ends ShowDialog without closing the form, so the constructor can still read the
        ' controls afterwards.
        Me.Hide()
    End Sub


    Private Sub CHK_OtherOptions_CheckedChanged(sender As Object, e As EventArgs) Handles OtherOptionsCheck.CheckedChanged
        ' OptionTwo stays visible whatever the checkbox state.
        OptionOne.Visible = OtherOptionsCheck.Checked
        OptionZero.Visible = OtherOptionsCheck.Checked
        OptionThree.Visible = OtherOptionsCheck.Checked
    End Sub


End Class
