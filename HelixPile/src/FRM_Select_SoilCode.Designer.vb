<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Select_SoilCode
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Select_SoilCode))
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.CaseComboBox = New Elegant.Ui.ComboBox()
        Me.CodeComboBox = New Elegant.Ui.ComboBox()
        Me.EditCodesButton = New Elegant.Ui.Button()
        Me.MultiCodesRadio = New Elegant.Ui.RadioButton()
        Me.OneCaseRadio = New Elegant.Ui.RadioButton()
        Me.NoCodeRadio = New Elegant.Ui.RadioButton()
        Me.CodeLabel = New System.Windows.Forms.Label()
        Me.CaseLabel = New System.Windows.Forms.Label()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CaseGroup = New System.Windows.Forms.GroupBox()
        Me.UnitLabel = New Elegant.Ui.Label()
        Me.StageCountBox = New Elegant.Ui.TextBox()
        Me.RangeRadio = New Elegant.Ui.RadioButton()
        Me.FirstStageBox = New Elegant.Ui.TextBox()
        Me.AllStagesRadio = New Elegant.Ui.RadioButton()
        Me.CurrentStageRadio = New Elegant.Ui.RadioButton()
        Me.MainGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.CaseGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroup
        '
        Me.MainGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.MainGroup.Controls.Add(Me.NoteLabel)
        Me.MainGroup.Controls.Add(Me.CaseComboBox)
        Me.MainGroup.Controls.Add(Me.CodeComboBox)
        Me.MainGroup.Controls.Add(Me.EditCodesButton)
        Me.MainGroup.Controls.Add(Me.MultiCodesRadio)
        Me.MainGroup.Controls.Add(Me.OneCaseRadio)
        Me.MainGroup.Controls.Add(Me.NoCodeRadio)
        Me.MainGroup.Controls.Add(Me.CodeLabel)
        Me.MainGroup.Controls.Add(Me.CaseLabel)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainGroup.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MainGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = "MainGroup"
        Me.MainGroup.Size = New System.Drawing.Size(2092, 1550)
        Me.MainGroup.TabIndex = 75
        Me.MainGroup.TabStop = False
        Me.MainGroup.Text = "Ρυθμίσεις Συντελεστών Ασφαλείας για Εδαφικές ΝΠ που χρησιμοποιήθηκαν"
        '
        'NoteLabel
        '
        Me.NoteLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NoteLabel.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(2, 1529)
        Me.NoteLabel.Name = "NoteLabel"
        Me.NoteLabel.Size = New System.Drawing.Size(2086, 285)
        Me.NoteLabel.TabIndex = 69
        Me.NoteLabel.Text = "Label3"
        Me.NoteLabel.TextAlign = CType((System.Drawing.ContentAlignment.MiddleLeft Or System.Drawing.ContentAlignment.BottomLeft), System.Drawing.ContentAlignment)
        '
        'CaseComboBox
        '
        Me.CaseComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.CaseComboBox.Editable = False
        Me.CaseComboBox.Font = New System.Drawing.Font("Tahoma", 21.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaseComboBox.FormattingEnabled = False
        Me.CaseComboBox.Id = "CaseComboBox"
        Me.CaseComboBox.Location = New System.Drawing.Point(19, 373)
        Me.CaseComboBox.Name = "CaseComboBox"
        Me.CaseComboBox.Size = New System.Drawing.Size(842, 72)
        Me.CaseComboBox.TabIndex = 16
        Me.CaseComboBox.TextEditorWidth = 885
        Me.CaseComboBox.Visible = False
        '
        'CodeComboBox
        '
        Me.CodeComboBox.BackColor = System.Drawing.SystemColors.Window
        Me.CodeComboBox.Editable = False
        Me.CodeComboBox.Enabled = False
        Me.CodeComboBox.Font = New System.Drawing.Font("Tahoma", 21.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodeComboBox.FormattingEnabled = False
        Me.CodeComboBox.Id = "CodeComboBox"
        Me.CodeComboBox.Location = New System.Drawing.Point(19, 1516)
        Me.CodeComboBox.Name = "CodeComboBox"
        Me.CodeComboBox.Size = New System.Drawing.Size(842, 72)
        Me.CodeComboBox.TabIndex = 15
        Me.CodeComboBox.TextEditorWidth = 885
        '
        'EditCodesButton
        '
        Me.EditCodesButton.Enabled = False
        Me.EditCodesButton.Id = "EditCodesButton"
        Me.EditCodesButton.Location = New System.Drawing.Point(440, 331)
        Me.EditCodesButton.Name = "EditCodesButton"
        Me.EditCodesButton.Size = New System.Drawing.Size(311, 37)
        Me.EditCodesButton.TabIndex = 2
        Me.EditCodesButton.Text = "Τροποποίηση"
        Me.EditCodesButton.Visible = False
        '
        'MultiCodesRadio
        '
        Me.MultiCodesRadio.Enabled = False
        Me.MultiCodesRadio.Id = "MultiCodesRadio"
        Me.MultiCodesRadio.Location = New System.Drawing.Point(19, 331)
        Me.MultiCodesRadio.Name = "MultiCodesRadio"
        Me.MultiCodesRadio.RadioGroupName = "GROUP_CODE"
        Me.MultiCodesRadio.Size = New System.Drawing.Size(846, 69)
        Me.MultiCodesRadio.TabIndex = 3
        Me.MultiCodesRadio.Text = "Χρήση στο Στάδιο διαφορετικού συντελεστή για κάθε Φορτίο"
        Me.MultiCodesRadio.Visible = False
        '
        'OneCaseRadio
        '
        Me.OneCaseRadio.Id = "OneCaseRadio"
        Me.OneCaseRadio.Location = New System.Drawing.Point(19, 260)
        Me.OneCaseRadio.Name = "OneCaseRadio"
        Me.OneCaseRadio.RadioGroupName = "GROUP_CODE"
        Me.OneCaseRadio.Size = New System.Drawing.Size(1526, 69)
        Me.OneCaseRadio.TabIndex = 1
        Me.OneCaseRadio.Text = "Χρήση στο Στάδιο ενός Σεναρίου Συντελεστών Ασφαλείας"
        '
        'NoCodeRadio
        '
        Me.NoCodeRadio.Id = "NoCodeRadio"
        Me.NoCodeRadio.Location = New System.Drawing.Point(19, 67)
        Me.NoCodeRadio.Name = "NoCodeRadio"
        Me.NoCodeRadio.RadioGroupName = "GROUP_CODE"
        Me.NoCodeRadio.Size = New System.Drawing.Size(1526, 69)
        Me.NoCodeRadio.TabIndex = 0
        Me.NoCodeRadio.Text = "Ανεξάρτητο Στάδιο"
        '
        'CodeLabel
        '
        Me.CodeLabel.Font = New System.Drawing.Font("Tahoma", 21.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CodeLabel.Location = New System.Drawing.Point(18, 1518)
        Me.CodeLabel.Name = "CodeLabel"
        Me.CodeLabel.Size = New System.Drawing.Size(41, 66)
        Me.CodeLabel.TabIndex = 68
        Me.CodeLabel.Text = "id"
        Me.CodeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CodeLabel.Visible = False
        '
        'CaseLabel
        '
        Me.CaseLabel.Font = New System.Drawing.Font("Tahoma", 21.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaseLabel.Location = New System.Drawing.Point(18, 415)
        Me.CaseLabel.Name = "CaseLabel"
        Me.CaseLabel.Size = New System.Drawing.Size(586, 66)
        Me.CaseLabel.TabIndex = 67
        Me.CaseLabel.Text = "Σενάριο Συντελεστών Ασφαλείας"
        Me.CaseLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ButtonPanel
        '
        Me.ButtonPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CaseGroup)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 1550)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(2092, 1516)
        Me.ButtonPanel.TabIndex = 76
        '
        'CancelButton
        '
        Me.CancelButton.Id = "CancelButton"
        Me.CancelButton.Location = New System.Drawing.Point(801, 33)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(288, 73)
        Me.CancelButton.TabIndex = 78
        Me.CancelButton.Text = "Ακύρωση"
        '
        'OkButton
        '
        Me.OkButton.Id = "OkButton"
        Me.OkButton.Location = New System.Drawing.Point(440, 45)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(288, 73)
        Me.OkButton.TabIndex = 77
        Me.OkButton.Text = "ΟΚ"
        '
        'CaseGroup
        '
        Me.CaseGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.CaseGroup.Controls.Add(Me.UnitLabel)
        Me.CaseGroup.Controls.Add(Me.StageCountBox)
        Me.CaseGroup.Controls.Add(Me.RangeRadio)
        Me.CaseGroup.Controls.Add(Me.FirstStageBox)
        Me.CaseGroup.Controls.Add(Me.AllStagesRadio)
        Me.CaseGroup.Controls.Add(Me.CurrentStageRadio)
        Me.CaseGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.CaseGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.CaseGroup.Location = New System.Drawing.Point(0, 0)
        Me.CaseGroup.Name = "CaseGroup"
        Me.CaseGroup.Size = New System.Drawing.Size(2092, 362)
        Me.CaseGroup.TabIndex = 43
        Me.CaseGroup.TabStop = False
        Me.CaseGroup.Text = "Βήματα Κατασκευής στις αντίστοιχες Στρώσεις"
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(894, 295)
        Me.UnitLabel.Name = "UnitLabel"
        Me.UnitLabel.Size = New System.Drawing.Size(14, 24)
        Me.UnitLabel.TabIndex = 21
        Me.UnitLabel.Text = "tempo"
        '
        'StageCountBox
        '
        Me.StageCountBox.BackColor = System.Drawing.SystemColors.Window
        Me.StageCountBox.Id = "StageCountBox"
        Me.StageCountBox.Location = New System.Drawing.Point(427, 334)
        Me.StageCountBox.Name = "StageCountBox"
        Me.StageCountBox.Size = New System.Drawing.Size(81, 67)
        Me.StageCountBox.TabIndex = 20
        Me.StageCountBox.Text = "nnn"
        Me.StageCountBox.TextEditorWidth = 76
        '
        'RangeRadio
        '
        Me.RangeRadio.Id = "RangeRadio"
        Me.RangeRadio.Location = New System.Drawing.Point(24, 334)
        Me.RangeRadio.Name = "RangeRadio"
        Me.RangeRadio.RadioGroupName = "GRUP_CASE"
        Me.RangeRadio.Size = New System.Drawing.Size(458, 69)
        Me.RangeRadio.TabIndex = 3
        Me.RangeRadio.Text = "Από το Στάδιο:"
        '
        'FirstStageBox
        '
        Me.FirstStageBox.BackColor = System.Drawing.SystemColors.Window
        Me.FirstStageBox.Id = "FirstStageBox"
        Me.FirstStageBox.Location = New System.Drawing.Point(843, 334)
        Me.FirstStageBox.Name = "FirstStageBox"
        Me.FirstStageBox.Size = New System.Drawing.Size(172, 67)
        Me.FirstStageBox.TabIndex = 19
        Me.FirstStageBox.Text = "mmm"
        Me.FirstStageBox.TextEditorWidth = 81
        '
        'AllStagesRadio
        '
        Me.AllStagesRadio.Id = "AllStagesRadio"
        Me.AllStagesRadio.Location = New System.Drawing.Point(24, 259)
        Me.AllStagesRadio.Name = "AllStagesRadio"
        Me.AllStagesRadio.RadioGroupName = "GRUP_CASE"
        Me.AllStagesRadio.Size = New System.Drawing.Size(870, 69)
        Me.AllStagesRadio.TabIndex = 1
        Me.AllStagesRadio.Text = "Σε όλα τα παρακάτω Στάδια"
        '
        'CurrentStageRadio
        '
        Me.CurrentStageRadio.Checked = True
        Me.CurrentStageRadio.Id = "CurrentStageRadio"
        Me.CurrentStageRadio.Location = New System.Drawing.Point(24, 68)
        Me.CurrentStageRadio.Name = "CurrentStageRadio"
        Me.CurrentStageRadio.RadioGroupName = "GRUP_CASE"
        Me.CurrentStageRadio.Size = New System.Drawing.Size(870, 69)
        Me.CurrentStageRadio.TabIndex = 0
        Me.CurrentStageRadio.Text = "Μόνο στο Παρόν Στάδιο"
        '
        'FRM_Select_SoilCode
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 17.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(2092, 883)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.MainGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Select_SoilCode"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Πολυόροφη αποθήκη εντός Δημοτικής ζώνης Δράμας"
        Me.MainGroup.ResumeLayout(False)
        Me.MainGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.CaseGroup.ResumeLayout(False)
        Me.CaseGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CaseComboBox As Elegant.Ui.ComboBox
    Friend WithEvents CodeComboBox As Elegant.Ui.ComboBox
    Friend WithEvents EditCodesButton As Elegant.Ui.Button
    Friend WithEvents MultiCodesRadio As Elegant.Ui.RadioButton
    Friend WithEvents OneCaseRadio As Elegant.Ui.RadioButton
    Friend WithEvents NoCodeRadio As Elegant.Ui.RadioButton
    Friend WithEvents CodeLabel As System.Windows.Forms.Label
    Friend WithEvents CaseLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents CaseGroup As System.Windows.Forms.GroupBox
    Friend WithEvents UnitLabel As Elegant.Ui.Label
    Friend WithEvents StageCountBox As Elegant.Ui.TextBox
    Friend WithEvents RangeRadio As Elegant.Ui.RadioButton
    Friend WithEvents FirstStageBox As Elegant.Ui.TextBox
    Friend WithEvents AllStagesRadio As Elegant.Ui.RadioButton
    Friend WithEvents CurrentStageRadio As Elegant.Ui.RadioButton
End Class
