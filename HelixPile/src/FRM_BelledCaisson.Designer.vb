<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_BelledCaisson
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.FrameGroup = New System.Windows.Forms.GroupBox()
        Me.ContentGroup = New System.Windows.Forms.GroupBox()
        Me.InputsGroup = New System.Windows.Forms.GroupBox()
        Me.HeightUnitLabel = New System.Windows.Forms.Label()
        Me.HeightTitle = New System.Windows.Forms.Label()
        Me.HeightBox = New System.Windows.Forms.TextBox()
        Me.YUnitLabel = New System.Windows.Forms.Label()
        Me.YTitle = New System.Windows.Forms.Label()
        Me.YBox = New System.Windows.Forms.TextBox()
        Me.DiameterUnitLabel = New System.Windows.Forms.Label()
        Me.DiameterTitle = New System.Windows.Forms.Label()
        Me.DiameterBox = New System.Windows.Forms.TextBox()
        Me.TbaseUnitLabel = New System.Windows.Forms.Label()
        Me.TbaseTitle = New System.Windows.Forms.Label()
        Me.TbaseBox = New System.Windows.Forms.TextBox()
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.Panel2 = New Elegant.Ui.Panel()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.DrawingGroup = New System.Windows.Forms.GroupBox()
        Me.DrawingCanvas = New System.Windows.Forms.PictureBox()
        Me.FrameGroup.SuspendLayout()
        Me.ContentGroup.SuspendLayout()
        Me.InputsGroup.SuspendLayout()
        Me.ButtonPanel.SuspendLayout()
        Me.DrawingGroup.SuspendLayout()
        CType(Me.DrawingCanvas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrameGroup
        '
        Me.FrameGroup.Controls.Add(Me.ContentGroup)
        Me.FrameGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.FrameGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.FrameGroup.Location = New System.Drawing.Point(1, 1)
        Me.FrameGroup.Name = "FrameGroup"
        Me.FrameGroup.Size = New System.Drawing.Size(1535, 890)
        Me.FrameGroup.TabIndex = 405
        Me.FrameGroup.TabStop = True
        Me.FrameGroup.Text = "Dati Geometrici"
        '
        'ContentGroup
        '
        Me.ContentGroup.Controls.Add(Me.InputsGroup)
        Me.ContentGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ContentGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.ContentGroup.Location = New System.Drawing.Point(2, 27)
        Me.ContentGroup.Name = "ContentGroup"
        Me.ContentGroup.Size = New System.Drawing.Size(873, 380)
        Me.ContentGroup.TabIndex = 3
        Me.ContentGroup.TabStop = True
        Me.ContentGroup.Text = "Geometria"
        '
        'InputsGroup
        '
        Me.InputsGroup.Controls.Add(Me.HeightUnitLabel)
        Me.InputsGroup.Controls.Add(Me.HeightTitle)
        Me.InputsGroup.Controls.Add(Me.HeightBox)
        Me.InputsGroup.Controls.Add(Me.YUnitLabel)
        Me.InputsGroup.Controls.Add(Me.YTitle)
        Me.InputsGroup.Controls.Add(Me.YBox)
        Me.InputsGroup.Controls.Add(Me.DiameterUnitLabel)
        Me.InputsGroup.Controls.Add(Me.DiameterTitle)
        Me.InputsGroup.Controls.Add(Me.DiameterBox)
        Me.InputsGroup.Controls.Add(Me.TbaseUnitLabel)
        Me.InputsGroup.Controls.Add(Me.TbaseTitle)
        Me.InputsGroup.Controls.Add(Me.TbaseBox)
        Me.InputsGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.InputsGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.InputsGroup.Location = New System.Drawing.Point(2, 27)
        Me.InputsGroup.Name = "InputsGroup"
        Me.InputsGroup.Size = New System.Drawing.Size(1534, 1518)
        Me.InputsGroup.TabIndex = 2
        Me.InputsGroup.TabStop = True
        '
        'HeightUnitLabel
        '
        Me.HeightUnitLabel.Location = New System.Drawing.Point(441, 42)
        Me.HeightUnitLabel.Name = "HeightUnitLabel"
        Me.HeightUnitLabel.Size = New System.Drawing.Size(54, 28)
        Me.HeightUnitLabel.TabIndex = 43
        Me.HeightUnitLabel.Text = "[Text]"
        Me.HeightUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HeightTitle
        '
        Me.HeightTitle.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.HeightTitle.Location = New System.Drawing.Point(17, 14)
        Me.HeightTitle.Name = "HeightTitle"
        Me.HeightTitle.Size = New System.Drawing.Size(461, 66)
        Me.HeightTitle.TabIndex = 76
        Me.HeightTitle.Text = "Altezza Bulbo"
        Me.HeightTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeightBox
        '
        Me.HeightBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.HeightBox.Location = New System.Drawing.Point(892, 28)
        Me.HeightBox.Name = "HeightBox"
        Me.HeightBox.Size = New System.Drawing.Size(331, 42)
        Me.HeightBox.TabIndex = 75
        '
        'YUnitLabel
        '
        Me.YUnitLabel.Location = New System.Drawing.Point(441, 900)
        Me.YUnitLabel.Name = "YUnitLabel"
        Me.YUnitLabel.Size = New System.Drawing.Size(54, 28)
        Me.YUnitLabel.TabIndex = 74
        Me.YUnitLabel.Text = "[Text]"
        Me.YUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'YTitle
        '
        Me.YTitle.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.YTitle.Location = New System.Drawing.Point(17, 1083)
        Me.YTitle.Name = "YTitle"
        Me.YTitle.Size = New System.Drawing.Size(1089, 42)
        Me.YTitle.TabIndex = 73
        Me.YTitle.Text = "Altezza Complessiva"
        Me.YTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'YBox
        '
        Me.YBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.YBox.Enabled = False
        Me.YBox.Location = New System.Drawing.Point(892, 446)
        Me.YBox.Name = "YBox"
        Me.YBox.Size = New System.Drawing.Size(331, 42)
        Me.YBox.TabIndex = 72
        '
        'DiameterUnitLabel
        '
        Me.DiameterUnitLabel.Location = New System.Drawing.Point(441, 285)
        Me.DiameterUnitLabel.Name = "DiameterUnitLabel"
        Me.DiameterUnitLabel.Size = New System.Drawing.Size(54, 28)
        Me.DiameterUnitLabel.TabIndex = 71
        Me.DiameterUnitLabel.Text = "[Text]"
        Me.DiameterUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DiameterTitle
        '
        Me.DiameterTitle.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.DiameterTitle.Location = New System.Drawing.Point(17, 292)
        Me.DiameterTitle.Name = "DiameterTitle"
        Me.DiameterTitle.Size = New System.Drawing.Size(461, 75)
        Me.DiameterTitle.TabIndex = 70
        Me.DiameterTitle.Text = "Interasse"
        Me.DiameterTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'DiameterBox
        '
        Me.DiameterBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.DiameterBox.Location = New System.Drawing.Point(892, 295)
        Me.DiameterBox.Name = "DiameterBox"
        Me.DiameterBox.Size = New System.Drawing.Size(331, 42)
        Me.DiameterBox.TabIndex = 69
        '
        'TbaseUnitLabel
        '
        Me.TbaseUnitLabel.Location = New System.Drawing.Point(441, 173)
        Me.TbaseUnitLabel.Name = "TbaseUnitLabel"
        Me.TbaseUnitLabel.Size = New System.Drawing.Size(54, 28)
        Me.TbaseUnitLabel.TabIndex = 68
        Me.TbaseUnitLabel.Text = "[Text]"
        Me.TbaseUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TbaseTitle
        '
        Me.TbaseTitle.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.TbaseTitle.Location = New System.Drawing.Point(17, 258)
        Me.TbaseTitle.Name = "TbaseTitle"
        Me.TbaseTitle.Size = New System.Drawing.Size(461, 66)
        Me.TbaseTitle.TabIndex = 2
        Me.TbaseTitle.Text = "Diametro Bulbo"
        Me.TbaseTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TbaseBox
        '
        Me.TbaseBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.TbaseBox.Location = New System.Drawing.Point(892, 172)
        Me.TbaseBox.Name = "TbaseBox"
        Me.TbaseBox.Size = New System.Drawing.Size(331, 42)
        Me.TbaseBox.TabIndex = 3
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.Panel2)
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 890)
        Me.ButtonPanel.Name = "ButtonPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(5153, 77)
        Me.ButtonPanel.TabIndex = 364
        '
        'OkButton
        '
        Me.OkButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Location = New System.Drawing.Point(2157, 1)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 260
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(3138, 1)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(66, 77)
        Me.Panel2.TabIndex = 259
        Me.Panel2.Text = "Panel2"
        '
        'CancelButton
        '
        Me.CancelButton.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.CancelButton.Location = New System.Drawing.Point(409, 1)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 77)
        Me.CancelButton.TabIndex = 173
        Me.CancelButton.Text = "Annulla"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'DrawingGroup
        '
        Me.DrawingGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.DrawingGroup.Controls.Add(Me.DrawingCanvas)
        Me.DrawingGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.DrawingGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.DrawingGroup.Location = New System.Drawing.Point(349, 1)
        Me.DrawingGroup.Name = "DrawingGroup"
        Me.DrawingGroup.Size = New System.Drawing.Size(2078, 890)
        Me.DrawingGroup.TabIndex = 297
        Me.DrawingGroup.TabStop = True
        Me.DrawingGroup.Text = "Grafica"
        '
        'DrawingCanvas
        '
        Me.DrawingCanvas.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(169), BinaryResources.GetInt(169), BinaryResources.GetInt(444))
        Me.DrawingCanvas.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DrawingCanvas.InitialImage = Nothing
        Me.DrawingCanvas.Location = New System.Drawing.Point(2, 27)
        Me.DrawingCanvas.Name = "DrawingCanvas"
        Me.DrawingCanvas.Size = New System.Drawing.Size(1074, 847)
        Me.DrawingCanvas.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Normal
        Me.DrawingCanvas.TabIndex = 0
        Me.DrawingCanvas.TabStop = False
        '
        'FRM_BelledCaisson
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(5153, 1549)
        Me.Controls.Add(Me.DrawingGroup)
        Me.Controls.Add(Me.FrameGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = "FRM_BelledCaisson"
        Me.ShowIcon = True
        Me.Text = "Form1"
        Me.FrameGroup.ResumeLayout(False)
        Me.ContentGroup.ResumeLayout(False)
        Me.InputsGroup.ResumeLayout(False)
        Me.InputsGroup.PerformLayout()
        Me.ButtonPanel.ResumeLayout(False)
        Me.DrawingGroup.ResumeLayout(False)
        CType(Me.DrawingCanvas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents FrameGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ContentGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InputsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TbaseUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TbaseTitle As System.Windows.Forms.Label
    Friend WithEvents TbaseBox As System.Windows.Forms.TextBox
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Private WithEvents Panel2 As Elegant.Ui.Panel
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents YUnitLabel As System.Windows.Forms.Label
    Friend WithEvents YTitle As System.Windows.Forms.Label
    Friend WithEvents YBox As System.Windows.Forms.TextBox
    Friend WithEvents DiameterUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DiameterTitle As System.Windows.Forms.Label
    Friend WithEvents DiameterBox As System.Windows.Forms.TextBox
    Friend WithEvents DrawingGroup As System.Windows.Forms.GroupBox
    Friend WithEvents DrawingCanvas As System.Windows.Forms.PictureBox
    Friend WithEvents HeightUnitLabel As System.Windows.Forms.Label
    Friend WithEvents HeightTitle As System.Windows.Forms.Label
    Friend WithEvents HeightBox As System.Windows.Forms.TextBox
End Class
