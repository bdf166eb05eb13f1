Imports DeepEx2
Imports CountryLookup.Project3D
Imports OpenTK.Graphics
Imports CBIOS4NET
Partial Public Class FRM_Helical
    Inherits System.Windows.Forms.Form

    'Requerido por el Diseñador de Windows Forms

#Region "Basic Properties"


    ''' <summary>
    ''' Stores the cross-section area A of the selected section. WinForms skips Validated when a
    ''' Validating handler sets Cancel, so this runs only after the positive-number check has
    ''' passed, and CDbl receives a checked value. PipeNameBox.Validated is also handled by
    ''' TXT_Apipe_Validated, so both handlers write A.
    ''' </summary>
    Private Sub TXT_A_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeNameBox.Validated
        ' Clears any message left on the control by an earlier failed validation, so a corrected
        ' entry no longer shows an error.
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim ix As String = sender.Text
        ' SelectedIndex chooses which entry of _sections the box edits. Every handler here expects
        ' a selected section, because an index of -1 would fail on the array access.
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).A = CDbl(sender.Text)
    End Sub

    ''' <summary>
    ''' Positive-number check shared by PipeNameBox and PerTextBox. If ValidatePositiveNumber
    ''' throws, setting Cancel keeps focus in the box and suppresses its Validated handler, and the
    ''' exception message is shown beside the control. Every Validating handler in the form follows
    ''' this same pattern.
    ''' </summary>
    Private Sub TXT_A_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PipeNameBox.Validating, PerTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the shaft diameter Dp and derives a wall thickness from it before asking whether to
    ''' rebuild the basic properties.
    ''' </summary>
    Private Sub TXT_Dp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DpBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).Dp
        _sections(pix).Dp = CDbl(sender.Text)
        ' The candidate thickness is Dp / 11, but it never exceeds the current Tp. Example: Dp =
        ' 8.8 gives 0.8; with Tp = 0.5 the Min keeps 0.5, and with Tp = 1.0 it becomes 0.8. Tp is
        ' written whether or not the user confirms below.
        Dim tp As Double = _sections(pix).Dp / 11.0
        tp = Math.Min(tp, _sections(pix).Tp)
        _sections(pix).Tp = tp
        ' The prompt appears only for a real change, so re-validating an unchanged value stores
        ' the same Dp silently.
        If ol <> _sections(pix).Dp Then
            Dim res As MsgBoxResult = MsgBox("WARNING: Parameters Dp and tp (if applicable) will be revised to conform with a specific diameter profile." & vbCrLf & "" & vbCrLf &
                                             "Do you want to proceed?", MsgBoxStyle.YesNo, "WARNING")
            If res = MsgBoxResult.Yes Then
                ' The Dp path passes True to RecalcAndUpdateBasicProperties, while the tp path
                ' passes False to the same method.
                RecalcAndUpdateBasicProperties(_sections(pix), True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the user-entered perimeter in PerimeterUser; no dependent values are recomputed.
    ''' </summary>
    Private Sub TXT_PER_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PerTextBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).PerimeterUser
        _sections(pix).PerimeterUser = CDbl(sender.Text)
    End Sub

    Private Sub TXT_Dp_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DpBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the wall thickness Tp of the selected section. When the value actually changed and
    ''' the user confirms, it reruns RecalcAndUpdateBasicProperties with False.
    ''' </summary>
    Private Sub TXT_tp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TpBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).Tp
        _sections(pix).Tp = CDbl(sender.Text)
        If ol <> _sections(pix).Tp Then
            Dim res As MsgBoxResult = MsgBox("WARNING: Th thickness of the hollow section is going to be revised to match the assigned value." & vbCrLf & "" & vbCrLf &
                                             "Do you want to proceed?", MsgBoxStyle.YesNo, "WARNING")
            If res = MsgBoxResult.Yes Then
                RecalcAndUpdateBasicProperties(_sections(pix), False)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Tp must lie between 0 and a multiple of the section's current Dp, with the multiplier taken
    ''' from BinaryResources.GetDouble(17). The limit therefore depends on the Dp already stored.
    ''' GeneralInfo.d is passed as the fourth argument of ValidateNumber.
    ''' </summary>
    Private Sub TXT_tp_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TpBox.Validating
        Try
            Dim pix As Integer = SectionList.SelectedIndex
            UnitConversions.ValidateNumber(sender, 0.0, BinaryResources.GetDouble(17) * _sections(pix).Dp, MOD_3D_Project.GeneralInfo.d)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Second Validated handler on PipeNameBox. It writes A again and shows a Yes/No prompt about
    ''' the other moments of inertia when A changed.
    ''' </summary>
    Private Sub TXT_Apipe_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeNameBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).A
        _sections(pix).A = CDbl(sender.Text)
        If ol <> _sections(pix).A Then
            Dim res As MsgBoxResult = MsgBox("WARNING: Other MOIs must vary with the change for consistency." & vbCrLf & "" & vbCrLf &
                                             "Do you want to proceed?", MsgBoxStyle.YesNo, "WARNING")
        End If
    End Sub
    ''' <summary>
    ''' Second Validating handler on PipeNameBox, repeating the positive-number check made in
    ''' TXT_A_Validating.
    ''' </summary>
    Private Sub TXT_Apipe_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PipeNameBox.Validating
        Try
            Dim pix As Integer = SectionList.SelectedIndex
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    Private Sub TXT_Ixx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ValueBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).I
        _sections(pix).I = CDbl(sender.Text)
        If ol <> _sections(pix).I Then
            Dim res As MsgBoxResult = MsgBox("WARNING: The other MOIs will be recalculated to match the specificed value for I32." & vbCrLf & "" & vbCrLf &
                                             "Do you want to proceed?", MsgBoxStyle.YesNo, "WARNING")
        End If
    End Sub
    ''' <summary>
    ''' One positive-number check shared by seven boxes, whose values the Validated handlers below
    ''' store into I, E, r, Sxx, Zxx, J and Sxy.
    ''' </summary>
    Private Sub TXT_Ixx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ValueBox.Validating, TubeNameBox.Validating, RBox.Validating,
                                                                                                               SxBox.Validating, ZxBox.Validating, JBox.Validating, IxxTextBox.Validating
        Try
            Dim pix As Integer = SectionList.SelectedIndex
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub
    Private Sub TXT_Sxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SxBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).Sxx = CDbl(sender.Text)
    End Sub

    ''' <summary>
    ''' IxxTextBox feeds Sxy. Which field a box writes is fixed by the Handles clauses, not by the
    ''' control names.
    ''' </summary>
    Private Sub TXT_Sxy_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IxxTextBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).Sxy = CDbl(sender.Text)
    End Sub
    ''' <summary>
    ''' TubeNameBox feeds the section field E.
    ''' </summary>
    Private Sub TXT_eFREE_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TubeNameBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).E = CDbl(sender.Text)
    End Sub

    Private Sub TXT_eC_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ECTextBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).Ec = CDbl(sender.Text)
    End Sub

    Private Sub TXT_Zxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZxBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).Zxx = CDbl(sender.Text)
    End Sub
    ''' <summary>
    ''' Stores J, prompting only when the value changed.
    ''' </summary>
    Private Sub TXT_J_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles JBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).J
        _sections(pix).J = CDbl(sender.Text)
        If ol <> _sections(pix).J Then
            Dim res As MsgBoxResult = MsgBox("WARNING: J dimensions will be recalculated." & vbCrLf & "" & vbCrLf &
                                             "Do you want to proceed?", MsgBoxStyle.YesNo, "WARNING")
        End If
    End Sub
    Private Sub TXT_r_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).r = CDbl(sender.Text)
    End Sub

    ''' <summary>
    ''' TelasticBox feeds Ty, and TplasticBox feeds Tplastic below.
    ''' </summary>
    Private Sub TXT_Telastic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TelasticBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).Ty
        _sections(pix).Ty = CDbl(sender.Text)
    End Sub

    ''' <summary>
    ''' Positive-number check shared by TelasticBox and TplasticBox.
    ''' </summary>
    Private Sub TXT_Ty_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TelasticBox.Validating, TplasticBox.Validating
        Try
            Dim pix As Integer = SectionList.SelectedIndex
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    Private Sub TXT_Tplastic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TplasticBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).Tplastic
        _sections(pix).Tplastic = CDbl(sender.Text)
    End Sub
    ''' <summary>
    ''' QtensionBox writes Qshaft.
    ''' </summary>
    Private Sub TXT_Qtension_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles QtensionBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).Qshaft
        _sections(pix).Qshaft = CDbl(sender.Text)
    End Sub
    ''' <summary>
    ''' Positive-number check shared by QtensionBox, QsBox, ShaftBox and ShaftTextBox.
    ''' </summary>
    Private Sub TXT_Qshaft_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles QtensionBox.Validating, QsBox.Validating, ShaftBox.Validating, ShaftTextBox.Validating
        Try
            Dim pix As Integer = SectionList.SelectedIndex
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ValidationErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Qs belongs to a plate, not to the section. It is written to MyPlates(_pointIndex) of the
    ''' selected section, so _pointIndex must already point at an existing plate.
    ''' </summary>
    Private Sub TXT_Qs_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles QsBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).MyPlates(_pointIndex).Qs = CDbl(sender.Text)
    End Sub

    ''' <summary>
    ''' ShaftBox feeds QuT.
    ''' </summary>
    Private Sub TXT_Qut_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShaftBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        Dim ol As Double = _sections(pix).QuT
        _sections(pix).QuT = CDbl(sender.Text)
    End Sub

    ''' <summary>
    ''' ShaftTextBox feeds QyMechanical.
    ''' </summary>
    Private Sub TXT_QyMechanical_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ShaftTextBox.Validated
        ValidationErrors.SetError(CType(sender, Control), "")
        Dim l As String = sender.Text
        Dim pix As Integer = SectionList.SelectedIndex
        _sections(pix).QyMechanical = CDbl(sender.Text)
    End Sub

#End Region

End Class
