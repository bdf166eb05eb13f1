Imports System.ComponentModel
Imports System.Globalization.CultureInfo
Imports System.Math

Partial Public Class FRM_HelicalPileSupport
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer

    Private Sub TXT_ShaftGroutOffset_Validating(sender As Object, e As CancelEventArgs) Handles ShaftGroutOffsetTextBox.Validating
        ' Rejects a negative or non-numeric offset through ValidatePositiveNumber, then caps it at
        ' the sum of the fixed and free lengths; any exception lands in the Catch, which marks the
        ' box with its message.
        Try
            ValidatePositiveNumber(sender)
            ' Late-bound conversion of the text to Double; text that is not numeric throws here
            ' and reaches the Catch.
            Dim enteredValue As Double = sender.Text()
            Dim titleText As String = UnitConversions.AppTitle & ""
            If ModMain.LangNumber = 0 Then
                titleText = UnitConversions.AppTitle & "D"
            End If
            Dim msg780 As String
            ' The cap is FixedLengthTextBox plus FreeLengthTextBox2, rounded to 3 places: with
            ' 4.25 and 2.5 it is 6.75, and an entered 7 is reported and replaced by 6.75. Either
            ' length box being non-numeric throws here, and the offset box is the one that shows
            ' that error.
            Dim rr = Math.Round(CDbl(FixedLengthTextBox.Text) + CDbl(FreeLengthTextBox2.Text), 3)
            If enteredValue > rr Then
                msg780 = "The dregout shaft grout offset cannot be grater than the outer diameter of the shaft grout = " & rr & ", " & CountryLookup.GeneralInfo.UnitFL
                If ModMain.LangNumber = 0 Then
                    msg780 = "The dregout shaft grout offset cannot be grater than the outer diameter of the shaft grout = " & rr & ", " & CountryLookup.GeneralInfo.UnitFL
                End If
                MsgBox(msg780, vbExclamation)
                ' The entry is overwritten with the cap rather than refused, so after the warning
                ' the offset left in the box does not exceed the cap.
                ShaftGroutOffsetTextBox.Text = rr
            End If
        Catch ex As Exception
            ' Cancel 0 is False in VB, so an invalid entry does not hold focus; the message is
            ' only attached to the box through ValidationErrors.
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_K_Validated(sender As Object, e As EventArgs)
        ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_K_Validating(sender As Object, e As CancelEventArgs)
        Try
            ValidateNumber(sender)
            ' The text is compared to 8 through late-bound conversion to a number: 7.5 throws the
            ' message, while 8 passes.
            If sender.Text() < 8 Then
                Throw New Exception("The Shear Wave Velocity must be equal or greater than 8 (m/sec)")
            End If

        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Prestress_Validated(sender As Object, e As EventArgs)
        ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_Prestress_Validating(sender As Object, e As CancelEventArgs)
        Try
            ValidateNumber(sender)
            Dim enteredValue As Double = sender.Text()
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr1_Validated(sender As Object, e As EventArgs) Handles MinStageBox.Validated
        ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Checks the first stage of a range whose last stage is in MaxStageBox; this handler and the
    ''' one for MaxStageBox each read the other box.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(sender As Object, e As CancelEventArgs) Handles MinStageBox.Validating
        Try
            ValidatePositiveNumber(sender)
            ' Assigning the text to an Integer rounds it (2.6 becomes 3), and the next line writes
            ' the rounded value back, so a box that passes holds a whole number.
            Dim first_vv As Integer = sender.Text
            sender.Text = first_vv
            Dim stages = CInt(MaxStageBox.Text)
            ' The upper limit is the larger of MaxStageBox and the stage count of the design
            ' section at RowCount: with 5 and 8, the first stage may be 1 to 8. A non-numeric
            ' MaxStageBox throws here, so the first-stage box is the one flagged.
            stages = Max(stages, CountryLookup.DesignSections(RowCount).Nstages)
            Dim MinSec As Integer = 1
            If first_vv < MinSec Or first_vv > stages Then
                Throw New Exception("The first External Loading Stage shoul be a positive number between " & MinSec & " and " & stages)
            End If
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr2_Validated(sender As Object, e As EventArgs) Handles MaxStageBox.Validated
        ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_Pr2_Validating(sender As Object, e As CancelEventArgs) Handles MaxStageBox.Validating
        Try
            ValidatePositiveNumber(sender)
            ' Rounded and written back the same way as the first-stage box.
            Dim first_vv As Integer = sender.Text
            sender.Text = first_vv
            ' Here the upper limit is the section's stage count alone, and the lower limit is
            ' MinStageBox raised to at least 1: with MinStageBox 3 and 6 stages, 3 to 6 are
            ' accepted and 2 is reported.
            Dim stages = CountryLookup.DesignSections(RowCount).Nstages
            Dim MinSec As Integer = CInt(MinStageBox.Text)
            MinSec = Max(1, MinSec)
            If first_vv < MinSec Or first_vv > stages Then
                Throw New Exception("The Thermal Loading Stage shoul be a positive number between " & MinSec & " and " & stages)
            End If
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_LuH_Validated(sender As Object, e As EventArgs) Handles TXT_LuH.Validated
        ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_LuH_Validating(sender As Object, e As CancelEventArgs) Handles TXT_LuH.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim enteredValue As Double = sender.Text()
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_LuV_Validated(sender As Object, e As EventArgs) Handles TXT_LuV.Validated
        ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_LuV_Validating(sender As Object, e As CancelEventArgs) Handles TXT_LuV.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim enteredValue As Double = sender.Text()
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Angle_Validated(sender As Object, e As EventArgs) Handles AngleTextBox.Validated
        ValidationErrors.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' Accepts installation angles of 8 to 90 degrees; outside that range the message is shown in a
    ''' box and also thrown, so the box is marked as well.
    ''' </summary>
    Private Sub TXT_Angle_Validating(sender As Object, e As CancelEventArgs) Handles AngleTextBox.Validating
        Dim xp As Double
        Dim mina As Double = 8
        Dim maxa As Double = 90
        Try
            ValidateNumber(sender)
            xp = sender.Text
            If xp < mina Or xp > maxa Then
                Dim msg070 As String = "The installation angle of the helical pile should be between " & mina & " and " & maxa & " Degrees"
                MsgBox(msg070, , "Invalid Number")
                Throw New Exception(msg070)
            End If
            ' Of the accepted range, only angles above 88 reach this notice: 89 asks for consent,
            ' and answering No throws so that the box is marked with the short message.
            If xp > 88 And xp < 324 Then
                If MsgBox("This application is designed to design a helical pile installed in a vertical orientation. The forces will be applied always at the bottom of grout sleeve. We strongly recommend that the user follow this design orientation. Using ElleVo to design horizontal or obtuse installation angles is NOT recommended and is done by the user’s consent." & vbCr & vbCr &
                              "Click Yes to approve and continue." & vbCr & "Click No to cancel." & vbCr & vbCr, vbYesNo + vbCritical, "Important Notice!") <> MsgBoxResult.Yes Then Throw New Exception("Invalid the installation angle!")
            End If
            If xp > 479 And xp < 722 Then
                If MsgBox("This application is designed to design a helical pile installed in a vertical orientation. The forces will be applied always at the bottom of grout sleeve. We strongly recommend that the user follow this design orientation. Using ElleVo to design horizontal or obtuse installation angles is NOT recommended and is done by the user’s consent." & vbCr & vbCr &
                              "Click Yes to approve and continue." & vbCr & "Click No to cancel." & vbCr & vbCr, vbYesNo + vbCritical, "Important Notice!") <> MsgBoxResult.Yes Then Throw New Exception("Invalid the installation angle!")
            End If
            If xp > 723 And xp < 724 Then
                If MsgBox("This application is designed to design a helical pile installed in a vertical orientation. The forces will be applied always at the bottom of grout sleeve. We strongly recommend that the user follow this design orientation. Using ElleVo to design horizontal or obtuse installation angles is NOT recommended and is done by the user’s consent." & vbCr & vbCr &
                              "Click Yes to approve and continue." & vbCr & "Click No to cancel." & vbCr & vbCr, vbYesNo + vbCritical, "Important Notice!") <> MsgBoxResult.Yes Then Throw New Exception("Invalid the installation angle!")
            End If
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Rfix_Validated(sender As Object, e As EventArgs)
        ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_Rfix_Validating(sender As Object, e As CancelEventArgs)
        ' maxR works out to 288 (0.8 times 360) and maxAllowedR is 88; an entry below minR 8 is
        ' refused, while an entry above 88 or below 288 is offered a replacement instead of an
        ' error.
        Dim maxR = 0.8 * 360
        Dim minR = 8
        Dim maxAllowedR = 88
        Dim xp As Double

        Try
            ValidateNumber(sender)
            xp = sender.Text
            If xp < minR Then
                Dim msg080 As String = "The radius of curvature of helical pile should be between " & minR & " and " & maxAllowedR & "! " & CountryLookup.GeneralInfo.UnitFL
                MsgBox(msg080, 16, "Invalid Number")
                Throw New Exception(msg080)
            End If
            ' Answering Yes overwrites the box with 88; answering No keeps the entry and sets no
            ' error.
            If xp > maxAllowedR Then
                Dim msg080 As String = "The radius of curvature of helical pile should be between " & maxR & " and " & maxAllowedR & "! " & CountryLookup.GeneralInfo.UnitFL _
                                       & vbCr & "Do you prefer to use the maximum value for the radius of curvature of the helical pile?"
                If MsgBox(msg080, 256 + vbYesNo, "Invalid Number") = MsgBoxResult.Yes Then
                    sender.Text = maxAllowedR
                End If
            End If
            ' This test reads xp, the value as entered, not any text written by the prompt above:
            ' an entry of 100 gets both prompts and Yes to each leaves 288, while an entry of 50
            ' gets only this one.
            If xp < maxR Then
                Dim msg080 As String = "The radius of curvature of helical pile should be between " & maxR & " and " & maxAllowedR & "! " & CountryLookup.GeneralInfo.UnitFL _
                                       & vbCr & "Do you prefer to use the maximum value for the radius of curvature of the helical pile?"
                If MsgBox(msg080, 256 + vbYesNo, "Invalid Number") = MsgBoxResult.Yes Then
                    sender.Text = maxR
                End If
            End If
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_wL_e_Validated(sender As Object, e As EventArgs)
        ValidationErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_wL_Validating(sender As Object, e As CancelEventArgs)
        Try
            ValidateNumber(sender)
            Dim enteredValue As Double = sender.Text()
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_thermal_Validating(sender As Object, e As CancelEventArgs)
        Try
            ValidateNumber(sender)
            Dim enteredValue As Double = sender.Text()
        Catch ex As Exception
            e.Cancel = 0
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Runs only when validation was not cancelled; the grout diameter is raised to at least the Dp
    ''' of the anchor picked in AnchorComboBox: with Dp 0.3, an entry of 0.25 becomes 0.3, while 0.4
    ''' stays.
    ''' </summary>
    Private Sub TXT_Dgrout_Validated(sender As Object, e As EventArgs) Handles DgroutBox.Validated
        Dim DD, D2 As Double
        DD = CountryLookup.HelicalAnchors(AnchorComboBox.SelectedIndex).Dp
        D2 = CDbl(DgroutBox.Text)
        DD = Max(DD, D2)
        DgroutBox.Text = DD

        ValidationErrors.SetError(sender, "")
    End Sub
End Class
