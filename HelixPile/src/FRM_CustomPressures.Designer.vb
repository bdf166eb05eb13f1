Partial Class FRM_CustomPressures
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents ButtonPanel As Elegant.Ui.Panel
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents GridGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PressureGrid As System.Windows.Forms.DataGridView
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_CustomPressures))
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ButtonPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.PressureGrid = New System.Windows.Forms.DataGridView()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonPanel.SuspendLayout()
        Me.GridGroup.SuspendLayout()
        CType(Me.PressureGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 787)
        Me.ButtonPanel.Name = "PVP"
        Me.ButtonPanel.Size = New System.Drawing.Size(801, 77)
        Me.ButtonPanel.TabIndex = 259
        Me.ButtonPanel.Text = "PVP"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "PVP_BTNCancel"
        Me.CancelButton.Location = New System.Drawing.Point(802, 2)
        Me.CancelButton.Name = "PVP_BTNCancel"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "Ձեւափոխել"
        '
        'OkButton
        '
        Me.OkButton.Id = "PVP_BTNOk"
        Me.OkButton.Location = New System.Drawing.Point(424, 2)
        Me.OkButton.Name = "PVP_BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "Отменить"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.PressureGrid)
        Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroup.Location = New System.Drawing.Point(0, 0)
        Me.GridGroup.Name = "GRNO"
        Me.GridGroup.Size = New System.Drawing.Size(801, 787)
        Me.GridGroup.TabIndex = 260
        Me.GridGroup.TabStop = False
        Me.GridGroup.Text = "Եռյան"
        '
        'PressureGrid
        '
        Me.PressureGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PressureGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PressureGrid.Location = New System.Drawing.Point(2, 27)
        Me.PressureGrid.Name = "DataGrid"
        Me.PressureGrid.Size = New System.Drawing.Size(803, 804)
        Me.PressureGrid.TabIndex = 5
        '
        'FRM_CustomPressures
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(204, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(801, 805)
        Me.Controls.Add(Me.GridGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(89, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_CustomPressures"
        Me.ShowInTaskbar = False
        Me.Text = "ՓՏԱԿԻ ԾԱՆՐՈՒԹՅՈՒՆԸ ԵՌՅԱՆ ԿՈՐԻՈՒՄ"
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonPanel.ResumeLayout(False)
        Me.GridGroup.ResumeLayout(False)
        CType(Me.PressureGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
End Class
