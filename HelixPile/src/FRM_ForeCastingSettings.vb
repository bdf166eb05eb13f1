''' <summary>
''' A modal dialog that edits a SoilParametersGeneration object's forecasting settings in place. The
''' constructor copies the fields into the controls, shows the dialog and, only if OK was pressed,
''' writes the control values back. Under unit system 1 the maximum distance is converted from
''' kilometres to feet for display and back again on save.
''' </summary>
Public Class FRM_ForeCastingSettings
    ''' <summary>
    ''' Only the OK handler sets this, so after Cancel or closing the form SoilParams stays
    ''' unchanged.
    ''' </summary>
    Public GetVals As Boolean
    ' Kilometres in a foot: the distance is shown in feet under unit system 1.
    Private Const lenFt As Double = 0.0003048

    Friend Sub New(ByRef SoilParams As SoilParametersGeneration)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


        Me.SimilarityModeComboBox.SelectedIndex = SoilParams.similarityMode - 1
        ToleranceCheckBox.Checked = SoilParams.ControlSuWithinToleranceValues
        ToleranceTextBox.Text = SoilParams.ToleranceForSuGoodData
        ExactPileTypeCheckBox.Checked = SoilParams.AllowOnlyExactPileType
        LimitDistanceCheckBox.Checked = SoilParams.LimitDistance


        If MOD_3D_Project.PROJECT3D.GeneralInfo.UnitSystem = 1 Then
            ' Example: 1 km / 0.0003048 is about 3280.84, shown as 3281 ft.
            Dim MaxDistance As Double = Math.Round(SoilParams.MaxDistanceKM / lenFt, 0)
            Me.MaxDistanceTextBox.Text = MaxDistance
        Else
            Me.MaxDistanceTextBox.Text = SoilParams.MaxDistanceKM
        End If


        UserCertComboBox.SelectedIndex = SoilParams.UserCert
        ' ShowDialog blocks until a button handler hides the form.
        Me.ShowDialog()

        If GetVals Then
            SoilParams.similarityMode = SimilarityModeComboBox.SelectedIndex + 1

            SoilParams.ControlSuWithinToleranceValues = ToleranceCheckBox.Checked
            ' Text converts implicitly, so text that isn't a number raises an exception here.
            SoilParams.ToleranceForSuGoodData = ToleranceTextBox.Text
            SoilParams.AllowOnlyExactPileType = ExactPileTypeCheckBox.Checked

            If MOD_3D_Project.PROJECT3D.GeneralInfo.UnitSystem = 1 Then
                Dim MaxDistance As Double = Me.MaxDistanceTextBox.Text
                ' Example: 3281 ft × 0.0003048 is about 1.00005 km, so the rounding on load can
                ' shift the stored value slightly.
                SoilParams.MaxDistanceKM = MaxDistance * lenFt
            Else
                SoilParams.MaxDistanceKM = Me.MaxDistanceTextBox.Text
            End If

            SoilParams.LimitDistance = LimitDistanceCheckBox.Checked

            SoilParams.UserCert = UserCertComboBox.SelectedIndex

        End If
    End Sub

    Private Sub CHK_LimitStrenths_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToleranceCheckBox.CheckedChanged
        ' This only toggles visibility, and the tolerance is saved on OK either way.
        TolerancePanel.Visible = ToleranceCheckBox.Checked
        Exit Sub
    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' Hide rather than Close keeps the controls readable after ShowDialog returns.
        GetVals = True

        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        Me.Hide()
    End Sub

    Private Sub CHK_LimitDistance_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LimitDistanceCheckBox.CheckedChanged
        DistancePanel.Visible = LimitDistanceCheckBox.Checked
        Exit Sub
    End Sub

End Class
