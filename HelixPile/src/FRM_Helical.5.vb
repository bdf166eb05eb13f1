Partial Public Class FRM_Helical
    Inherits Form

    ''' <summary>
    ''' Stores the helix diameter Dh of the current plate (_pointIndex) and can recompute that
    ''' plate's effective area from it. The Text string is converted implicitly on assignment.
    ''' </summary>
    Private Sub TXT_Dhelix_Validated(sender As Object, e As EventArgs) Handles HelixNameBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex
        ' The old value is kept so the recalculation prompt appears only for an actual change.
        Dim oldvalue = _sections(id).MyPlates(_pointIndex).Dh
        _sections(id).MyPlates(_pointIndex).Dh = sender.Text

        If oldvalue <> _sections(id).MyPlates(_pointIndex).Dh Then
            Dim response As MsgBoxResult = MsgBox("Helix Diameter (Dh) has been changed." & vbNewLine & "The area of the helix should be recalculated", MsgBoxStyle.YesNo, "Helix Pile Options have been changed")

            If response = MsgBoxResult.Yes Then
                ' Effective area = π · Abar² · (Dh² − Dp²). Example with Abar = 0.5, Dh = 10 and
                ' Dp = 3: π · 0.25 · (100 − 9) ≈ 71.47. The Validating bounds require Dh ≥
                ' 1.25·Dp, which keeps the bracket positive.
                _sections(id).MyPlates(_pointIndex).AhelixEffective = Math.PI * ((MOD_3D_Project.GeneralInfo.Abar ^ 2) * ((_sections(id).MyPlates(_pointIndex).Dh ^ 2) - (_sections(id).Dp ^ 2)))

                ' Rounding digits are ndec + 1, plus two more when UnitSystem is above 1. With
                ' ndec = 2 that gives 3 digits, or 5.
                Dim _nd As Integer = MOD_3D_Project.GeneralInfo.ndec + 1
                If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then
                    _nd = _nd + 2
                End If

                _sections(id).MyPlates(_pointIndex).AhelixEffective = Math.Round(_sections(id).MyPlates(_pointIndex).AhelixEffective, _nd)

                ' Shows the rounded area in EffectiveHelixBox so that the box and the stored plate
                ' value agree.
                EffectiveHelixBox.Text = _sections(id).MyPlates(_pointIndex).AhelixEffective
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dh must lie between 1.25·Dp and 6·Dp of the selected section; with Dp = 3 the accepted range
    ''' is 3.75 to 18. A value outside the range cancels the focus change and shows the message.
    ''' </summary>
    Private Sub TXT_Dhelix_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles HelixNameBox.Validating
        Try
            Dim id As Integer = SectionList.SelectedIndex
            'Validate the input value=============================================================
            'Set bounds
            Dim lb As Double = 1.25 * _sections(id).Dp
            Dim ub As Double = 6.0 * _sections(id).Dp

            'Validating input value
            UnitConversions.ValidateNumber(sender, lb, ub, MOD_3D_Project.Project3D.GeneralInfo.d)
            '=====================================================================================
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the pitch of the current plate without recomputing anything.
    ''' </summary>
    Private Sub TXT_Pitch_Validated(sender As Object, e As EventArgs) Handles PitchBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex
        Dim oldvalue = _sections(id).MyPlates(_pointIndex).Pitch
        _sections(id).MyPlates(_pointIndex).Pitch = sender.Text
    End Sub

    ''' <summary>
    ''' Pitch is accepted from 0.2 up to twice the stored Dh of the current plate, so a new Dh must
    ''' be validated before this limit reflects it. Example: Dh = 10 allows 0.2 to 20.
    ''' </summary>
    Private Sub TXT_pitch_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PitchBox.Validating
        Try
            Dim id As Integer = SectionList.SelectedIndex
            'Validate the input value=============================================================
            'Set bounds
            Dim lb As Double = 0.2
            Dim ub As Double = 2 * _sections(id).MyPlates(_pointIndex).Dh

            'Validating input value
            UnitConversions.ValidateNumber(sender, lb, ub, MOD_3D_Project.Project3D.GeneralInfo.d)
            '=====================================================================================
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the spacing S of the current plate.
    ''' </summary>
    Private Sub TXT_s_Validated(sender As Object, e As EventArgs) Handles SBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex
        Dim oldvalue = _sections(id).MyPlates(_pointIndex).S
        _sections(id).MyPlates(_pointIndex).S = sender.Text
    End Sub

    ''' <summary>
    ''' The spacing bounds are advisory. A value outside them only triggers a Yes/No suggestion, and
    ''' Cancel is set only when ValidatePositiveNumber throws.
    ''' </summary>
    Private Sub TXT_s_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles SBox.Validating
        Try
            Dim id As Integer = SectionList.SelectedIndex
            'Validate the input value=============================================================
            'Set bounds
            Dim lb As Double = 5
            Dim ub As Double = 50
            ' When UnitSystem is above 1, the base range 15 to 155 is scaled by UnitConvert(1).L /
            ' UnitConvert(UnitSystem − 1).L. For UnitSystem = 2 that ratio is 1, so the range
            ' stays 15 to 155; otherwise 5 to 50 is used unscaled.
            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then
                ub = 155
                lb = 15
                ub = ub * ModMain.UnitConvert(1).L / ModMain.UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).L
                lb = lb * ModMain.UnitConvert(1).L / ModMain.UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).L
            End If

            'Validating input value
            UnitConversions.ValidatePositiveNumber(sender)
            Dim UserValue As Double = sender.Text
            If lb > UserValue Then
                Dim response As MsgBoxResult = MsgBox("The value of " & lb & " " & MOD_3D_Project.GeneralInfo.pan & " for the spacing is recommended" & vbNewLine & "Do you want to change it?", MsgBoxStyle.YesNo, "Helix Pile Options have been changed")
                If response = MsgBoxResult.Yes Then
                    ' Replacing Text here means the following Validated handler stores the
                    ' suggested bound instead of the typed value.
                    sender.Text = lb
                End If
            End If
            If ub < UserValue Then
                Dim response As MsgBoxResult = MsgBox("The value of " & ub & " " & MOD_3D_Project.GeneralInfo.pan & " for the spacing is recommended" & vbNewLine & "Do you want to change it?", MsgBoxStyle.YesNo, "Helix Pile Options have been changed")
                If response = MsgBoxResult.Yes Then
                    sender.Text = ub
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Ahelix_Validated(sender As Object, e As EventArgs) Handles EffectiveHelixBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex
        _sections(id).MyPlates(_pointIndex).AhelixEffective = sender.Text
    End Sub

    Private Sub TXT_Ahelix_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles EffectiveHelixBox.Validating
        Try

            'Validating input value
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores InitialOffset on the section itself, not on a plate.
    ''' </summary>
    Private Sub TXT_EndOffset_Validated(sender As Object, e As EventArgs) Handles EndOffsetBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex
        Dim oldvalue = _sections(id).InitialOffset
        _sections(id).InitialOffset = sender.Text
    End Sub

    ''' <summary>
    ''' Same advisory pattern as the spacing: 2 to 7, or 31 to 217 scaled by the UnitConvert length
    ''' ratio when UnitSystem is above 1. Declining the suggestion keeps the typed value.
    ''' </summary>
    Private Sub TXT_EndOffset_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles EndOffsetBox.Validating
        Try
            Dim id As Integer = SectionList.SelectedIndex
            'Validate the input value=============================================================
            'Set bounds
            Dim lb As Double = 2
            Dim ub As Double = 7
            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then
                ub = 217
                lb = 31
                ub = ub * ModMain.UnitConvert(1).L / ModMain.UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).L
                lb = lb * ModMain.UnitConvert(1).L / ModMain.UnitConvert(MOD_3D_Project.GeneralInfo.UnitSystem - 1).L
            End If

            'Validating input value
            UnitConversions.ValidatePositiveNumber(sender)
            Dim UserValue As Double = sender.Text
            If lb > UserValue Then
                Dim response As MsgBoxResult = MsgBox("The value of " & lb & " " & MOD_3D_Project.GeneralInfo.pan & " for the initial offset is recommended" & vbNewLine & "Do you want to change it?", MsgBoxStyle.YesNo, "Helix Pile Options have been changed")
                If response = MsgBoxResult.Yes Then
                    sender.Text = lb
                End If
            End If
            If ub < UserValue Then
                Dim response As MsgBoxResult = MsgBox("The value of " & ub & " " & MOD_3D_Project.GeneralInfo.pan & " for the initial offset is recommended" & vbNewLine & "Do you want to change it?", MsgBoxStyle.YesNo, "Helix Pile Options have been changed")
                If response = MsgBoxResult.Yes Then
                    sender.Text = ub
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Stores the number of helices, Nhelix, for the section.
    ''' </summary>
    Private Sub TXT_nHelix_Validated(sender As Object, e As EventArgs) Handles NHelixBox.Validated
        ValidationErrors.SetError(sender, "")
        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex

        Dim oldvalue As Double = _sections(id).Nhelix
        _sections(id).Nhelix = sender.Text
    End Sub

    Private Sub TXT_nHelix_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles NHelixBox.Validating
        Try
            Dim id As Integer = SectionList.SelectedIndex
            'Validate the input value=============================================================
            'Set bounds

            Dim ub As Double = 10
            Dim lb As Double = 2

            'Validating input value
            UnitConversions.ValidatePositiveNumber(sender)

            ' Assigning the text to an Integer already rounds it, so 3.6 becomes 4 before the
            ' range checks run.
            Dim UserValue As Integer = sender.Text
            UserValue = Math.Round(UserValue, 0)

            ' The upper limit of 10 is only a recommendation the user may decline. The lower limit
            ' of 2 is enforced by setting the text to 2 after an OK-only message. Example: typing
            ' 1 ends with 2 stored by the Validated handler.
            If ub < UserValue Then
                Dim response As MsgBoxResult = MsgBox("The value of " & ub & " for number of helices is recommended" & vbNewLine & "Do you want to change it?", MsgBoxStyle.YesNo, "Helix Pile Options have been changed")
                If response = MsgBoxResult.Yes Then
                    sender.Text = ub
                End If
            End If
            If lb > UserValue Then
                MsgBox("The minimum number of helices is 2", MsgBoxStyle.OkOnly, "Helix Pile minimum requirement")
                sender.Text = lb
            End If

        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the torque rating, which is checked only for being positive.
    ''' </summary>
    Private Sub TXT_TorqueRating_Validated(sender As Object, e As EventArgs) Handles TorqueRatingBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex
        Dim oldvalue = _sections(id).TorqueRating
        _sections(id).TorqueRating = sender.Text
    End Sub

    Private Sub TXT_TorqueRating_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TorqueRatingBox.Validating
        Try
            Dim id As Integer = SectionList.SelectedIndex
            'Validate the input value=============================================================
            'Validating input value
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores kT, which the estimate menu items can also set through their Tag values.
    ''' </summary>
    Private Sub TXT_kT_Validated(sender As Object, e As EventArgs) Handles KtBox.Validated
        ValidationErrors.SetError(sender, "")

        Dim text As String = sender.Text
        Dim id As Integer = SectionList.SelectedIndex
        Dim oldvalue = _sections(id).kT
        _sections(id).kT = sender.Text
    End Sub
End Class
