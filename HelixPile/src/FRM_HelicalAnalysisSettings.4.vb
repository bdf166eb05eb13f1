' Event handlers for the helical analysis settings form that show, hide or enable dependent
' controls as its checkboxes and combo boxes change. Each handler reads only the current state of
' the control that raised it and writes the Visible or Enabled flag of other controls, so the
' handlers need no call order. Several flags come from comparing a NumericConstants.GetInt value
' with zero rather than from a literal Boolean.
Partial Public Class FRM_HelicalAnalysisSettings
    Inherits System.Windows.Forms.Form


#Region "INTERFACE VARIABLES"

#End Region

#Region "CONTROL EVENTS"

    Private Sub CHK_UseSoilBonds_CheckedChanged(sender As Object, e As EventArgs) Handles UseSoilBondsCheck.CheckedChanged
        ' The pressure checkbox's Enabled flag comes from a different NumericConstants value
        ' depending on whether soil bonds are checked.
        If Me.UseSoilBondsCheck.Checked = False Then
            Me.IsPressuredCheck.Enabled = NumericConstants.GetInt(0) <> 0
        Else
            Me.IsPressuredCheck.Enabled = NumericConstants.GetInt(1) <> 0
        End If
    End Sub

    Private Sub CHK_UseShaftDisturb_CheckedChanged(sender As Object, e As EventArgs) Handles ShaftDisturbanceCheck.CheckedChanged
        Me.ShaftDisturbTextBox.Visible = Me.ShaftDisturbanceCheck.Checked
    End Sub


    Private Sub CBX_BearingCapEquation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles BearingCapCombo.SelectedIndexChanged
        Dim SELECTION As Boolean = NumericConstants.GetInt(0) <> 0
        ' Only the combo index returned by NumericConstants can change the flag; every other index
        ' keeps the initial value.
        If Me.BearingCapCombo.SelectedIndex = NumericConstants.GetInt(3) Then SELECTION = NumericConstants.GetInt(1) <> 0
        Me.BearingCapPanel.Visible = SELECTION
    End Sub

    Private Sub CBX_Adhesion_Mode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AdhesionModeBox.SelectedIndexChanged
        Dim SHOW_IU_RU As Boolean = False
        Dim SHOW_SCALE As Boolean = False
        Select Case Me.AdhesionModeBox.SelectedIndex
            Case 0 : SHOW_IU_RU = NumericConstants.GetInt(1) <> 0
            Case 1 : SHOW_SCALE = NumericConstants.GetInt(1) <> 0
            ' Index 2, and any unlisted index such as -1 for no selection, leaves both flags
            ' False, so both adhesion panels are hidden.
            Case 2 'ignore IU-RU (keep setting 
        End Select

        Me.AdhesionPanelOne.Visible = SHOW_IU_RU
        Me.AdhesionPanel.Visible = SHOW_SCALE
    End Sub


    Private Sub CHK_LimitTensionSVE_CheckedChanged(sender As Object, e As EventArgs) Handles LimitTensionSveCheck.CheckedChanged
        Me.LimitTensionPanel.Visible = Me.LimitTensionSveCheck.Checked
    End Sub

    Private Sub CBX_CylinderMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CylinderCombo.SelectedIndexChanged
        Dim SELECTED_INDEX As Integer = Me.CylinderCombo.SelectedIndex
        ' One index, returned by NumericConstants, gets a different panel visibility from every
        ' other index, including -1.
        If SELECTED_INDEX = NumericConstants.GetInt(15) Then
            Me.CylinderMethodPanel.Visible = NumericConstants.GetInt(0) <> 0
        Else
            Me.CylinderMethodPanel.Visible = NumericConstants.GetInt(1) <> 0
        End If
    End Sub

#End Region


End Class
