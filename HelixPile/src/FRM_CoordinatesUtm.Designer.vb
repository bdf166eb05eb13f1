<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_CoordinatesUtm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_CoordinatesUtm))
        TopPanel = New Panel()
        TitleLabel = New Label()
        ValuesTextBox = New TextBox()
        ZoneHintLabel = New Label()
        NorthingLabel = New Label()
        EastingLabel = New Label()
        NorthingTextBox = New TextBox()
        EastingTextBox = New TextBox()
        ZoneTextBox = New TextBox()
        ButtonsPanel = New Panel()
        LaunchMapperButton = New Elegant.Ui.Button()
        OkButton = New Elegant.Ui.Button()
        SpacerPanel = New Panel()
        CancelDialogButton = New Elegant.Ui.Button()
        UnitsLabel = New Label()
        ElevationLabel = New Label()
        ElevationTextBox = New TextBox()
        ImagePanel = New Panel()
        TopPanel.SuspendLayout()
        ButtonsPanel.SuspendLayout()
        Me.SuspendLayout()
        ' 
        ' Panel2
        ' 
        TopPanel.BackColor = Color.FromArgb(CType(CType(178, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(214, Byte), Integer))
        TopPanel.Controls.Add(TitleLabel)
        TopPanel.Controls.Add(ValuesTextBox)
        TopPanel.Location = New Point(0, 20)
        TopPanel.Name = "Panel2"
        TopPanel.Size = New Size(2089, 293)
        TopPanel.TabIndex = 461
        ' 
        ' Label27
        ' 
        TitleLabel.Location = New Point(3, 0)
        TitleLabel.Name = "Label27"
        TitleLabel.Size = New Size(358, 39)
        TitleLabel.TabIndex = 830
        TitleLabel.Text = "Selection coordinates bouding box limits"
        ' 
        ' TextBox2
        ' 
        ValuesTextBox.AcceptsTab = True
        ValuesTextBox.AllowDrop = True
        ValuesTextBox.Location = New Point(358, 2)
        ValuesTextBox.Multiline = True
        ValuesTextBox.Name = "TextBox2"
        ValuesTextBox.Size = New Size(872, 42)
        ValuesTextBox.TabIndex = 305
        ' 
        ' Label19
        ' 
        ZoneHintLabel.Location = New Point(332, 1098)
        ZoneHintLabel.Name = "Label19"
        ZoneHintLabel.Size = New Size(295, 24)
        ZoneHintLabel.TabIndex = 892
        ZoneHintLabel.Text = "m"
        ZoneHintLabel.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label20
        ' 
        NorthingLabel.Location = New Point(334, 447)
        NorthingLabel.Name = "Label20"
        NorthingLabel.Size = New Size(285, 24)
        NorthingLabel.TabIndex = 1082
        NorthingLabel.Text = "Easting"
        NorthingLabel.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' Label23
        ' 
        EastingLabel.Location = New Point(288, 34)
        EastingLabel.Name = "Label23"
        EastingLabel.Size = New Size(376, 24)
        EastingLabel.TabIndex = 403
        EastingLabel.Text = "Northing"
        EastingLabel.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' TextBox10
        ' 
        NorthingTextBox.Location = New Point(358, 439)
        NorthingTextBox.Name = "TextBox10"
        NorthingTextBox.Size = New Size(872, 42)
        NorthingTextBox.TabIndex = 310
        ' 
        ' TextBox53
        ' 
        EastingTextBox.Location = New Point(358, 61)
        EastingTextBox.Name = "TextBox53"
        EastingTextBox.Size = New Size(872, 42)
        EastingTextBox.TabIndex = 874
        ' 
        ' TextBox20
        ' 
        ZoneTextBox.Location = New Point(358, 289)
        ZoneTextBox.Name = "TextBox20"
        ZoneTextBox.Size = New Size(872, 42)
        ZoneTextBox.TabIndex = 45
        ' 
        ' Panel4
        ' 
        ButtonsPanel.Controls.Add(LaunchMapperButton)
        ButtonsPanel.Controls.Add(OkButton)
        ButtonsPanel.Controls.Add(SpacerPanel)
        ButtonsPanel.Controls.Add(CancelDialogButton)
        ButtonsPanel.Dock = DockStyle.Bottom
        ButtonsPanel.Location = New Point(0, 883)
        ButtonsPanel.Name = "Panel4"
        ButtonsPanel.Size = New Size(3518, 79)
        ButtonsPanel.TabIndex = 908
        ' 
        ' Button1
        ' 
        LaunchMapperButton.Dock = DockStyle.Left
        LaunchMapperButton.Id = "Button1"
        LaunchMapperButton.Location = New Point(0, 0)
        LaunchMapperButton.Name = "Button1"
        LaunchMapperButton.Size = New Size(879, 79)
        LaunchMapperButton.TabIndex = 331
        LaunchMapperButton.Text = "Launch Geo Mapper"
        ' 
        ' Button3
        ' 
        OkButton.Dock = DockStyle.Right
        OkButton.Id = "Button2"
        OkButton.Location = New Point(3519, 0)
        OkButton.Name = "Button3"
        OkButton.Size = New Size(379, 79)
        OkButton.TabIndex = 332
        OkButton.Text = "Ok"
        ' 
        ' Panel8
        ' 
        SpacerPanel.Dock = DockStyle.Right
        SpacerPanel.Location = New Point(3520, 0)
        SpacerPanel.Name = "Panel8"
        SpacerPanel.Size = New Size(66, 79)
        SpacerPanel.TabIndex = 333
        ' 
        ' Button4
        ' 
        CancelDialogButton.Dock = DockStyle.Right
        CancelDialogButton.Id = "Button4"
        CancelDialogButton.Location = New Point(3521, 0)
        CancelDialogButton.Name = "Button4"
        CancelDialogButton.Size = New Size(379, 79)
        CancelDialogButton.TabIndex = 312
        CancelDialogButton.Text = "Cancel"
        ' 
        ' Label17
        ' 
        UnitsLabel.AutoSize = True
        UnitsLabel.Location = New Point(23, 332)
        UnitsLabel.Name = "Label17"
        UnitsLabel.Size = New Size(63, 24)
        UnitsLabel.TabIndex = 362
        UnitsLabel.Text = "Easting"
        ' 
        ' Label24
        ' 
        ElevationLabel.Location = New Point(43, 337)
        ElevationLabel.Name = "Label24"
        ElevationLabel.Size = New Size(897, 24)
        ElevationLabel.TabIndex = 35
        ElevationLabel.Text = "UTM Zone"
        ElevationLabel.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' TextBox21
        ' 
        ElevationTextBox.Location = New Point(358, 330)
        ElevationTextBox.Name = "TextBox21"
        ElevationTextBox.Size = New Size(872, 42)
        ElevationTextBox.TabIndex = 289
        ElevationTextBox.Text = "8.0"
        ' 
        ' Panel9
        ' 
        ImagePanel.BackgroundImage = CType(resources.GetObject("Panel9.BackgroundImage"), Image)
        ImagePanel.BackgroundImageLayout = ImageLayout.None
        ImagePanel.Dock = DockStyle.Right
        ImagePanel.Location = New Point(3522, 0)
        ImagePanel.Name = "Panel9"
        ImagePanel.Size = New Size(3288, 883)
        ImagePanel.TabIndex = 1099
        ' 
        ' FRM_CoordinatesUtm
        ' 
        AutoScaleDimensions = New SizeF(4.0!, 11.0!)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(63, Byte), Integer), CType(CType(64, Byte), Integer))
        ClientSize = New Size(3518, 2250)
        Controls.Add(ImagePanel)
        Controls.Add(ElevationLabel)
        Controls.Add(ElevationTextBox)
        Controls.Add(UnitsLabel)
        Controls.Add(ButtonsPanel)
        Controls.Add(ZoneHintLabel)
        Controls.Add(NorthingLabel)
        Controls.Add(EastingLabel)
        Controls.Add(NorthingTextBox)
        Controls.Add(EastingTextBox)
        Controls.Add(ZoneTextBox)
        Controls.Add(TopPanel)
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        Name = "FRM_CoordinatesUtm"
        ShowIcon = False
        Text = "Coordinates"
        TopPanel.ResumeLayout(False)
        TopPanel.PerformLayout()
        ButtonsPanel.ResumeLayout(False)
        ResumeLayout(False)
        PerformLayout()
    End Sub
    Friend WithEvents TopPanel As Panel
    Friend WithEvents TitleLabel As Label
    Friend WithEvents ValuesTextBox As TextBox
    Friend WithEvents ZoneHintLabel As Label
    Friend WithEvents NorthingLabel As Label
    Friend WithEvents EastingLabel As Label
    Friend WithEvents NorthingTextBox As TextBox
    Friend WithEvents EastingTextBox As TextBox
    Friend WithEvents ZoneTextBox As TextBox
    Friend WithEvents ButtonsPanel As Panel
    Private WithEvents OkButton As Global.Elegant.Ui.Button
    Friend WithEvents SpacerPanel As Panel
    Private WithEvents CancelDialogButton As Global.Elegant.Ui.Button
    Friend WithEvents UnitsLabel As Label
    Private WithEvents LaunchMapperButton As Global.Elegant.Ui.Button
    Friend WithEvents ElevationLabel As Label
    Friend WithEvents ElevationTextBox As TextBox
    Friend WithEvents ImagePanel As Panel
End Class
