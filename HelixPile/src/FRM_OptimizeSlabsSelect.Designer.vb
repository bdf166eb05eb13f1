<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_OptimizeSlabsSelect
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
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.FirstGroup = New System.Windows.Forms.GroupBox()
        Me.FirstList = New System.Windows.Forms.ListBox()
        Me.SecondGroup = New System.Windows.Forms.GroupBox()
        Me.SecondList = New System.Windows.Forms.ListBox()
        Me.MainPanel.SuspendLayout()
        Me.FirstGroup.SuspendLayout()
        Me.SecondGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.CancelButton)
        Me.MainPanel.Controls.Add(Me.OkButton)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MainPanel.Location = New System.Drawing.Point(0, NumericConstants.GetInt(1593))
        Me.MainPanel.Name = ChrW(59539)
        Me.MainPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(2647), NumericConstants.GetInt(75))
        Me.MainPanel.TabIndex = 0
        Me.MainPanel.Text = ChrW(59539)
        '
        'CancelButton
        '
        Me.CancelButton.Id = ChrW(62981)
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(1378), NumericConstants.GetInt(2))
        Me.CancelButton.Name = ChrW(58949)
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(37)
        Me.CancelButton.Text = ChrW(57949)
        '
        'OkButton
        '
        Me.OkButton.Id = ChrW(63140)
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(414), NumericConstants.GetInt(2))
        Me.OkButton.Name = ChrW(58960)
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.OkButton.TabIndex = NumericConstants.GetInt(257)
        Me.OkButton.Text = ChrW(62611)
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'FirstGroup
        '
        Me.FirstGroup.Controls.Add(Me.FirstList)
        Me.FirstGroup.Dock = CType(NumericConstants.GetInt(16), System.Windows.Forms.DockStyle)
        Me.FirstGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FirstGroup.Location = New System.Drawing.Point(0, 0)
        Me.FirstGroup.Name = ChrW(62464)
        Me.FirstGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2647), NumericConstants.GetInt(1593))
        Me.FirstGroup.TabIndex = 2
        Me.FirstGroup.TabStop = False
        Me.FirstGroup.Text = ChrW(59054)
        '
        'FirstList
        '
        Me.FirstList.Dock = CType(NumericConstants.GetInt(16), System.Windows.Forms.DockStyle)
        Me.FirstList.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.FirstList.FormattingEnabled = True
        Me.FirstList.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(27))
        Me.FirstList.Name = ChrW(59311)
        Me.FirstList.Size = New System.Drawing.Size(NumericConstants.GetInt(394), NumericConstants.GetInt(1081))
        Me.FirstList.TabIndex = 0
        '
        'SecondGroup
        '
        Me.SecondGroup.Controls.Add(Me.SecondList)
        Me.SecondGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.SecondGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SecondGroup.Location = New System.Drawing.Point(0, NumericConstants.GetInt(445))
        Me.SecondGroup.Name = ChrW(63382)
        Me.SecondGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2647), NumericConstants.GetInt(456))
        Me.SecondGroup.TabIndex = NumericConstants.GetInt(2)
        Me.SecondGroup.TabStop = False
        Me.SecondGroup.Text = ChrW(59054)
        Me.SecondGroup.Visible = False
        '
        'SecondList
        '
        Me.SecondList.Dock = CType(NumericConstants.GetInt(16), System.Windows.Forms.DockStyle)
        Me.SecondList.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.SecondList.FormattingEnabled = True
        Me.SecondList.Location = New System.Drawing.Point(NumericConstants.GetInt(2), NumericConstants.GetInt(27))
        Me.SecondList.Name = ChrW(59022)
        Me.SecondList.Size = New System.Drawing.Size(NumericConstants.GetInt(394), NumericConstants.GetInt(397))
        Me.SecondList.TabIndex = 0
        '
        'FRM_OptimizeSlabsSelect
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2647), NumericConstants.GetInt(2113))
        Me.Controls.Add(Me.SecondGroup)
        Me.Controls.Add(Me.FirstGroup)
        Me.Controls.Add(Me.MainPanel)
        Me.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = ChrW(57556)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = ChrW(63437)
        Me.MainPanel.ResumeLayout(False)
        Me.FirstGroup.ResumeLayout(False)
        Me.SecondGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents FirstGroup As GroupBox
    Friend WithEvents FirstList As ListBox
    Friend WithEvents SecondGroup As GroupBox
    Friend WithEvents SecondList As ListBox
End Class
