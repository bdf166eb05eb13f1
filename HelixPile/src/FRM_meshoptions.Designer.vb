<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_meshoptions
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
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.UserMeshGroup = New System.Windows.Forms.GroupBox()
        Me.UserMeshCheckBox = New System.Windows.Forms.CheckBox()
        Me.RefinementComboBox = New System.Windows.Forms.ComboBox()
        Me.RefinementLabel = New System.Windows.Forms.Label()
        Me.SoilFemLabel = New System.Windows.Forms.Label()
        Me.SoilFemTextBox = New Elegant.Ui.TextBox()
        Me.NpileFemLabel = New System.Windows.Forms.Label()
        Me.NpileFemTextBox = New Elegant.Ui.TextBox()
        Me.NpilePyLabel = New System.Windows.Forms.Label()
        Me.NpilePyTextBox = New Elegant.Ui.TextBox()
        Me.PyGroup = New System.Windows.Forms.GroupBox()
        Me.FemGroup = New System.Windows.Forms.GroupBox()
        Me.SoilUnitLabel = New System.Windows.Forms.Label()
        Me.RaftUnitLabel = New System.Windows.Forms.Label()
        Me.RaftFemLabel = New System.Windows.Forms.Label()
        Me.RaftFemTextBox = New Elegant.Ui.TextBox()
        Me.UserMeshGroup.SuspendLayout()
        Me.PyGroup.SuspendLayout()
        Me.FemGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'BTNCancel
        '
        Me.CancelButton.Id = "31191BA9-5A6E-44DE-80BE-5A4D51A0C7AF"
        Me.CancelButton.Location = New System.Drawing.Point(1093, 328)
        Me.CancelButton.Name = "BTNCancel"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 262
        Me.CancelButton.Text = "Anulează"
        '
        'BTNOk
        '
        Me.OkButton.Id = "A6B07FEF-C7BD-43D7-8504-2D86051F3CD0"
        Me.OkButton.Location = New System.Drawing.Point(802, 328)
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 174
        Me.OkButton.Text = "Ok"
        '
        'GroupBox4
        '
        Me.UserMeshGroup.Controls.Add(Me.UserMeshCheckBox)
        Me.UserMeshGroup.Controls.Add(Me.RefinementComboBox)
        Me.UserMeshGroup.Controls.Add(Me.RefinementLabel)
        Me.UserMeshGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.UserMeshGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.UserMeshGroup.Location = New System.Drawing.Point(0, 0)
        Me.UserMeshGroup.Name = "GroupBox4"
        Me.UserMeshGroup.Size = New System.Drawing.Size(2110, 363)
        Me.UserMeshGroup.TabIndex = 261
        Me.UserMeshGroup.TabStop = False
        '
        'CHKB_UserMesh
        '
        Me.UserMeshCheckBox.AutoSize = True
        Me.UserMeshCheckBox.Location = New System.Drawing.Point(42, 260)
        Me.UserMeshCheckBox.Name = "CHKB_UserMesh"
        Me.UserMeshCheckBox.Size = New System.Drawing.Size(875, 28)
        Me.UserMeshCheckBox.TabIndex = 24
        Me.UserMeshCheckBox.Text = "Je hassert meg meshelendõ példánk feltúrásában"
        Me.UserMeshCheckBox.UseVisualStyleBackColor = True
        '
        'CMBX_refinement
        '
        Me.RefinementComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RefinementComboBox.FormattingEnabled = True
        Me.RefinementComboBox.Items.AddRange(New Object() {"VERY FINE", "FINE", "COARSE", "USER COARSE", "USER VERY COARSE"})
        Me.RefinementComboBox.Location = New System.Drawing.Point(1099, 14)
        Me.RefinementComboBox.Name = "CMBX_refinement"
        Me.RefinementComboBox.Size = New System.Drawing.Size(29, 67)
        Me.RefinementComboBox.TabIndex = 23
        '
        'Label2
        '
        Me.RefinementLabel.AutoSize = True
        Me.RefinementLabel.Location = New System.Drawing.Point(28, 67)
        Me.RefinementLabel.Name = "Label2"
        Me.RefinementLabel.Size = New System.Drawing.Size(1089, 24)
        Me.RefinementLabel.TabIndex = 19
        Me.RefinementLabel.Text = "           Elemek jellemzõ méretének hányszorosa ráccson/ráccsal teli furat deffo" &
    "milodása:"
        '
        'Label4
        '
        Me.SoilFemLabel.AutoSize = True
        Me.SoilFemLabel.Location = New System.Drawing.Point(81, 298)
        Me.SoilFemLabel.Name = "Label4"
        Me.SoilFemLabel.Size = New System.Drawing.Size(468, 24)
        Me.SoilFemLabel.TabIndex = 293
        Me.SoilFemLabel.Text = "Feltúrás törésre való méretezése:"
        '
        'TBX_meshsoilFEM
        '
        Me.SoilFemTextBox.Id = "EAAE00C8-89C7-4BAE-8752-47BFE590DD16"
        Me.SoilFemTextBox.Location = New System.Drawing.Point(31, 304)
        Me.SoilFemTextBox.Name = "TBX_meshsoilFEM"
        Me.SoilFemTextBox.Size = New System.Drawing.Size(261, 67)
        Me.SoilFemTextBox.TabIndex = 301
        Me.SoilFemTextBox.Text = "6"
        Me.SoilFemTextBox.TextEditorWidth = 39
        '
        'Label5
        '
        Me.NpileFemLabel.AutoSize = True
        Me.NpileFemLabel.Location = New System.Drawing.Point(76, 72)
        Me.NpileFemLabel.Name = "Label5"
        Me.NpileFemLabel.Size = New System.Drawing.Size(893, 24)
        Me.NpileFemLabel.TabIndex = 304
        Me.NpileFemLabel.Text = "Rács elemzése kiértékelésekor, ülõ állapotra:"
        '
        'TBX_MeshNpileFEM
        '
        Me.NpileFemTextBox.Id = "EB76CC8F-5E41-4055-AB93-7501EAEEF47F"
        Me.NpileFemTextBox.Location = New System.Drawing.Point(31, 68)
        Me.NpileFemTextBox.Name = "TBX_MeshNpileFEM"
        Me.NpileFemTextBox.Size = New System.Drawing.Size(261, 67)
        Me.NpileFemTextBox.TabIndex = 306
        Me.NpileFemTextBox.Text = "25"
        Me.NpileFemTextBox.TextEditorWidth = 39
        '
        'Label1
        '
        Me.NpilePyLabel.AutoSize = True
        Me.NpilePyLabel.Location = New System.Drawing.Point(27, 42)
        Me.NpilePyLabel.Name = "Label1"
        Me.NpilePyLabel.Size = New System.Drawing.Size(1521, 24)
        Me.NpilePyLabel.TabIndex = 263
        Me.NpilePyLabel.Text = "A felszínen elhelyezett Y normális elemeim ennyire osszam fel:"
        '
        'TBX_MeshNpilePY
        '
        Me.NpilePyTextBox.Id = "F622A8C5-FFF4-4FC6-8DDD-94C3C8F37D0D"
        Me.NpilePyTextBox.Location = New System.Drawing.Point(398, 27)
        Me.NpilePyTextBox.Name = "TBX_MeshNpilePY"
        Me.NpilePyTextBox.Size = New System.Drawing.Size(261, 67)
        Me.NpilePyTextBox.TabIndex = 54
        Me.NpilePyTextBox.Text = "2"
        Me.NpilePyTextBox.TextEditorWidth = 39
        '
        'GroupBox1
        '
        Me.PyGroup.Controls.Add(Me.NpilePyLabel)
        Me.PyGroup.Controls.Add(Me.NpilePyTextBox)
        Me.PyGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.PyGroup.Enabled = False
        Me.PyGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.PyGroup.Location = New System.Drawing.Point(0, 363)
        Me.PyGroup.Name = "GroupBox1"
        Me.PyGroup.Size = New System.Drawing.Size(2110, 174)
        Me.PyGroup.TabIndex = 390
        Me.PyGroup.TabStop = False
        Me.PyGroup.Text = "Függõleges budapesti (benyomott) cöveimre vonatkozó beállítások:"
        '
        'GroupBox2
        '
        Me.FemGroup.Controls.Add(Me.RaftUnitLabel)
        Me.FemGroup.Controls.Add(Me.RaftFemLabel)
        Me.FemGroup.Controls.Add(Me.RaftFemTextBox)
        Me.FemGroup.Controls.Add(Me.SoilUnitLabel)
        Me.FemGroup.Controls.Add(Me.NpileFemLabel)
        Me.FemGroup.Controls.Add(Me.NpileFemTextBox)
        Me.FemGroup.Controls.Add(Me.SoilFemLabel)
        Me.FemGroup.Controls.Add(Me.SoilFemTextBox)
        Me.FemGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.FemGroup.Enabled = False
        Me.FemGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(122, Byte), Integer))
        Me.FemGroup.Location = New System.Drawing.Point(0, 1102)
        Me.FemGroup.Name = "GroupBox2"
        Me.FemGroup.Size = New System.Drawing.Size(2110, 36)
        Me.FemGroup.TabIndex = 298
        Me.FemGroup.TabStop = False
        Me.FemGroup.Text = "Végeselem háló beállítások"
        '
        'Label18
        '
        Me.SoilUnitLabel.AutoSize = True
        Me.SoilUnitLabel.Location = New System.Drawing.Point(440, 298)
        Me.SoilUnitLabel.Name = "Label18"
        Me.SoilUnitLabel.Size = New System.Drawing.Size(26, 24)
        Me.SoilUnitLabel.TabIndex = 390
        Me.SoilUnitLabel.Text = "db"
        '
        'Label17
        '
        Me.RaftUnitLabel.AutoSize = True
        Me.RaftUnitLabel.Location = New System.Drawing.Point(440, 350)
        Me.RaftUnitLabel.Name = "Label17"
        Me.RaftUnitLabel.Size = New System.Drawing.Size(26, 24)
        Me.RaftUnitLabel.TabIndex = 294
        Me.RaftUnitLabel.Text = "db"
        '
        'Label19
        '
        Me.RaftFemLabel.AutoSize = True
        Me.RaftFemLabel.Location = New System.Drawing.Point(81, 350)
        Me.RaftFemLabel.Name = "Label19"
        Me.RaftFemLabel.Size = New System.Drawing.Size(468, 24)
        Me.RaftFemLabel.TabIndex = 296
        Me.RaftFemLabel.Text = "Üreg törésre való méretezése:"
        '
        'tbx_meshraftFEM
        '
        Me.RaftFemTextBox.Id = "FF70897F-D334-4302-A5C3-51151B631532"
        Me.RaftFemTextBox.Location = New System.Drawing.Point(31, 297)
        Me.RaftFemTextBox.Name = "tbx_meshraftFEM"
        Me.RaftFemTextBox.Size = New System.Drawing.Size(261, 67)
        Me.RaftFemTextBox.TabIndex = 298
        Me.RaftFemTextBox.Text = "6"
        Me.RaftFemTextBox.TextEditorWidth = 39
        '
        'FRM_meshoptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(218, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2110, 1554)
        Me.Controls.Add(Me.FemGroup)
        Me.Controls.Add(Me.PyGroup)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.UserMeshGroup)
        Me.Name = "FRM_meshoptions"
        Me.ShowIcon = False
        Me.Text = "Háló beállítások"
        Me.UserMeshGroup.ResumeLayout(False)
        Me.UserMeshGroup.PerformLayout()
        Me.PyGroup.ResumeLayout(False)
        Me.PyGroup.PerformLayout()
        Me.FemGroup.ResumeLayout(False)
        Me.FemGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents UserMeshGroup As GroupBox
    Friend WithEvents RefinementLabel As Label
    Friend WithEvents RefinementComboBox As ComboBox
    Friend WithEvents UserMeshCheckBox As CheckBox
    Friend WithEvents SoilFemLabel As Label
    Friend WithEvents SoilFemTextBox As Elegant.Ui.TextBox
    Friend WithEvents NpileFemLabel As Label
    Friend WithEvents NpileFemTextBox As Elegant.Ui.TextBox
    Friend WithEvents NpilePyLabel As Label
    Friend WithEvents NpilePyTextBox As Elegant.Ui.TextBox
    Friend WithEvents PyGroup As GroupBox
    Friend WithEvents FemGroup As GroupBox
    Friend WithEvents SoilUnitLabel As Label
    Friend WithEvents RaftUnitLabel As Label
    Friend WithEvents RaftFemLabel As Label
    Friend WithEvents RaftFemTextBox As Elegant.Ui.TextBox
End Class
