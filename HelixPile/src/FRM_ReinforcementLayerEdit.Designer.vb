<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_ReinforcementLayerEdit
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.BarCountLabel = New System.Windows.Forms.Label()
        Me.BarCountBox = New System.Windows.Forms.TextBox()
        Me.RebarCombo = New System.Windows.Forms.ComboBox()
        Me.FirstPointGroup = New System.Windows.Forms.GroupBox()
        Me.Y1Label = New System.Windows.Forms.Label()
        Me.Y1Box = New System.Windows.Forms.TextBox()
        Me.X1Label = New System.Windows.Forms.Label()
        Me.X1Box = New System.Windows.Forms.TextBox()
        Me.SecondPointGroup = New System.Windows.Forms.GroupBox()
        Me.Y2Label = New System.Windows.Forms.Label()
        Me.Y2Box = New System.Windows.Forms.TextBox()
        Me.X2Label = New System.Windows.Forms.Label()
        Me.X2Box = New System.Windows.Forms.TextBox()
        Me.LayerGroup = New System.Windows.Forms.GroupBox()
        Me.PlacementButton = New Elegant.Ui.SplitButton()
        Me.PlacementMenu = New Elegant.Ui.PopupMenu(Me.components)
        Me.PlacementTopToggle = New Elegant.Ui.ToggleButton()
        Me.PlacementMiddleToggle = New Elegant.Ui.ToggleButton()
        Me.PlacementBottomToggle = New Elegant.Ui.ToggleButton()
        Me.AngleGroup = New System.Windows.Forms.GroupBox()
        Me.Ang1Label = New System.Windows.Forms.Label()
        Me.Ang2Box = New System.Windows.Forms.TextBox()
        Me.Ang2Label = New System.Windows.Forms.Label()
        Me.Ang1Box = New System.Windows.Forms.TextBox()
        Me.BParamLabel = New System.Windows.Forms.Label()
        Me.BParamBox = New System.Windows.Forms.TextBox()
        Me.ButtonPanel.SuspendLayout()
        Me.FirstPointGroup.SuspendLayout()
        Me.SecondPointGroup.SuspendLayout()
        Me.LayerGroup.SuspendLayout()
        CType(Me.PlacementMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.AngleGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.SpacerPanel)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 386)
        Me.ButtonPanel.Name = "cwy"
        Me.ButtonPanel.Size = New System.Drawing.Size(325, 79)
        Me.ButtonPanel.TabIndex = 458
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "Cancel"
        Me.OkButton.Location = New System.Drawing.Point(334, 1)
        Me.OkButton.Name = "cwz"
        Me.OkButton.Size = New System.Drawing.Size(379, 79)
        Me.OkButton.TabIndex = 332
        Me.OkButton.Text = "Отмена"
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(307, 1)
        Me.SpacerPanel.Name = "cxa"
        Me.SpacerPanel.Size = New System.Drawing.Size(27, 79)
        Me.SpacerPanel.TabIndex = 295
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.CancelButton.Id = "OK"
        Me.CancelButton.Location = New System.Drawing.Point(1105, 1)
        Me.CancelButton.Name = "cxb"
        Me.CancelButton.Size = New System.Drawing.Size(379, 79)
        Me.CancelButton.TabIndex = 312
        Me.CancelButton.Text = "ОК"
        '
        'NameLabel
        '
        Me.NameLabel.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.NameLabel.Location = New System.Drawing.Point(19, 26)
        Me.NameLabel.Name = "cxc"
        Me.NameLabel.Size = New System.Drawing.Size(298, 28)
        Me.NameLabel.TabIndex = 299
        Me.NameLabel.Text = "Тип арматуры"
        Me.NameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BarCountLabel
        '
        Me.BarCountLabel.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.BarCountLabel.Location = New System.Drawing.Point(30, 27)
        Me.BarCountLabel.Name = "cxd"
        Me.BarCountLabel.Size = New System.Drawing.Size(70, 27)
        Me.BarCountLabel.TabIndex = 433
        Me.BarCountLabel.Text = "nr:"
        Me.BarCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BarCountBox
        '
        Me.BarCountBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.BarCountBox.Location = New System.Drawing.Point(430, 26)
        Me.BarCountBox.Name = "cxe"
        Me.BarCountBox.Size = New System.Drawing.Size(174, 42)
        Me.BarCountBox.TabIndex = 893
        Me.BarCountBox.Text = "1"
        '
        'RebarCombo
        '
        Me.RebarCombo.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.RebarCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.RebarCombo.Location = New System.Drawing.Point(334, 25)
        Me.RebarCombo.Name = "cxf"
        Me.RebarCombo.Size = New System.Drawing.Size(390, 67)
        Me.RebarCombo.TabIndex = 1518
        '
        'FirstPointGroup
        '
        Me.FirstPointGroup.Controls.Add(Me.Y1Label)
        Me.FirstPointGroup.Controls.Add(Me.Y1Box)
        Me.FirstPointGroup.Controls.Add(Me.X1Label)
        Me.FirstPointGroup.Controls.Add(Me.X1Box)
        Me.FirstPointGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.FirstPointGroup.Location = New System.Drawing.Point(1, 33)
        Me.FirstPointGroup.Name = "cxg"
        Me.FirstPointGroup.Size = New System.Drawing.Size(325, 259)
        Me.FirstPointGroup.TabIndex = 1520
        Me.FirstPointGroup.TabStop = True
        Me.FirstPointGroup.Text = "Xн, м"
        '
        'Y1Label
        '
        Me.Y1Label.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Y1Label.Location = New System.Drawing.Point(1517, 66)
        Me.Y1Label.Name = "cxj"
        Me.Y1Label.Size = New System.Drawing.Size(70, 27)
        Me.Y1Label.TabIndex = 284
        Me.Y1Label.Text = "Xк"
        Me.Y1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Y1Box
        '
        Me.Y1Box.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.Y1Box.Location = New System.Drawing.Point(29, 14)
        Me.Y1Box.Name = "cxk"
        Me.Y1Box.Size = New System.Drawing.Size(174, 42)
        Me.Y1Box.TabIndex = 358
        Me.Y1Box.Text = "1"
        '
        'X1Label
        '
        Me.X1Label.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.X1Label.Location = New System.Drawing.Point(256, 66)
        Me.X1Label.Name = "cxh"
        Me.X1Label.Size = New System.Drawing.Size(70, 27)
        Me.X1Label.TabIndex = 428
        Me.X1Label.Text = "Xн"
        Me.X1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'X1Box
        '
        Me.X1Box.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.X1Box.Location = New System.Drawing.Point(334, 14)
        Me.X1Box.Name = "cxi"
        Me.X1Box.Size = New System.Drawing.Size(174, 42)
        Me.X1Box.TabIndex = 1096
        Me.X1Box.Text = "1"
        '
        'SecondPointGroup
        '
        Me.SecondPointGroup.Controls.Add(Me.Y2Label)
        Me.SecondPointGroup.Controls.Add(Me.Y2Box)
        Me.SecondPointGroup.Controls.Add(Me.X2Label)
        Me.SecondPointGroup.Controls.Add(Me.X2Box)
        Me.SecondPointGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SecondPointGroup.Location = New System.Drawing.Point(1, 428)
        Me.SecondPointGroup.Name = "cxl"
        Me.SecondPointGroup.Size = New System.Drawing.Size(325, 259)
        Me.SecondPointGroup.TabIndex = 445
        Me.SecondPointGroup.TabStop = True
        Me.SecondPointGroup.Text = "Радиус, м"
        '
        'Y2Label
        '
        Me.Y2Label.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Y2Label.Location = New System.Drawing.Point(1517, 66)
        Me.Y2Label.Name = "cxm"
        Me.Y2Label.Size = New System.Drawing.Size(70, 27)
        Me.Y2Label.TabIndex = 284
        Me.Y2Label.Text = "Xк"
        Me.Y2Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Y2Box
        '
        Me.Y2Box.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.Y2Box.Location = New System.Drawing.Point(29, 14)
        Me.Y2Box.Name = "cxn"
        Me.Y2Box.Size = New System.Drawing.Size(174, 42)
        Me.Y2Box.TabIndex = 358
        Me.Y2Box.Text = "1"
        '
        'X2Label
        '
        Me.X2Label.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.X2Label.Location = New System.Drawing.Point(256, 27)
        Me.X2Label.Name = "cxo"
        Me.X2Label.Size = New System.Drawing.Size(70, 27)
        Me.X2Label.TabIndex = 428
        Me.X2Label.Text = "Xн"
        Me.X2Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'X2Box
        '
        Me.X2Box.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.X2Box.Location = New System.Drawing.Point(334, 26)
        Me.X2Box.Name = "cxp"
        Me.X2Box.Size = New System.Drawing.Size(174, 42)
        Me.X2Box.TabIndex = 1096
        Me.X2Box.Text = "1"
        '
        'LayerGroup
        '
        Me.LayerGroup.Controls.Add(Me.PlacementButton)
        Me.LayerGroup.Controls.Add(Me.BarCountLabel)
        Me.LayerGroup.Controls.Add(Me.BarCountBox)
        Me.LayerGroup.Controls.Add(Me.RebarCombo)
        Me.LayerGroup.Controls.Add(Me.NameLabel)
        Me.LayerGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.LayerGroup.Location = New System.Drawing.Point(1, 1)
        Me.LayerGroup.Name = "cxq"
        Me.LayerGroup.Size = New System.Drawing.Size(325, 33)
        Me.LayerGroup.TabIndex = 450
        Me.LayerGroup.TabStop = True
        Me.LayerGroup.Text = "Армирование"
        '
        'PlacementButton
        '
        Me.PlacementButton.DescriptionText = Nothing
        Me.PlacementButton.Id = "Look"
        Me.PlacementButton.Location = New System.Drawing.Point(20, 256)
        Me.PlacementButton.Name = "cxy"
        Me.PlacementButton.Popup = Me.PlacementMenu
        Me.PlacementButton.Size = New System.Drawing.Size(314, 296)
        Me.PlacementButton.TabIndex = 1519
        Me.PlacementButton.Text = "Вид"
        Me.PlacementButton.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PlacementButton.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        '
        'PlacementMenu
        '
        Me.PlacementMenu.Items.AddRange(New System.Windows.Forms.Control() {Me.PlacementTopToggle, Me.PlacementMiddleToggle, Me.PlacementBottomToggle})
        Me.PlacementMenu.KeepPopupsWithOffsetPlacementWithinPlacementArea = True
        Me.PlacementMenu.PlacementMode = Elegant.Ui.PopupPlacementMode.Top
        Me.PlacementMenu.Size = New System.Drawing.Size(45, 45)
        '
        'PlacementTopToggle
        '
        Me.PlacementTopToggle.DescriptionText = "Отображение С-арматуры, как S=A, элемент остаётся точкой"
        Me.PlacementTopToggle.Id = "TOG_R_Always"
        Me.PlacementTopToggle.InformativenessMinimumLevel = "Expert"
        Me.PlacementTopToggle.Location = New System.Drawing.Point(3, 3)
        Me.PlacementTopToggle.Name = "cya"
        Me.PlacementTopToggle.RadioGroupName = "Look"
        Me.PlacementTopToggle.Size = New System.Drawing.Size(2648, 293)
        Me.PlacementTopToggle.TabIndex = 2
        Me.PlacementTopToggle.Tag = "256"
        Me.PlacementTopToggle.Text = "Круг"
        '
        'PlacementMiddleToggle
        '
        Me.PlacementMiddleToggle.DescriptionText = "Круг всегда круг"
        Me.PlacementMiddleToggle.Id = "TOG_R_Never"
        Me.PlacementMiddleToggle.InformativenessMinimumLevel = "Expert"
        Me.PlacementMiddleToggle.Location = New System.Drawing.Point(3, 298)
        Me.PlacementMiddleToggle.Name = "cyc"
        Me.PlacementMiddleToggle.RadioGroupName = "Look"
        Me.PlacementMiddleToggle.Size = New System.Drawing.Size(2648, 293)
        Me.PlacementMiddleToggle.TabIndex = 16
        Me.PlacementMiddleToggle.Tag = "Scaling"
        Me.PlacementMiddleToggle.Text = "Никогда"
        '
        'PlacementBottomToggle
        '
        Me.PlacementBottomToggle.DescriptionText = "Круг рисуется, если при масштабировании получается более 5 пикселей"
        Me.PlacementBottomToggle.Id = "TOG_R_ThickerThen5"
        Me.PlacementBottomToggle.InformativenessMinimumLevel = "Expert"
        Me.PlacementBottomToggle.Location = New System.Drawing.Point(3, 34)
        Me.PlacementBottomToggle.Name = "cyb"
        Me.PlacementBottomToggle.RadioGroupName = "Look"
        Me.PlacementBottomToggle.Size = New System.Drawing.Size(2648, 293)
        Me.PlacementBottomToggle.TabIndex = 15
        Me.PlacementBottomToggle.Tag = "16"
        Me.PlacementBottomToggle.Text = "Если толще 5 пикс"
        '
        'AngleGroup
        '
        Me.AngleGroup.Controls.Add(Me.Ang1Label)
        Me.AngleGroup.Controls.Add(Me.Ang2Box)
        Me.AngleGroup.Controls.Add(Me.Ang2Label)
        Me.AngleGroup.Controls.Add(Me.Ang1Box)
        Me.AngleGroup.Controls.Add(Me.BParamLabel)
        Me.AngleGroup.Controls.Add(Me.BParamBox)
        Me.AngleGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.AngleGroup.Location = New System.Drawing.Point(1, 442)
        Me.AngleGroup.Name = "cxr"
        Me.AngleGroup.Size = New System.Drawing.Size(325, 297)
        Me.AngleGroup.TabIndex = 300
        Me.AngleGroup.TabStop = True
        Me.AngleGroup.Text = "Шаг"
        '
        'Ang1Label
        '
        Me.Ang1Label.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Ang1Label.Location = New System.Drawing.Point(375, 259)
        Me.Ang1Label.Name = "cxu"
        Me.Ang1Label.Size = New System.Drawing.Size(37, 79)
        Me.Ang1Label.TabIndex = 894
        Me.Ang1Label.Text = "10º"
        Me.Ang1Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ang2Box
        '
        Me.Ang2Box.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.Ang2Box.Location = New System.Drawing.Point(29, 263)
        Me.Ang2Box.Name = "cxv"
        Me.Ang2Box.Size = New System.Drawing.Size(174, 42)
        Me.Ang2Box.TabIndex = 44
        Me.Ang2Box.Text = "1"
        '
        'Ang2Label
        '
        Me.Ang2Label.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.Ang2Label.Location = New System.Drawing.Point(22, 260)
        Me.Ang2Label.Name = "cxw"
        Me.Ang2Label.Size = New System.Drawing.Size(263, 43)
        Me.Ang2Label.TabIndex = 378
        Me.Ang2Label.Text = "Шаг по угловой координате"
        Me.Ang2Label.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Ang1Box
        '
        Me.Ang1Box.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.Ang1Box.Location = New System.Drawing.Point(334, 263)
        Me.Ang1Box.Name = "cxx"
        Me.Ang1Box.Size = New System.Drawing.Size(174, 42)
        Me.Ang1Box.TabIndex = 1100
        Me.Ang1Box.Text = "1"
        '
        'BParamLabel
        '
        Me.BParamLabel.Font = New System.Drawing.Font("Segoe UI Light", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(204, Byte))
        Me.BParamLabel.Location = New System.Drawing.Point(405, 25)
        Me.BParamLabel.Name = "cxs"
        Me.BParamLabel.Size = New System.Drawing.Size(405, 66)
        Me.BParamLabel.TabIndex = 311
        Me.BParamLabel.Text = "Шаг по кол-ву арм. стержней в радиальном направлении"
        Me.BParamLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BParamBox
        '
        Me.BParamBox.BackColor = System.Drawing.Color.FromArgb(444, 444, 169)
        Me.BParamBox.Location = New System.Drawing.Point(430, 24)
        Me.BParamBox.Name = "cxt"
        Me.BParamBox.Size = New System.Drawing.Size(174, 42)
        Me.BParamBox.TabIndex = 392
        Me.BParamBox.Text = "1"
        '
        'FRM_ReinforcementLayerEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(325, 1558)
        Me.Controls.Add(Me.AngleGroup)
        Me.Controls.Add(Me.SecondPointGroup)
        Me.Controls.Add(Me.FirstPointGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Controls.Add(Me.LayerGroup)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_ReinforcementLayerEdit"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Арматурный слой"
        Me.ButtonPanel.ResumeLayout(False)
        Me.FirstPointGroup.ResumeLayout(False)
        Me.FirstPointGroup.PerformLayout()
        Me.SecondPointGroup.ResumeLayout(False)
        Me.SecondPointGroup.PerformLayout()
        Me.LayerGroup.ResumeLayout(False)
        Me.LayerGroup.PerformLayout()
        CType(Me.PlacementMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.AngleGroup.ResumeLayout(False)
        Me.AngleGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents NameLabel As Label
    Friend WithEvents BarCountLabel As Label
    Friend WithEvents BarCountBox As TextBox
    Friend WithEvents RebarCombo As ComboBox
    Friend WithEvents FirstPointGroup As GroupBox
    Friend WithEvents X1Label As Label
    Friend WithEvents X1Box As TextBox
    Friend WithEvents Y1Label As Label
    Friend WithEvents Y1Box As TextBox
    Friend WithEvents SecondPointGroup As GroupBox
    Friend WithEvents Y2Label As Label
    Friend WithEvents Y2Box As TextBox
    Friend WithEvents X2Label As Label
    Friend WithEvents X2Box As TextBox
    Friend WithEvents LayerGroup As GroupBox
    Friend WithEvents AngleGroup As GroupBox
    Friend WithEvents BParamLabel As Label
    Friend WithEvents BParamBox As TextBox
    Friend WithEvents Ang1Label As Label
    Friend WithEvents Ang2Box As TextBox
    Friend WithEvents Ang2Label As Label
    Friend WithEvents Ang1Box As TextBox
    Friend WithEvents PlacementButton As Elegant.Ui.SplitButton
    Friend WithEvents PlacementMenu As Elegant.Ui.PopupMenu
    Friend WithEvents PlacementTopToggle As Elegant.Ui.ToggleButton
    Friend WithEvents PlacementBottomToggle As Elegant.Ui.ToggleButton
    Friend WithEvents PlacementMiddleToggle As Elegant.Ui.ToggleButton
End Class
