<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_WaveOptions
    Inherits System.Windows.Forms.Form

    'Wymagane przez Projektanta formularzy systemu Windows
    Private _components As System.ComponentModel.IContainer

    Friend WithEvents DesignMethodCombo As ComboBox
    Friend WithEvents Label01 As Label
    Friend WithEvents Label02 As Label
    Friend WithEvents HdesignCombo As ComboBox
    Friend WithEvents HdesignPanel As Panel
    Friend WithEvents Label03 As Label
    Friend WithEvents Label04 As Label
    Friend WithEvents TextBox01 As TextBox
    Friend WithEvents Label05 As Label
    Friend WithEvents Label06 As Label
    Friend WithEvents TextBox02 As TextBox
    Friend WithEvents Label07 As Label
    Friend WithEvents Label08 As Label
    Friend WithEvents TextBox03 As TextBox
    Friend WithEvents Label09 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents TextBox04 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents TextBox05 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents TextBox06 As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents TextBox07 As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents TextBox08 As TextBox
    Friend WithEvents Label19 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents TextBox09 As TextBox
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents Label25 As Label
    Friend WithEvents WaveLengthMethodCombo As ComboBox
    Friend WithEvents Panel02 As Panel
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents TextBox12 As TextBox
    Friend WithEvents Label28 As Label
    Friend WithEvents SideCombo As ComboBox
    Friend WithEvents OppositeSidePanel As Panel
    Friend WithEvents ComboBox01 As ComboBox
    Friend WithEvents Panel04 As Panel
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents ComboBox02 As ComboBox
    Friend WithEvents ComboBox03 As ComboBox
    Friend WithEvents DesignMethodGroup As GroupBox
    Friend WithEvents TextBox13 As TextBox
    Friend WithEvents Label31 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents TextBox14 As TextBox
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents TextBox15 As TextBox
    Friend WithEvents Label35 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Panel05 As Elegant.Ui.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents GroupBox02 As GroupBox
    Friend WithEvents ComboBox04 As ComboBox
    Friend WithEvents FromStageToStagePanel As Panel
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents ComboBox05 As ComboBox
    Friend WithEvents ComboBox06 As ComboBox
    Friend WithEvents ApplyFromStageToStageRadio As RadioButton
    Friend WithEvents ApplyToStageRadio As RadioButton
    Friend WithEvents ApplyToAllRadio As RadioButton
    Friend WithEvents StageComboBox As ComboBox
    Friend WithEvents StagePanel As Panel
    Friend WithEvents OptionsPanel As Panel
    Friend WithEvents UnitsLabel1 As Label
    Friend WithEvents HeadingLabel1 As Label
    Friend WithEvents HsiTextBox As TextBox
    Friend WithEvents DesignDetailPanel As Panel
    Friend WithEvents HsiLabel As Label
    Friend WithEvents BrokenTopComboBox As ComboBox
    Friend WithEvents BrokenTopLabel As Label
    Friend WithEvents RubbleMoundComboBox As ComboBox
    Friend WithEvents SelectCemButton As Elegant.Ui.Button
    Friend WithEvents CemPanel As Panel
    Friend WithEvents CemLabel As Label
    Friend WithEvents LowWaveAdjustTextBox As TextBox
    Friend WithEvents UseLowWaveAdjustmentCheckBox As CheckBox
    Friend WithEvents LowWaveAdjustPanel As Panel
    Friend WithEvents LowWaveAdjustLabel As Label
    Friend WithEvents SeawardDesignMethodComboBox As ComboBox
    Friend WithEvents LowWaveBaseAssumeUpliftCheckBox As CheckBox
    Friend WithEvents LowWaveBaseLandwardCheckBox As CheckBox
    Friend WithEvents UnitsLabel2 As Label
    Friend WithEvents HeadingLabel2 As Label
    Friend WithEvents HmoTextBox As TextBox
    Friend WithEvents HmoLabel As Label
    Friend WithEvents CrTextBox As TextBox
    Friend WithEvents EstimateMenu As ContextMenuStrip
    Friend WithEvents Cr07To09MenuItem As ToolStripMenuItem
    Friend WithEvents LowMoundMenuItem As ToolStripMenuItem
    Friend WithEvents LittleBreakingMenuItem As ToolStripMenuItem
    Friend WithEvents UnitsLabel3 As Label
    Friend WithEvents EuroTopEquationComboBox As ComboBox
    Friend WithEvents OvertoppingPanel As Panel
    Friend WithEvents HeadingLabel3 As Label
    Friend WithEvents AwComboBox As ComboBox
    Friend WithEvents AwPanel As Panel
    Friend WithEvents RiskCategoryPanel As Panel
    Friend WithEvents RiskLabel As Label
    Friend WithEvents CpTextBox As TextBox
    Friend WithEvents CpLabel As Label
    Friend WithEvents AsceRiskCategoryComboBox As ComboBox
    Friend WithEvents AsceBreakingWaveCheckBox As CheckBox
    Friend WithEvents FootingUpliftCheckBox As CheckBox

    Public GetVals As Boolean

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
