''' <summary>
''' Dialog that labels each of its six rows with the project model's GeneralInfo.pan value; either
''' button closes it.
''' </summary>
Public Class FRM_cutSectionLine
    Private _projectModel As CountryLookup.ProjectModel

    Friend Sub New(ByRef projectModel As CountryLookup.ProjectModel)
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        _projectModel = projectModel
        ' Labels are filled once here, so later changes to the model's pan won't show while the
        ' form is open.
        RowOneRightLabel.Text = projectModel.GeneralInfo.pan
        RowSixRightLabel.Text = projectModel.GeneralInfo.pan
        RowFourRightLabel.Text = projectModel.GeneralInfo.pan
        RowFiveRightLabel.Text = projectModel.GeneralInfo.pan
        RowTwoRightLabel.Text = projectModel.GeneralInfo.pan
        RowThreeRightLabel.Text = projectModel.GeneralInfo.pan

    End Sub

    Private Sub BTN_ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click


        Me.Close()
    End Sub

    Private Sub BTN_cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub
End Class
