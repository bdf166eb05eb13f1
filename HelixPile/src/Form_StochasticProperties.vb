''' <summary>
''' Dialog holding a sampling-point count in samplingtemp, seeded from the constructor argument; OK
''' replaces it only with a numeric entry above 8 and then closes, while Cancel keeps it.
''' </summary>
Public Class Form_StochasticProperties
    Public samplingtemp As Integer
    Public Sub New(ByRef SamplingPoints As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        ThirdSamplingOption.Checked = False
        ReuseOptionCheckBox.Checked = False
        SamplingPointsOptionB.Checked = False
        samplingtemp = SamplingPoints
    End Sub

    Private Sub Ok_Click(ByVal a As Object, ByVal b As EventArgs) Handles OkButton.Click
        If IsNumeric(SamplingPointsTextBox.Text) Then
            ' Text is converted for the comparison, so "9" is accepted, while "8" or a non-numeric
            ' entry leaves the earlier value unchanged.
            If SamplingPointsTextBox.Text > 8 Then
                samplingtemp = SamplingPointsTextBox.Text
            End If
        End If
        Close()
    End Sub

    Private Sub Cancel_Click(ByVal a As Object, ByVal b As EventArgs) Handles CancelButton.Click
        Close()
    End Sub
End Class
