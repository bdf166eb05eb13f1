<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FEM3D_soilStratigraphy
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
        Me.Tabs = New System.Windows.Forms.TabControl()
        Me.BoringTab = New System.Windows.Forms.TabPage()
        Me.CheckBoringsButton = New System.Windows.Forms.Button()
        Me.BoringLabel = New System.Windows.Forms.Label()
        Me.BoringBox = New System.Windows.Forms.ComboBox()
        Me.FirstTab = New System.Windows.Forms.TabPage()
        Me.ModelTab = New System.Windows.Forms.TabPage()
        Me.RestructureLabel = New System.Windows.Forms.Label()
        Me.RestructureTypeBox = New System.Windows.Forms.ComboBox()
        Me.ExtrapolationLabel = New System.Windows.Forms.Label()
        Me.ExtrapolationTypeBox = New System.Windows.Forms.ComboBox()
        Me.StratigraphyTypeBox = New System.Windows.Forms.ComboBox()
        Me.StratigraphyTypeGroup = New System.Windows.Forms.GroupBox()
        Me.StratigraphyTypeLabel = New System.Windows.Forms.Label()
        Me.TabsGroup = New System.Windows.Forms.GroupBox()
        Me.ButtonGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.Tabs.SuspendLayout()
        Me.BoringTab.SuspendLayout()
        Me.ModelTab.SuspendLayout()
        Me.StratigraphyTypeGroup.SuspendLayout()
        Me.TabsGroup.SuspendLayout()
        Me.ButtonGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.Tabs.Controls.Add(Me.BoringTab)
        Me.Tabs.Controls.Add(Me.ModelTab)
        Me.Tabs.Controls.Add(Me.FirstTab)
        Me.Tabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tabs.Location = New System.Drawing.Point(3, 27)
        Me.Tabs.Name = "TabControl1"
        Me.Tabs.SelectedIndex = 0
        Me.Tabs.Size = New System.Drawing.Size(2088, 62)
        Me.Tabs.TabIndex = 1
        '
        'TabPage1
        '
        Me.BoringTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.BoringTab.Controls.Add(Me.CheckBoringsButton)
        Me.BoringTab.Controls.Add(Me.BoringLabel)
        Me.BoringTab.Controls.Add(Me.BoringBox)
        Me.BoringTab.Location = New System.Drawing.Point(15, 68)
        Me.BoringTab.Name = "TabPage1"
        Me.BoringTab.Padding = New System.Windows.Forms.Padding(3)
        Me.BoringTab.Size = New System.Drawing.Size(2078, 404)
        Me.BoringTab.TabIndex = 0
        Me.BoringTab.Text = "Input data from Borings"
        '
        'Button1
        '
        Me.CheckBoringsButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.CheckBoringsButton.Location = New System.Drawing.Point(786, 321)
        Me.CheckBoringsButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CheckBoringsButton.Name = "Button1"
        Me.CheckBoringsButton.Size = New System.Drawing.Size(1516, 69)
        Me.CheckBoringsButton.TabIndex = 3
        Me.CheckBoringsButton.Text = "Modify Boring"
        Me.CheckBoringsButton.UseVisualStyleBackColor = False
        '
        'GroupBox1
        '
        Me.BoringLabel.AutoSize = True
        Me.BoringLabel.Location = New System.Drawing.Point(5, 43)
        Me.BoringLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.BoringLabel.Name = "GroupBox1"
        Me.BoringLabel.Size = New System.Drawing.Size(893, 24)
        Me.BoringLabel.TabIndex = 15
        Me.BoringLabel.Text = "Boring ID to use as stratigraphy model"
        '
        'CBX_refBoring
        '
        Me.BoringBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.BoringBox.FormattingEnabled = True
        Me.BoringBox.Location = New System.Drawing.Point(284, 74)
        Me.BoringBox.Name = "CBX_refBoring"
        Me.BoringBox.Size = New System.Drawing.Size(1101, 67)
        Me.BoringBox.TabIndex = 3
        '
        'TabPage4
        '
        Me.FirstTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.FirstTab.Location = New System.Drawing.Point(15, 68)
        Me.FirstTab.Name = "TabPage4"
        Me.FirstTab.Padding = New System.Windows.Forms.Padding(3)
        Me.FirstTab.Size = New System.Drawing.Size(2078, 404)
        Me.FirstTab.TabIndex = 1
        Me.FirstTab.Text = "Modeling with DEEPSOIL library"
        '
        'TabPage2
        '
        Me.ModelTab.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ModelTab.Controls.Add(Me.RestructureLabel)
        Me.ModelTab.Controls.Add(Me.RestructureTypeBox)
        Me.ModelTab.Controls.Add(Me.ExtrapolationLabel)
        Me.ModelTab.Controls.Add(Me.ExtrapolationTypeBox)
        Me.ModelTab.Location = New System.Drawing.Point(15, 68)
        Me.ModelTab.Name = "TabPage2"
        Me.ModelTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ModelTab.Size = New System.Drawing.Size(2078, 404)
        Me.ModelTab.TabIndex = 2
        Me.ModelTab.Text = "Stratigraphy from Geological modeling"
        '
        'Label3
        '
        Me.RestructureLabel.AutoSize = True
        Me.RestructureLabel.Location = New System.Drawing.Point(5, 174)
        Me.RestructureLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.RestructureLabel.Name = "Label3"
        Me.RestructureLabel.Size = New System.Drawing.Size(468, 24)
        Me.RestructureLabel.TabIndex = 17
        Me.RestructureLabel.Text = "How to extrapolate Layers"
        '
        'ComboBox3
        '
        Me.RestructureTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RestructureTypeBox.FormattingEnabled = True
        Me.RestructureTypeBox.Items.AddRange(New Object() {"Simplified (lighter)", "Exact (heavier)"})
        Me.RestructureTypeBox.Location = New System.Drawing.Point(900, 260)
        Me.RestructureTypeBox.Name = "ComboBox3"
        Me.RestructureTypeBox.Size = New System.Drawing.Size(358, 67)
        Me.RestructureTypeBox.TabIndex = 5
        '
        'Label2
        '
        Me.ExtrapolationLabel.AutoSize = True
        Me.ExtrapolationLabel.Location = New System.Drawing.Point(5, 25)
        Me.ExtrapolationLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.ExtrapolationLabel.Name = "Label2"
        Me.ExtrapolationLabel.Size = New System.Drawing.Size(309, 24)
        Me.ExtrapolationLabel.TabIndex = 15
        Me.ExtrapolationLabel.Text = "How to restructure Boring"
        '
        'ComboBox2
        '
        Me.ExtrapolationTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ExtrapolationTypeBox.FormattingEnabled = True
        Me.ExtrapolationTypeBox.Items.AddRange(New Object() {"Not at all", "To Stratum index"})
        Me.ExtrapolationTypeBox.Location = New System.Drawing.Point(900, 22)
        Me.ExtrapolationTypeBox.Name = "ComboBox2"
        Me.ExtrapolationTypeBox.Size = New System.Drawing.Size(358, 67)
        Me.ExtrapolationTypeBox.TabIndex = 3
        '
        'TBX_stratType
        '
        Me.StratigraphyTypeBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StratigraphyTypeBox.FormattingEnabled = True
        Me.StratigraphyTypeBox.Items.AddRange(New Object() {"Raw Data from SASW or else  (Beta version)", "Merge of different Boring, of continuous Layers"})
        Me.StratigraphyTypeBox.Location = New System.Drawing.Point(307, 66)
        Me.StratigraphyTypeBox.Name = "TBX_stratType"
        Me.StratigraphyTypeBox.Size = New System.Drawing.Size(811, 67)
        Me.StratigraphyTypeBox.TabIndex = 1
        '
        'GroupBox_formChoose
        '
        Me.StratigraphyTypeGroup.Controls.Add(Me.StratigraphyTypeLabel)
        Me.StratigraphyTypeGroup.Controls.Add(Me.StratigraphyTypeBox)
        Me.StratigraphyTypeGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.StratigraphyTypeGroup.Location = New System.Drawing.Point(0, 0)
        Me.StratigraphyTypeGroup.Name = "GroupBox_formChoose"
        Me.StratigraphyTypeGroup.Size = New System.Drawing.Size(2159, 321)
        Me.StratigraphyTypeGroup.TabIndex = 1
        Me.StratigraphyTypeGroup.TabStop = False
        '
        'Label1
        '
        Me.StratigraphyTypeLabel.AutoSize = True
        Me.StratigraphyTypeLabel.Location = New System.Drawing.Point(20, 67)
        Me.StratigraphyTypeLabel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.StratigraphyTypeLabel.Name = "Label1"
        Me.StratigraphyTypeLabel.Size = New System.Drawing.Size(36, 24)
        Me.StratigraphyTypeLabel.TabIndex = 2
        Me.StratigraphyTypeLabel.Text = "Input Stratigraphy Type"
        '
        'GroupBox_formInput
        '
        Me.TabsGroup.Controls.Add(Me.Tabs)
        Me.TabsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabsGroup.Location = New System.Drawing.Point(0, 321)
        Me.TabsGroup.Name = "GroupBox_formInput"
        Me.TabsGroup.Size = New System.Drawing.Size(2159, 326)
        Me.TabsGroup.TabIndex = 2
        Me.TabsGroup.TabStop = False
        '
        'GroupBox_ok_cancel
        '
        Me.ButtonGroup.Controls.Add(Me.CancelButton)
        Me.ButtonGroup.Controls.Add(Me.OkButton)
        Me.ButtonGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroup.Location = New System.Drawing.Point(0, 886)
        Me.ButtonGroup.Name = "GroupBox_ok_cancel"
        Me.ButtonGroup.Size = New System.Drawing.Size(2159, 173)
        Me.ButtonGroup.TabIndex = 3
        Me.ButtonGroup.TabStop = False
        '
        'BTN_cancel
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.CancelButton.Location = New System.Drawing.Point(870, 25)
        Me.CancelButton.Margin = New System.Windows.Forms.Padding(2)
        Me.CancelButton.Name = "BTN_cancel"
        Me.CancelButton.Size = New System.Drawing.Size(333, 69)
        Me.CancelButton.TabIndex = 2
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = False
        '
        'BTN_ok
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.OkButton.Location = New System.Drawing.Point(386, 26)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(2)
        Me.OkButton.Name = "BTN_ok"
        Me.OkButton.Size = New System.Drawing.Size(333, 69)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = False
        '
        'FRM_FEM3D_soilStratigraphy
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2159, 887)
        Me.Controls.Add(Me.ButtonGroup)
        Me.Controls.Add(Me.TabsGroup)
        Me.Controls.Add(Me.StratigraphyTypeGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_FEM3D_soilStratigraphy"
        Me.ShowIcon = False
        Me.Text = "SoilProfile Form DEEPSOIL"
        Me.Tabs.ResumeLayout(False)
        Me.BoringTab.ResumeLayout(False)
        Me.BoringTab.PerformLayout()
        Me.ModelTab.ResumeLayout(False)
        Me.ModelTab.PerformLayout()
        Me.StratigraphyTypeGroup.ResumeLayout(False)
        Me.StratigraphyTypeGroup.PerformLayout()
        Me.TabsGroup.ResumeLayout(False)
        Me.ButtonGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Tabs As TabControl
    Friend WithEvents FirstTab As TabPage
    Friend WithEvents StratigraphyTypeBox As ComboBox
    Friend WithEvents StratigraphyTypeGroup As GroupBox
    Friend WithEvents StratigraphyTypeLabel As Label
    Friend WithEvents TabsGroup As GroupBox
    Friend WithEvents BoringTab As TabPage
    Friend WithEvents ButtonGroup As GroupBox
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents CheckBoringsButton As Button
    Friend WithEvents BoringLabel As Label
    Friend WithEvents BoringBox As ComboBox
    Friend WithEvents ModelTab As TabPage
    Friend WithEvents RestructureLabel As Label
    Friend WithEvents RestructureTypeBox As ComboBox
    Friend WithEvents ExtrapolationLabel As Label
    Friend WithEvents ExtrapolationTypeBox As ComboBox
End Class
