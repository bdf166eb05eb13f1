<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_selectsectiontype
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
        PileTypePanel = New Panel()
        PileTypeGroup = New GroupBox()
        SectionGroup = New GroupBox()
        SectionPanel = New Panel()
        HelicalRadio = New RadioButton()
        NonHelicalRadio = New RadioButton()
        ConfirmButton = New Elegant.Ui.Button()
        ButtonGroup = New GroupBox()
        ButtonPanel = New Panel()
        CancelButton = New Elegant.Ui.Button()
        SectionType = New ComboBox()
        PileTypePanel.SuspendLayout()
        PileTypeGroup.SuspendLayout()
        SectionGroup.SuspendLayout()
        SectionPanel.SuspendLayout()
        ButtonGroup.SuspendLayout()
        ButtonPanel.SuspendLayout()
        SuspendLayout()
        ' 
        ' PileTypePanel
        ' 
        PileTypePanel.Controls.Add(NonHelicalRadio)
        PileTypePanel.Controls.Add(HelicalRadio)
        PileTypePanel.Dock = DockStyle.Fill
        PileTypePanel.Location = New Point(2, 27)
        PileTypePanel.Name = "Nl66"
        PileTypePanel.Size = New Size(873, 301)
        PileTypePanel.TabIndex = 892
        ' 
        ' PileTypeGroup
        ' 
        PileTypeGroup.Controls.Add(PileTypePanel)
        PileTypeGroup.Dock = DockStyle.Top
        PileTypeGroup.Location = New Point(1, 1)
        PileTypeGroup.Name = "Nld1"
        PileTypeGroup.Size = New Size(1535, 285)
        PileTypeGroup.TabIndex = 34
        PileTypeGroup.TabStop = True
        PileTypeGroup.Text = "Select pile shaft type"
        ' 
        ' SectionGroup
        ' 
        SectionGroup.Controls.Add(SectionPanel)
        SectionGroup.Dock = DockStyle.Top
        SectionGroup.Enabled = True
        SectionGroup.Location = New Point(1, 285)
        SectionGroup.Name = "Nld4"
        SectionGroup.Size = New Size(1535, 331)
        SectionGroup.TabIndex = 36
        SectionGroup.TabStop = True
        SectionGroup.Text = "Select pile shape"
        ' 
        ' SectionPanel
        ' 
        SectionPanel.Controls.Add(SectionType)
        SectionPanel.Dock = DockStyle.Fill
        SectionPanel.Location = New Point(2, 27)
        SectionPanel.Name = "Nl69"
        SectionPanel.Size = New Size(873, 304)
        SectionPanel.TabIndex = 897
        ' 
        ' HelicalRadio
        ' 
        HelicalRadio.AutoSize = False
        HelicalRadio.Location = New Point(67, 20)
        HelicalRadio.Name = "Nl6b"
        HelicalRadio.Size = New Size(396, 28)
        HelicalRadio.TabIndex = 1
        HelicalRadio.TabStop = False
        HelicalRadio.Text = "Helical pile"
        HelicalRadio.UseVisualStyleBackColor = False
        ' 
        ' NonHelicalRadio
        ' 
        NonHelicalRadio.AutoSize = False
        NonHelicalRadio.Location = New Point(67, 76)
        NonHelicalRadio.Name = "Nl67"
        NonHelicalRadio.Size = New Size(45, 28)
        NonHelicalRadio.TabIndex = 0
        NonHelicalRadio.TabStop = False
        NonHelicalRadio.Text = "No"
        NonHelicalRadio.UseVisualStyleBackColor = False
        ' 
        ' ConfirmButton
        ' 
        ConfirmButton.Dock = DockStyle.Right
        ConfirmButton.Id = "prj_n"
        ConfirmButton.Location = New Point(397, 1)
        ConfirmButton.Name = "Nl70"
        ConfirmButton.Size = New Size(363, 79)
        ConfirmButton.TabIndex = 360
        ConfirmButton.Text = "&Next"
        ' 
        ' ButtonGroup
        ' 
        ButtonGroup.Controls.Add(ButtonPanel)
        ButtonGroup.Dock = DockStyle.Top
        ButtonGroup.Location = New Point(1, 284)
        ButtonGroup.Name = "Nl53"
        ButtonGroup.Size = New Size(1535, 304)
        ButtonGroup.TabIndex = 360
        ButtonGroup.TabStop = True
        ' 
        ' ButtonPanel
        ' 
        ButtonPanel.Controls.Add(CancelButton)
        ButtonPanel.Controls.Add(ConfirmButton)
        ButtonPanel.Dock = DockStyle.Fill
        ButtonPanel.Location = New Point(2, 27)
        ButtonPanel.Name = "Nl6e"
        ButtonPanel.Size = New Size(873, 79)
        ButtonPanel.TabIndex = 897
        ' 
        ' CancelButton
        ' 
        CancelButton.Dock = DockStyle.Right
        CancelButton.Id = "prj_b"
        CancelButton.Location = New Point(871, 1)
        CancelButton.Name = "Nl7a"
        CancelButton.Size = New Size(363, 79)
        CancelButton.TabIndex = 415
        CancelButton.Text = "&Back"
        ' 
        ' SectionType
        ' 
        SectionType.DropDownStyle = ComboBoxStyle.DropDownList
        SectionType.Items.AddRange(New Object() {"Concrete Circular", "Concrete Rectangular", "Concrete Octagon", "Steel I beam", "Steel Circular Pipe", "Steel Solid Circular Beam", "Steel Rectangular Tubular", "Steel Solid Rectangular"})
        SectionType.Location = New Point(78, 27)
        SectionType.Name = "Nl71"
        SectionType.Size = New Size(1101, 67)
        SectionType.TabIndex = 0
        ' 
        ' FRM_selectsectiontype
        ' 
        AutoScaleDimensions = New SizeF(4F, 11F)
        AutoScaleMode = AutoScaleMode.Font
        BackColor = Color.FromArgb(CByte(62), CByte(139), CByte(189))
        ClientSize = New Size(1535, 870)
        Controls.Add(ButtonGroup)
        Controls.Add(SectionGroup)
        Controls.Add(PileTypeGroup)
        Name = "FRM_selectsectiontype"
        ShowIcon = True
        ShowInTaskbar = True
        Text = "Pile Shape and diameter"
        PileTypePanel.ResumeLayout(False)
        PileTypePanel.PerformLayout()
        PileTypeGroup.ResumeLayout(False)
        SectionGroup.ResumeLayout(False)
        SectionPanel.ResumeLayout(False)
        ButtonGroup.ResumeLayout(False)
        ButtonPanel.ResumeLayout(False)
        ResumeLayout(False)
    End Sub
    Friend WithEvents PileTypePanel As Panel
    Friend WithEvents PileTypeGroup As GroupBox
    Friend WithEvents SectionGroup As GroupBox
    Friend WithEvents NonHelicalRadio As RadioButton
    Friend WithEvents HelicalRadio As RadioButton
    Friend WithEvents SectionPanel As Panel
    Friend WithEvents ConfirmButton As Elegant.Ui.Button
    Friend WithEvents ButtonGroup As GroupBox
    Friend WithEvents ButtonPanel As Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents SectionType As ComboBox
End Class
