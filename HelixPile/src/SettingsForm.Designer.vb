<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class SettingsForm
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ModeGroup = New System.Windows.Forms.GroupBox()
        Me.ModeComboBox = New System.Windows.Forms.ComboBox()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.DetailsPanel = New System.Windows.Forms.Panel()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.HeaderTextBox = New System.Windows.Forms.TextBox()
        Me.HeaderSuffixLabel = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.NameTextBox = New System.Windows.Forms.TextBox()
        Me.TitleTextBox = New System.Windows.Forms.TextBox()
        Me.TitleSuffixLabel = New System.Windows.Forms.Label()
        Me.CaptionLabel = New System.Windows.Forms.Label()
        Me.ValuesGroup = New System.Windows.Forms.GroupBox()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.NoteTextBox = New System.Windows.Forms.TextBox()
        Me.ValueNoteSuffixLabel = New System.Windows.Forms.Label()
        Me.HintLabel = New System.Windows.Forms.Label()
        Me.HintSuffixLabel = New System.Windows.Forms.Label()
        Me.HintTextBox = New System.Windows.Forms.TextBox()
        Me.ValueLabel = New System.Windows.Forms.Label()
        Me.ValueTextBox = New System.Windows.Forms.TextBox()
        Me.ValueRangeSuffixLabel = New System.Windows.Forms.Label()
        Me.ValueCaptionLabel = New System.Windows.Forms.Label()
        Me.ValueCaptionTextBox = New System.Windows.Forms.TextBox()
        Me.ValueHeaderSuffixLabel = New System.Windows.Forms.Label()
        Me.ValueHeaderLabel = New System.Windows.Forms.Label()
        Me.ValueHeaderTextBox = New System.Windows.Forms.TextBox()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.OptionsPanel = New System.Windows.Forms.Panel()
        Me.FirstCheckBox = New System.Windows.Forms.CheckBox()
        Me.SecondCheckBox = New System.Windows.Forms.CheckBox()
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.ModeGroup.SuspendLayout
        Me.DetailsGroup.SuspendLayout
        Me.DetailsPanel.SuspendLayout
        Me.HeaderPanel.SuspendLayout
        Me.ValuesGroup.SuspendLayout
        Me.OptionsGroup.SuspendLayout
        Me.OptionsPanel.SuspendLayout
        Me.ButtonPanel.SuspendLayout
        Me.SuspendLayout
        '
        'ModeGroup
        '
        Me.ModeGroup.Controls.Add(Me.ModeComboBox)
        Me.ModeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ModeGroup.Enabled = false
        Me.ModeGroup.Location = New System.Drawing.Point(0, 42)
        Me.ModeGroup.Name = "cjg"
        Me.ModeGroup.Size = New System.Drawing.Size(2274, 172)
        Me.ModeGroup.TabIndex = 0
        Me.ModeGroup.TabStop = false
        Me.ModeGroup.Text = "Monitoreo"
        '
        'ModeComboBox
        '
        Me.ModeComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ModeComboBox.FormattingEnabled = true
        Me.ModeComboBox.Items.AddRange(New Object() {"Tensión Axial en Elementos Estructurales", "Cortante en Elementos Estructurales"})
        Me.ModeComboBox.Location = New System.Drawing.Point(24, 25)
        Me.ModeComboBox.Name = "cjh"
        Me.ModeComboBox.Size = New System.Drawing.Size(2111, 67)
        Me.ModeComboBox.TabIndex = 1
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.DetailsPanel)
        Me.DetailsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.DetailsGroup.Enabled = false
        Me.DetailsGroup.Location = New System.Drawing.Point(0, 288)
        Me.DetailsGroup.Name = "cji"
        Me.DetailsGroup.Size = New System.Drawing.Size(2274, 45)
        Me.DetailsGroup.TabIndex = 174
        Me.DetailsGroup.TabStop = false
        Me.DetailsGroup.Text = "Formato Axial"
        '
        'DetailsPanel
        '
        Me.DetailsPanel.Controls.Add(Me.HeaderPanel)
        Me.DetailsPanel.Controls.Add(Me.NameLabel)
        Me.DetailsPanel.Controls.Add(Me.TitleLabel)
        Me.DetailsPanel.Controls.Add(Me.NameTextBox)
        Me.DetailsPanel.Controls.Add(Me.TitleTextBox)
        Me.DetailsPanel.Controls.Add(Me.TitleSuffixLabel)
        Me.DetailsPanel.Controls.Add(Me.CaptionLabel)
        Me.DetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DetailsPanel.Location = New System.Drawing.Point(3, 27)
        Me.DetailsPanel.Name = "cjj"
        Me.DetailsPanel.Size = New System.Drawing.Size(2100, 297)
        Me.DetailsPanel.TabIndex = 1
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Controls.Add(Me.HeaderLabel)
        Me.HeaderPanel.Controls.Add(Me.HeaderTextBox)
        Me.HeaderPanel.Controls.Add(Me.HeaderSuffixLabel)
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.HeaderPanel.Location = New System.Drawing.Point(0, 174)
        Me.HeaderPanel.Name = "cjk"
        Me.HeaderPanel.Size = New System.Drawing.Size(2100, 78)
        Me.HeaderPanel.TabIndex = 19
        Me.HeaderPanel.Visible = false
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(304, 16)
        Me.HeaderLabel.Name = "cjl"
        Me.HeaderLabel.Size = New System.Drawing.Size(350, 27)
        Me.HeaderLabel.TabIndex = 19
        Me.HeaderLabel.Text = "Intervalo de Lectura:"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeaderTextBox
        '
        Me.HeaderTextBox.Location = New System.Drawing.Point(895, 3)
        Me.HeaderTextBox.Name = "cjm"
        Me.HeaderTextBox.Size = New System.Drawing.Size(174, 42)
        Me.HeaderTextBox.TabIndex = 20
        '
        'HeaderSuffixLabel
        '
        Me.HeaderSuffixLabel.Location = New System.Drawing.Point(381, 17)
        Me.HeaderSuffixLabel.Name = "cjn"
        Me.HeaderSuffixLabel.Size = New System.Drawing.Size(37, 27)
        Me.HeaderSuffixLabel.TabIndex = 21
        Me.HeaderSuffixLabel.Text = "[m]"
        '
        'NameLabel
        '
        Me.NameLabel.Location = New System.Drawing.Point(442, 18)
        Me.NameLabel.Name = "cjo"
        Me.NameLabel.Size = New System.Drawing.Size(262, 28)
        Me.NameLabel.TabIndex = 80
        Me.NameLabel.Text = "[m]"
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(175, 75)
        Me.TitleLabel.Name = "cjp"
        Me.TitleLabel.Size = New System.Drawing.Size(433, 27)
        Me.TitleLabel.TabIndex = 16
        Me.TitleLabel.Text = "Intervalo por Archivo Generado:"
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NameTextBox
        '
        Me.NameTextBox.Location = New System.Drawing.Point(895, 16)
        Me.NameTextBox.Name = "cjq"
        Me.NameTextBox.Size = New System.Drawing.Size(174, 42)
        Me.NameTextBox.TabIndex = 79
        '
        'TitleTextBox
        '
        Me.TitleTextBox.Location = New System.Drawing.Point(895, 73)
        Me.TitleTextBox.Name = "cjr"
        Me.TitleTextBox.Size = New System.Drawing.Size(174, 42)
        Me.TitleTextBox.TabIndex = 17
        '
        'TitleSuffixLabel
        '
        Me.TitleSuffixLabel.Location = New System.Drawing.Point(381, 76)
        Me.TitleSuffixLabel.Name = "cjs"
        Me.TitleSuffixLabel.Size = New System.Drawing.Size(37, 27)
        Me.TitleSuffixLabel.TabIndex = 18
        Me.TitleSuffixLabel.Text = "[m]"
        '
        'CaptionLabel
        '
        Me.CaptionLabel.Location = New System.Drawing.Point(20, 18)
        Me.CaptionLabel.Name = "cjt"
        Me.CaptionLabel.Size = New System.Drawing.Size(424, 25)
        Me.CaptionLabel.TabIndex = 78
        Me.CaptionLabel.Text = "Método de Caracterización"
        Me.CaptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ValuesGroup
        '
        Me.ValuesGroup.Controls.Add(Me.NoteLabel)
        Me.ValuesGroup.Controls.Add(Me.NoteTextBox)
        Me.ValuesGroup.Controls.Add(Me.ValueNoteSuffixLabel)
        Me.ValuesGroup.Controls.Add(Me.HintLabel)
        Me.ValuesGroup.Controls.Add(Me.HintSuffixLabel)
        Me.ValuesGroup.Controls.Add(Me.HintTextBox)
        Me.ValuesGroup.Controls.Add(Me.ValueLabel)
        Me.ValuesGroup.Controls.Add(Me.ValueTextBox)
        Me.ValuesGroup.Controls.Add(Me.ValueRangeSuffixLabel)
        Me.ValuesGroup.Controls.Add(Me.ValueCaptionLabel)
        Me.ValuesGroup.Controls.Add(Me.ValueCaptionTextBox)
        Me.ValuesGroup.Controls.Add(Me.ValueHeaderSuffixLabel)
        Me.ValuesGroup.Controls.Add(Me.ValueHeaderLabel)
        Me.ValuesGroup.Controls.Add(Me.ValueHeaderTextBox)
        Me.ValuesGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ValuesGroup.Enabled = false
        Me.ValuesGroup.Location = New System.Drawing.Point(3, 260)
        Me.ValuesGroup.Name = "cju"
        Me.ValuesGroup.Size = New System.Drawing.Size(2100, 1088)
        Me.ValuesGroup.TabIndex = 262
        Me.ValuesGroup.TabStop = false
        Me.ValuesGroup.Text = "Método Axial"
        Me.ValuesGroup.Visible = false
        '
        'NoteLabel
        '
        Me.NoteLabel.Location = New System.Drawing.Point(811, 172)
        Me.NoteLabel.Name = "cko"
        Me.NoteLabel.Size = New System.Drawing.Size(363, 72)
        Me.NoteLabel.TabIndex = 66
        Me.NoteLabel.Text = "Profundidad de Subestrato (P2) [m]:"
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NoteTextBox
        '
        Me.NoteTextBox.Location = New System.Drawing.Point(872, 259)
        Me.NoteTextBox.Name = "ckp"
        Me.NoteTextBox.Size = New System.Drawing.Size(174, 42)
        Me.NoteTextBox.TabIndex = 28
        '
        'ValueNoteSuffixLabel
        '
        Me.ValueNoteSuffixLabel.Location = New System.Drawing.Point(381, 14)
        Me.ValueNoteSuffixLabel.Name = "ckd"
        Me.ValueNoteSuffixLabel.Size = New System.Drawing.Size(37, 27)
        Me.ValueNoteSuffixLabel.TabIndex = 18
        Me.ValueNoteSuffixLabel.Text = "[m]"
        '
        'HintLabel
        '
        Me.HintLabel.Location = New System.Drawing.Point(318, 26)
        Me.HintLabel.Name = "ckl"
        Me.HintLabel.Size = New System.Drawing.Size(363, 14)
        Me.HintLabel.TabIndex = 27
        Me.HintLabel.Text = "Profundidad de Estrato Duro (P1) [m]:"
        Me.HintLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HintSuffixLabel
        '
        Me.HintSuffixLabel.Location = New System.Drawing.Point(1584, 28)
        Me.HintSuffixLabel.Name = "ckm"
        Me.HintSuffixLabel.Size = New System.Drawing.Size(37, 27)
        Me.HintSuffixLabel.TabIndex = 26
        Me.HintSuffixLabel.Text = "[m]"
        '
        'HintTextBox
        '
        Me.HintTextBox.Location = New System.Drawing.Point(872, 26)
        Me.HintTextBox.Name = "ckn"
        Me.HintTextBox.Size = New System.Drawing.Size(174, 42)
        Me.HintTextBox.TabIndex = 25
        '
        'ValueLabel
        '
        Me.ValueLabel.Location = New System.Drawing.Point(3, 312)
        Me.ValueLabel.Name = "cjv"
        Me.ValueLabel.Size = New System.Drawing.Size(1517, 28)
        Me.ValueLabel.TabIndex = 22
        Me.ValueLabel.Text = "Profundidad de Empotramiento de la Estructura (L) [m]:"
        Me.ValueLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ValueTextBox
        '
        Me.ValueTextBox.Location = New System.Drawing.Point(895, 292)
        Me.ValueTextBox.Name = "cjw"
        Me.ValueTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ValueTextBox.TabIndex = 23
        '
        'ValueRangeSuffixLabel
        '
        Me.ValueRangeSuffixLabel.Location = New System.Drawing.Point(381, 295)
        Me.ValueRangeSuffixLabel.Name = "cjx"
        Me.ValueRangeSuffixLabel.Size = New System.Drawing.Size(37, 27)
        Me.ValueRangeSuffixLabel.TabIndex = 24
        Me.ValueRangeSuffixLabel.Text = "[m]"
        '
        'ValueCaptionLabel
        '
        Me.ValueCaptionLabel.Location = New System.Drawing.Point(3, 258)
        Me.ValueCaptionLabel.Name = "cjy"
        Me.ValueCaptionLabel.Size = New System.Drawing.Size(1517, 28)
        Me.ValueCaptionLabel.TabIndex = 19
        Me.ValueCaptionLabel.Text = "Profundidad de Elementos Estructurales (L') [m]:"
        Me.ValueCaptionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ValueCaptionTextBox
        '
        Me.ValueCaptionTextBox.Location = New System.Drawing.Point(895, 39)
        Me.ValueCaptionTextBox.Name = "cjz"
        Me.ValueCaptionTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ValueCaptionTextBox.TabIndex = 20
        '
        'ValueHeaderSuffixLabel
        '
        Me.ValueHeaderSuffixLabel.Location = New System.Drawing.Point(381, 259)
        Me.ValueHeaderSuffixLabel.Name = "cka"
        Me.ValueHeaderSuffixLabel.Size = New System.Drawing.Size(37, 27)
        Me.ValueHeaderSuffixLabel.TabIndex = 21
        Me.ValueHeaderSuffixLabel.Text = "[m]"
        '
        'ValueHeaderLabel
        '
        Me.ValueHeaderLabel.Location = New System.Drawing.Point(304, 28)
        Me.ValueHeaderLabel.Name = "ckb"
        Me.ValueHeaderLabel.Size = New System.Drawing.Size(350, 27)
        Me.ValueHeaderLabel.TabIndex = 16
        Me.ValueHeaderLabel.Text = "Profundidad de Perforación (P) [m]:"
        Me.ValueHeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ValueHeaderTextBox
        '
        Me.ValueHeaderTextBox.Location = New System.Drawing.Point(895, 26)
        Me.ValueHeaderTextBox.Name = "ckc"
        Me.ValueHeaderTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ValueHeaderTextBox.TabIndex = 17
        '
        'OptionsGroup
        '
        Me.OptionsGroup.Controls.Add(Me.ValuesGroup)
        Me.OptionsGroup.Controls.Add(Me.OptionsPanel)
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.OptionsGroup.Enabled = false
        Me.OptionsGroup.Location = New System.Drawing.Point(0, 29)
        Me.OptionsGroup.Name = "cke"
        Me.OptionsGroup.Size = New System.Drawing.Size(2274, 1096)
        Me.OptionsGroup.TabIndex = 54
        Me.OptionsGroup.TabStop = false
        Me.OptionsGroup.Text = "Nuevo"
        '
        'OptionsPanel
        '
        Me.OptionsPanel.Controls.Add(Me.FirstCheckBox)
        Me.OptionsPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsPanel.Location = New System.Drawing.Point(3, 27)
        Me.OptionsPanel.Name = "ckf"
        Me.OptionsPanel.Size = New System.Drawing.Size(2100, 75)
        Me.OptionsPanel.TabIndex = 3
        '
        'FirstCheckBox
        '
        Me.FirstCheckBox.AutoSize = true
        Me.FirstCheckBox.Location = New System.Drawing.Point(20, 2)
        Me.FirstCheckBox.Name = "ckg"
        Me.FirstCheckBox.Size = New System.Drawing.Size(362, 28)
        Me.FirstCheckBox.TabIndex = 0
        Me.FirstCheckBox.Text = "Por Rangos"
        Me.FirstCheckBox.UseVisualStyleBackColor = true
        '
        'SecondCheckBox
        '
        Me.SecondCheckBox.AutoSize = true
        Me.SecondCheckBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SecondCheckBox.Font = New System.Drawing.Font("Arial Narrow", 9!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.SecondCheckBox.Location = New System.Drawing.Point(0, 0)
        Me.SecondCheckBox.Name = "ckh"
        Me.SecondCheckBox.Size = New System.Drawing.Size(2274, 42)
        Me.SecondCheckBox.TabIndex = 263
        Me.SecondCheckBox.Text = "Mostrar Mapas"
        Me.SecondCheckBox.UseVisualStyleBackColor = true
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 803)
        Me.ButtonPanel.Name = "Panel1"
        Me.ButtonPanel.Size = New System.Drawing.Size(2274, 75)
        Me.ButtonPanel.TabIndex = 306
        Me.ButtonPanel.Text = "Panel1"
        '
        'OkButton
        '
        Me.OkButton.Id = "Proceso"
        Me.OkButton.Location = New System.Drawing.Point(1091, 3)
        Me.OkButton.Name = "ckj"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 259
        Me.OkButton.Text = "Iniciar"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "Cancelar"
        Me.CancelButton.Location = New System.Drawing.Point(811, 3)
        Me.CancelButton.Name = "ckk"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 258
        Me.CancelButton.Text = "Cancel"
        '
        'SettingsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4!, 11!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer), CType(CType(240,Byte),Integer))
        Me.ClientSize = New System.Drawing.Size(2274, 1597)
        Me.Controls.Add(Me.OptionsGroup)
        Me.Controls.Add(Me.DetailsGroup)
        Me.Controls.Add(Me.ModeGroup)
        Me.Controls.Add(Me.SecondCheckBox)
        Me.Controls.Add(Me.ButtonPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "cc"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.Text = "Detalles del Monitoreo"
        Me.ModeGroup.ResumeLayout(false)
        Me.DetailsGroup.ResumeLayout(false)
        Me.DetailsPanel.ResumeLayout(false)
        Me.DetailsPanel.PerformLayout
        Me.HeaderPanel.ResumeLayout(false)
        Me.HeaderPanel.PerformLayout
        Me.ValuesGroup.ResumeLayout(false)
        Me.ValuesGroup.PerformLayout
        Me.OptionsGroup.ResumeLayout(false)
        Me.OptionsPanel.ResumeLayout(false)
        Me.OptionsPanel.PerformLayout
        Me.ButtonPanel.ResumeLayout(false)
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

    Friend WithEvents ModeGroup As Windows.Forms.GroupBox
    Friend WithEvents ModeComboBox As Windows.Forms.ComboBox
    Friend WithEvents DetailsGroup As Windows.Forms.GroupBox
    Friend WithEvents DetailsPanel As Windows.Forms.Panel
    Friend WithEvents HeaderPanel As Windows.Forms.Panel
    Friend WithEvents HeaderLabel As Windows.Forms.Label
    Friend WithEvents HeaderTextBox As Windows.Forms.TextBox
    Friend WithEvents HeaderSuffixLabel As Windows.Forms.Label
    Friend WithEvents NameLabel As Windows.Forms.Label
    Friend WithEvents TitleLabel As Windows.Forms.Label
    Friend WithEvents NameTextBox As Windows.Forms.TextBox
    Friend WithEvents TitleTextBox As Windows.Forms.TextBox
    Friend WithEvents TitleSuffixLabel As Windows.Forms.Label
    Friend WithEvents CaptionLabel As Windows.Forms.Label
    Friend WithEvents ValuesGroup As Windows.Forms.GroupBox
    Friend WithEvents ValueLabel As Windows.Forms.Label
    Friend WithEvents ValueTextBox As Windows.Forms.TextBox
    Friend WithEvents ValueRangeSuffixLabel As Windows.Forms.Label
    Friend WithEvents ValueCaptionLabel As Windows.Forms.Label
    Friend WithEvents ValueCaptionTextBox As Windows.Forms.TextBox
    Friend WithEvents ValueHeaderSuffixLabel As Windows.Forms.Label
    Friend WithEvents ValueHeaderLabel As Windows.Forms.Label
    Friend WithEvents ValueHeaderTextBox As Windows.Forms.TextBox
    Friend WithEvents ValueNoteSuffixLabel As Windows.Forms.Label
    Friend WithEvents OptionsGroup As Windows.Forms.GroupBox
    Friend WithEvents OptionsPanel As Windows.Forms.Panel
    Friend WithEvents FirstCheckBox As Windows.Forms.CheckBox
    Friend WithEvents SecondCheckBox As Windows.Forms.CheckBox
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents HintLabel As Windows.Forms.Label
    Friend WithEvents HintSuffixLabel As Windows.Forms.Label
    Friend WithEvents HintTextBox As Windows.Forms.TextBox
    Friend WithEvents NoteLabel As Windows.Forms.Label
    Friend WithEvents NoteTextBox As Windows.Forms.TextBox
End Class
