Imports System.ComponentModel

Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs when focus leaves the top trapezoid box. A value that cannot be read and a value out of
    ''' range both end in the Catch, so each one puts its message on the error provider beside the
    ''' sender.
    ''' </summary>
    Private Sub TXT_EQ_TopTrap_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TopTrapTextBox.Validating
        Dim minValue As Double = NumericConstants.GetDouble(8)
        Dim maxValue As Double = NumericConstants.GetDouble(88)
        Try
            UnitConversions.ValidateNumber(sender)
            ' Reads a property of the sender by late binding, with the property name taken from
            ' the string table, and converts it with CDbl. Text that cannot convert throws here
            ' and never reaches the range test.
            Dim value As Double = CDbl(CallByName(sender, StringResources.Decode("", 59786), CallType.Get))
            ' Only values strictly below the minimum or above the maximum fail, so a value equal
            ' to either bound passes.
            If value < minValue Or value > maxValue Then
                Dim message As String = StringResources.Decode("", 61308) & minValue & StringResources.Decode("", 62955) & maxValue & StringResources.Decode("", 58167)
                MsgBox(message, CType(NumericConstants.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle & StringResources.Decode("", 57651))
                ' Throwing after the message box sends a range failure into the same Catch as a
                ' conversion failure, so the error provider shows the same text as the dialog.
                Throw New Exception(message)
            End If
        Catch ex As Exception
            e.Cancel = CBool(NumericConstants.GetInt(0))
            Me.ValidationProvider.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTN_Edit_CustomPress_Click(sender As Object, e As EventArgs) Handles CustomPressButton.Click

    End Sub



#Region "Custom Procedures"

    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The load handler sets the tracing switch from one table entry, and Form_VisibleChanged
        ' sets it again from another entry when the form is hidden.
        VoiceCommands.EnableTracing = CBool(NumericConstants.GetInt(0))
    End Sub

    ''' <summary>
    ''' Each flag starts False and changes only in a branch that assigns it. The four visibility
    ''' lines below therefore hide every panel the chosen case does not set, and index -1, index 4
    ''' or any index above 8 leaves all four flags unset.
    ''' </summary>
    Private Sub CBX_Method_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FactorComboBox.SelectedIndexChanged
        Dim Depthcalc As Boolean
        Dim Topbottomcalc As Boolean
        Dim Woodcalc As Boolean
        Dim Earthcalc As Boolean
        Select Case Me.FactorComboBox.SelectedIndex
            Case 0
                Depthcalc = CBool(NumericConstants.GetInt(0))
                RB_SemiRigid_CheckedChanged()
            Case 1
                RB_RichardsShi_CheckedChanged()
            Case 2
                RB_BuildingCode_CheckedChanged()
            Case 3
                ' Cases 3 and 6 run the same handler and set the same flag, so those two list
                ' entries behave alike here.
                Woodcalc = CBool(NumericConstants.GetInt(0))
                RB_WoodManual_CheckedChanged()
            Case 5
                Earthcalc = CBool(NumericConstants.GetInt(0))
                RB_MononobeOkabe_CheckedChanged()
            Case 6
                Woodcalc = CBool(NumericConstants.GetInt(0))
                RB_WoodManual_CheckedChanged()
            Case 7
                Topbottomcalc = CBool(NumericConstants.GetInt(0))
                RB_UserEQ()
            Case 8
                Earthcalc = CBool(NumericConstants.GetInt(0))
        End Select
        ' These lines run after every branch, including when no case matched, so panel visibility
        ' always follows the latest selection.
        Me.RightPanel.Visible = Depthcalc
        Me.TrapezoidGroupBox.Visible = Earthcalc
        Me.CustomPressButton.Visible = Topbottomcalc
        Me.ParametersGroup.Visible = Woodcalc
    End Sub

    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Only the change to invisible, as on Hide, touches the switch; becoming visible again
        ' leaves it as it was.
        If Me.Visible = False Then
            VoiceCommands.EnableTracing = CBool(NumericConstants.GetInt(1))
        End If
    End Sub

#End Region

End Class
