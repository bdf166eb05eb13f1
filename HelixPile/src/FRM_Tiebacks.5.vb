Option Strict Off
Option Explicit On

Partial Public Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form
    ' the density the grout multipliers are told against (the form's density labels read "Water Density")
    Private ReadOnly mc As String = "water"
    ' pile type of a tieback pull-out element, numbered after Helical_Pile's general types (0 pile, 1 helical, 2 stone column)
    Private Enum eObjType As Integer
        TBPull = 3
    End Enum

#Region "Check and set"

    Private Sub TXT_FSgeo_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FsGeoBox.Validated

        Dim tagText As String
        Dim tiebackIndex As Integer
        Dim value As Double

        ' Clearing the error provider removes any message left on the box by an earlier failed
        ' Validating pass.
        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

        ' SelectedIndex decides which element of _tiebacks receives the edit, so the stored value
        ' follows whichever tieback is highlighted in TiebackList.
        tiebackIndex = TiebackList.SelectedIndex

        value = CType(sender.text(), Double)

        Try

            ' The factor is clamped to at least 1 and written back to the box, so the display
            ' matches what was stored. For example, an entry of 0.8 is stored as 1 and the box
            ' shows "1", while 2.5 is kept as entered.
            _tiebacks(tiebackIndex).GeoSafetyFactor = Math.Max(value, 1)
            FsGeoBox.Text = CStr(_tiebacks(tiebackIndex).GeoSafetyFactor)

        Catch ex As Exception


        End Try

    End Sub
    ''' <summary>
    ''' Each Validating handler in this region follows the same pattern. Any exception raised by the
    ''' checks sets e.Cancel, which keeps focus in the box and stops the matching Validated handler
    ''' from running. The exception message is then shown beside the control through ErrorDisplay.
    ''' </summary>
    Private Sub TXT_FSgeo_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FsGeoBox.Validating

        Try


            ' ValidatePositiveNumber signals a rejected entry by throwing, and the message it
            ' throws becomes the error text shown on the box.
            ValidatePositiveNumber(sender)

        Catch ex As Exception

            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try

    End Sub



    ''' <summary>
    ''' Stores the entry as AdhesionAtLimit1 on the selected tieback. If the text does not convert,
    ''' the empty Catch leaves the previous value on the tieback.
    ''' </summary>
    Private Sub TXT_CA1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ca1TextBox.Validated

        Dim tagText As String
        Dim tiebackIndex As Integer
        Dim value As Double

        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

        tiebackIndex = TiebackList.SelectedIndex

        Try

            value = CType(sender.text(), Double)

            _tiebacks(tiebackIndex).AdhesionAtLimit1 = value

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Accepts entries that pass ValidatePositiveNumber and are no greater than 1; exactly 1 passes
    ''' because the test is strictly greater than. For example, 0.75 is accepted, while 1.2 is
    ''' rejected with "Entry must be less than unity."
    ''' </summary>
    Private Sub TXT_CA1_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Ca1TextBox.Validating

        Try

            ValidatePositiveNumber(sender)

            If CDbl(sender.Text) > 1 Then

                Throw New Exception("Entry must be less than unity.")

            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Works like the Ca1 handler, but the target is AdhesionAtLimit2.
    ''' </summary>
    Private Sub TXT_CA2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ca2TextBox.Validated

        Dim tagText As String
        Dim tiebackIndex As Integer
        Dim value As Double

        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

        tiebackIndex = TiebackList.SelectedIndex

        Try

            value = CType(sender.text(), Double)

            _tiebacks(tiebackIndex).AdhesionAtLimit2 = value

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same bounds as the Ca1 box: positive and not above 1.
    ''' </summary>
    Private Sub TXT_CA2_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Ca2TextBox.Validating

        Try

            ValidatePositiveNumber(sender)

            If CDbl(sender.Text) > 1 Then

                Throw New Exception("Entry must be less than unity.")

            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Stores the entry as DFRmult on the selected tieback; text that does not convert is ignored.
    ''' </summary>
    Private Sub TXT_DFRDENS_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DfrdensTextBox.Validated

        Dim tagText As String
        Dim tiebackIndex As Integer
        Dim value As Double


        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

        tiebackIndex = TiebackList.SelectedIndex

        Try

            value = CType(sender.text(), Double)

            _tiebacks(tiebackIndex).DFRmult = value

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Values above 100 are not rejected outright. The user is asked with OK/Cancel: OK keeps the
    ''' value, and Cancel throws the message, which cancels validation and leaves it as the box's
    ''' error. For example, 150 prompts, while 100 passes silently.
    ''' </summary>
    Private Sub TXT_DFRDENS_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DfrdensTextBox.Validating

        Try

            ValidatePositiveNumber(sender)
            Dim factor As Double
            Dim msg As String
            factor = CType(sender.text(), Double)

            If factor > 100 Then

                msg = "Value is very high, above 100" & vbCrLf
                ' mc supplies the name of the reference density inside the message text.
                msg += "Are you crazy? u dense? " & factor & " times the " & mc & " density???"

                If MsgBox(msg, MsgBoxStyle.OkCancel, "alert") <> vbOK Then

                    Throw New Exception(msg)

                End If

            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Stores the entry as Cmult on the selected tieback; text that does not convert is ignored.
    ''' </summary>
    Private Sub TXT_CDENS_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CdensTextBox.Validated

        Dim tagText As String
        Dim tiebackIndex As Integer
        Dim value As Double


        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

        tiebackIndex = TiebackList.SelectedIndex

        Try

            value = CType(sender.text(), Double)

            _tiebacks(tiebackIndex).Cmult = value

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies the same confirm-above-100 rule as DfrdensTextBox.
    ''' </summary>
    Private Sub TXT_CDENS_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CdensTextBox.Validating

        Try

            ValidatePositiveNumber(sender)
            Dim factor As Double
            Dim msg As String
            factor = CType(sender.text(), Double)

            If factor > 100 Then

                msg = "Value is very high, above 100" & vbCrLf
                msg += "Are you crazy? u dense? " & factor & " times the " & mc & " density???"

                If MsgBox(msg, MsgBoxStyle.OkCancel, "alert") <> vbOK Then

                    Throw New Exception(msg)

                End If

            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Clim1TextBox feeds the tieback's Clim1.
    ''' </summary>
    Private Sub TXT_Clim1_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clim1TextBox.Validated

        Dim tagText As String
        Dim tiebackIndex As Integer
        Dim value As Double

        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

        tiebackIndex = TiebackList.SelectedIndex

        Try

            value = CType(sender.text(), Double)

            _tiebacks(tiebackIndex).Clim1 = value

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The upper bound is read live from Clim1Box, which holds the tieback's Clim2. If that box's
    ''' text does not convert, CDbl throws and this entry is rejected with the conversion message.
    ''' For example, with Clim1Box at 40, an entry of 45 is rejected and 40 is accepted.
    ''' </summary>
    Private Sub TXT_Clim1_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Clim1TextBox.Validating

        Try

            Dim limit As Double

            limit = CDbl(Clim1Box.Text())


            ValidatePositiveNumber(sender)

            If CDbl(sender.Text) > limit Then

                Throw New Exception("Entry must be less than " & limit)

            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try

    End Sub
    ''' <summary>
    ''' Clim1Box holds Clim2, so its validated value is stored into Clim2 rather than Clim1.
    ''' </summary>
    Private Sub TXT_Clim2_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Clim1Box.Validated

        Dim tagText As String
        Dim tiebackIndex As Integer
        Dim value As Double

        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

        tiebackIndex = TiebackList.SelectedIndex

        Try

            value = CType(sender.text(), Double)

            _tiebacks(tiebackIndex).Clim2 = value

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' This check mirrors the one on Clim1TextBox: this box may not fall below Clim1TextBox.
    ''' Together the two checks keep Clim1 no greater than Clim2, and equal values pass both.
    ''' </summary>
    Private Sub TXT_Clim2_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Clim1Box.Validating

        Try

            Dim limit As Double

            limit = CDbl(Clim1TextBox.Text())

            ValidatePositiveNumber(sender)

            If CDbl(sender.Text) < limit Then

                Throw New Exception("Entry must be higher than " & limit)

            End If

        Catch ex As Exception

            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Only clears the error marker; this box's value is not stored on the tieback here.
    ''' </summary>
    Private Sub TXT_RED_LMax_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedLimitMaxBox.Validated

        Dim tagText As String

        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

    End Sub
    ''' <summary>
    ''' An entry below RedLMinBox is a hard error: the handler beeps, shows a message box, then
    ''' throws to cancel validation. Otherwise the entry is compared with two bounds from
    ''' NumericConstants, chosen by the project's unit system, and each bound only triggers an offer
    ''' to replace the entry.
    ''' </summary>
    Private Sub TXT_RED_LMax_Validating(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RedLimitMaxBox.Validating

        Dim msg As String
        Dim minimum, value As Double


        Try

            ValidatePositiveNumber(sender)

            value = CDbl(sender.text())
            minimum = CDbl(RedLMinBox.Text)

            If value < minimum Then
                msg = "Reduction length can not be less than minimum reduction"
                Beep()
                MsgBox(msg, MsgBoxStyle.OkOnly, "Input Error")

                Throw New Exception(msg)


            End If

            'check min value
            Dim CL1, cl2 As Double
            Dim unit As String

            ' Unit systems 1 and 2 pick different constant pairs and unit labels. For any other
            ' value, CL1 and cl2 keep their default of 0 and unit stays Nothing.
            If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 1 Then

                CL1 = NumericConstants.GetDouble(87)
                cl2 = NumericConstants.GetDouble(93)
                unit = "m"

            End If
            If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 2 Then

                CL1 = NumericConstants.GetDouble(377)
                cl2 = NumericConstants.GetDouble(101)
                unit = "ft"

            End If

            ' When the entry is above CL1, Yes replaces the box text with CL1, and No keeps the
            ' entry while validation still succeeds. Both checks compare the value read before any
            ' replacement.
            If value > CL1 Then

                msg = "WARNING: The solubility correlation is meant for fluids thicker than 33 ft." & vbNewLine & "Using a reduced depth lower than " & CL1 & " " & unit & "produces fluids below that depth are reported to be insoluble." & vbNewLine
                msg += "Press Ok to use reduced depth equal to " & CL1 & " " & unit & ", or cancel to keep the entered value."

                If MsgBox(msg, MsgBoxStyle.YesNo, "WARNING") = vbYes Then

                    sender.Text = CL1

                End If

            End If

            ' The lower-bound check works the same way: Yes replaces the text with cl2.
            If value < cl2 Then

                msg = "WARNING: The solubility correlation is meant for fluids thicker than 33 ft." & vbNewLine & "Using a reduced depth lower than " & cl2 & " " & unit & "produces fluids below that depth are reported to be insoluble." & vbNewLine
                msg += "Press Ok to use reduced depth equal to " & cl2 & " " & unit & ", or cancel to keep the entered value."

                If MsgBox(msg, MsgBoxStyle.YesNo, "WARNING") = vbYes Then

                    sender.Text = cl2

                End If
            End If


        Catch ex As Exception

            ' The exception here comes either from the min-length check or from a failed number
            ' conversion.
            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)

        End Try


    End Sub

    ''' <summary>
    ''' Only clears the error marker; nothing is stored on the tieback.
    ''' </summary>
    Private Sub TXT_RED_LMin_Validated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RedLMinBox.Validated

        Dim tagText As String

        ErrorDisplay.SetError(sender, "")

        tagText = CType(sender.Tag(), String)

    End Sub

#End Region

End Class
