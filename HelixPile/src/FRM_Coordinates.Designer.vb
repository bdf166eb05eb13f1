Partial Class FRM_Coordinates
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents lbl_Z As System.Windows.Forms.Label
    Friend WithEvents lbl_X As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Coordinates))
        Me.lbl_Z = New System.Windows.Forms.Label()
        Me.lbl_X = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.TXT_X = New Elegant.Ui.TextBox()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.Panel1 = New System.Windows.Forms.Panel()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbl_Z
        '
        Me.lbl_Z.Location = New System.Drawing.Point(1089, 37)
        Me.lbl_Z.Name = "lbl_Z"
        Me.lbl_Z.Size = New System.Drawing.Size(77, 67)
        Me.lbl_Z.TabIndex = 2
        Me.lbl_Z.Text = "Z (mm)"
        Me.lbl_Z.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl_X
        '
        Me.lbl_X.Location = New System.Drawing.Point(1089, 27)
        Me.lbl_X.Name = "lbl_X"
        Me.lbl_X.Size = New System.Drawing.Size(77, 67)
        Me.lbl_X.TabIndex = 0
        Me.lbl_X.Text = "X (m)"
        Me.lbl_X.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataMember = ""
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "Cmd_Cancel"
        Me.BTNCancel.Location = New System.Drawing.Point(379, 363)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(290, 69)
        Me.BTNCancel.TabIndex = 37
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "Cmd_OK"
        Me.BTNOk.Location = New System.Drawing.Point(18, 363)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(296, 69)
        Me.BTNOk.TabIndex = 257
        Me.BTNOk.Text = "OK"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TXT_Z)
        Me.GroupBox1.Controls.Add(Me.lbl_Z)
        Me.GroupBox1.Controls.Add(Me.TXT_X)
        Me.GroupBox1.Controls.Add(Me.lbl_X)
        Me.GroupBox1.Location = New System.Drawing.Point(2, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(1582, 332)
        Me.GroupBox1.TabIndex = 39
        Me.GroupBox1.TabStop = True
        Me.GroupBox1.Text = "Change"
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "TXT_Z"
        Me.TXT_Z.InformativenessFixedLevel = "L3"
        Me.TXT_Z.LabelText = "Z (mm)"
        Me.TXT_Z.Location = New System.Drawing.Point(42, 37)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(312, 67)
        Me.TXT_Z.TabIndex = 0
        Me.TXT_Z.TextEditorWidth = 304
        '
        'TXT_X
        '
        Me.TXT_X.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X.Id = "TXT_X"
        Me.TXT_X.InformativenessFixedLevel = "L3"
        Me.TXT_X.LabelText = "X (m)"
        Me.TXT_X.Location = New System.Drawing.Point(42, 27)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(312, 67)
        Me.TXT_X.TabIndex = 1
        Me.TXT_X.TextEditorWidth = 304
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.GroupBox1)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Controls.Add(Me.BTNCancel)
        Me.Panel1.Location = New System.Drawing.Point(3, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(322, 871)
        Me.Panel1.TabIndex = 258
        '
        'FRM_Coordinates
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(428, 908)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_Coordinates"
        Me.ShowInTaskbar = True
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Coordinates"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(True)
        Me.Panel1.ResumeLayout(True)
        Me.ResumeLayout(True)

    End Sub
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents TXT_X As Elegant.Ui.TextBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
