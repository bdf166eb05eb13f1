Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    'Erforderlich für den Windows Form-Designer

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' When analysis has already run, OK only goes ahead after the user confirms a warning;
        ' without analysis, GetValues is set True and the form hides straight away.
        If UnitConversions.IsCalculated Then
            Dim Msg As String = "Support modification is not possible after analysis."
            Msg = Msg & vbCr & vbCr

            Dim Title As String = UnitConversions.AppTitle & " already analyzed"
            ' With no stages, only the message text changes: both branches build the same title.
            If UnitConversions.StageCount = 0 Then
                Title = UnitConversions.AppTitle & " already analyzed"
                Msg = "All support groups are affected after analysis."
                Msg = Msg & vbCr & vbCr
            End If
            Dim Style = MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation
            Dim Response = MsgBox(Msg, Style, Title)
            ' GetValues is cleared only when the user picks OK; Cancel leaves it at whatever value
            ' it had before the click.
            If Response = vbOK Then
                GetValues = False
            End If
        Else
            GetValues = True

        End If
        ' Hide, not Close, keeps the form object and its control values alive for the caller on
        ' every path.
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Cancel hides the form without touching GetValues.
        Me.Hide()
    End Sub
End Class
