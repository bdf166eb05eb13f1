Partial Class FRM_Snap
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents InputBox As System.Windows.Forms.TextBox
    Friend WithEvents PromptLabel As System.Windows.Forms.Label
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents ErrorNotifier As System.Windows.Forms.ErrorProvider
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Snap))
        Me.InputBox = New System.Windows.Forms.TextBox()
        Me.PromptLabel = New System.Windows.Forms.Label()
        Me.ErrorNotifier = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'InputBox
        '
        Me.InputBox.Location = New System.Drawing.Point(27, 70)
        Me.InputBox.Name = "TXT_Pr1"
        Me.InputBox.Size = New System.Drawing.Size(364, 42)
        Me.InputBox.TabIndex = 1
        Me.InputBox.Text = "30"
        '
        'PromptLabel
        '
        Me.PromptLabel.Location = New System.Drawing.Point(19, 1)
        Me.PromptLabel.Name = "BTNlabel"
        Me.PromptLabel.Size = New System.Drawing.Size(843, 70)
        Me.PromptLabel.TabIndex = 0
        Me.PromptLabel.Text = "Snap value"
        Me.PromptLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ErrorNotifier
        '
        Me.ErrorNotifier.ContainerControl = Me
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'OkButton
        '
        Me.OkButton.Id = "DialogOK"
        Me.OkButton.Location = New System.Drawing.Point(20, 390)
        Me.OkButton.Name = "BTNok"
        Me.OkButton.Size = New System.Drawing.Size(37, 69)
        Me.OkButton.TabIndex = 78
        Me.OkButton.Text = "Ok"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "DialogCancel"
        Me.CancelButton.Location = New System.Drawing.Point(390, 390)
        Me.CancelButton.Name = "BTNcancel"
        Me.CancelButton.Size = New System.Drawing.Size(174, 69)
        Me.CancelButton.TabIndex = 79
        Me.CancelButton.Text = "Cancel"
        '
        'FRM_Snap
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(35, 364)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.PromptLabel)
        Me.Controls.Add(Me.InputBox)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Snap"
        Me.ShowInTaskbar = False
        Me.Text = "Generating Spline Diagram"
        CType(Me.ErrorNotifier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
