<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_FpeakFromDR_Bolton
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_FpeakFromDR_Bolton))
        Me.LabelFormulaRight = New System.Windows.Forms.Label()
        Me.LabelFormulaOp = New System.Windows.Forms.Label()
        Me.LabelFormulaLeft = New System.Windows.Forms.Label()
        Me.LabelDfrCaption = New System.Windows.Forms.Label()
        Me.LabelDfrUnit = New System.Windows.Forms.Label()
        Me.LabelDrUnit = New System.Windows.Forms.Label()
        Me.LabelDrCaption = New System.Windows.Forms.Label()
        Me.LabelFormulaPrefix = New System.Windows.Forms.Label()
        Me.CurvePlot = New correlationControl.CorrelationValuePicker()
        Me.ErrorSource = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ImageBox = New System.Windows.Forms.PictureBox()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.DfrTextBox = New Elegant.Ui.TextBox()
        Me.DrTextBox = New Elegant.Ui.TextBox()
        Me.ImageGroup = New System.Windows.Forms.GroupBox()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.ImageGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelFormulaRight
        '
        Me.LabelFormulaRight.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelFormulaRight.Location = New System.Drawing.Point(379, 389)
        Me.LabelFormulaRight.Name = "LabelFormulaRight"
        Me.LabelFormulaRight.Size = New System.Drawing.Size(173, 68)
        Me.LabelFormulaRight.TabIndex = 72
        Me.LabelFormulaRight.Text = "s"
        '
        'LabelFormulaOp
        '
        Me.LabelFormulaOp.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(3, Byte))
        Me.LabelFormulaOp.Location = New System.Drawing.Point(298, 331)
        Me.LabelFormulaOp.Name = "LabelFormulaOp"
        Me.LabelFormulaOp.Size = New System.Drawing.Size(71, 68)
        Me.LabelFormulaOp.TabIndex = 71
        Me.LabelFormulaOp.Text = "N"
        Me.LabelFormulaOp.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelFormulaLeft
        '
        Me.LabelFormulaLeft.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelFormulaLeft.Location = New System.Drawing.Point(37, 331)
        Me.LabelFormulaLeft.Name = "LabelFormulaLeft"
        Me.LabelFormulaLeft.Size = New System.Drawing.Size(75, 68)
        Me.LabelFormulaLeft.TabIndex = 72
        Me.LabelFormulaLeft.Text = "tp"
        Me.LabelFormulaLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelDfrCaption
        '
        Me.LabelDfrCaption.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelDfrCaption.Location = New System.Drawing.Point(397, 292)
        Me.LabelDfrCaption.Name = "LabelDfrCaption"
        Me.LabelDfrCaption.Size = New System.Drawing.Size(81, 68)
        Me.LabelDfrCaption.TabIndex = 70
        Me.LabelDfrCaption.Text = "m(10-cE)"
        '
        'LabelDfrUnit
        '
        Me.LabelDfrUnit.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelDfrUnit.Location = New System.Drawing.Point(297, 256)
        Me.LabelDfrUnit.Name = "LabelDfrUnit"
        Me.LabelDfrUnit.Size = New System.Drawing.Size(172, 68)
        Me.LabelDfrUnit.TabIndex = 68
        Me.LabelDfrUnit.Text = "-(7-cR)"
        Me.LabelDfrUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelDrUnit
        '
        Me.LabelDrUnit.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelDrUnit.Location = New System.Drawing.Point(263, 72)
        Me.LabelDrUnit.Name = "LabelDrUnit"
        Me.LabelDrUnit.Size = New System.Drawing.Size(43, 68)
        Me.LabelDrUnit.TabIndex = 42
        Me.LabelDrUnit.Text = "- 5.5 "
        Me.LabelDrUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelDrCaption
        '
        Me.LabelDrCaption.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.LabelDrCaption.Location = New System.Drawing.Point(70, 389)
        Me.LabelDrCaption.Name = "LabelDrCaption"
        Me.LabelDrCaption.Size = New System.Drawing.Size(173, 68)
        Me.LabelDrCaption.TabIndex = 66
        Me.LabelDrCaption.Text = " e "
        '
        'LabelFormulaPrefix
        '
        Me.LabelFormulaPrefix.Font = New System.Drawing.Font("Cambria Math", 8.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(3, Byte))
        Me.LabelFormulaPrefix.Location = New System.Drawing.Point(17, 331)
        Me.LabelFormulaPrefix.Name = "LabelFormulaPrefix"
        Me.LabelFormulaPrefix.Size = New System.Drawing.Size(71, 68)
        Me.LabelFormulaPrefix.TabIndex = 27
        Me.LabelFormulaPrefix.Text = "N"
        Me.LabelFormulaPrefix.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CurvePlot
        '
        Me.CurvePlot.CurveSelectorVisible = False
        Me.CurvePlot.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CurvePlot.Font = New System.Drawing.Font("Cambria Math", 10.0!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(1, Byte))
        Me.CurvePlot.GraphTitle = "Correlation"
        Me.CurvePlot.Location = New System.Drawing.Point(1, 1)
        Me.CurvePlot.Margin = New System.Windows.Forms.Padding(15)
        Me.CurvePlot.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CurvePlot.Name = "CurvePlot"
        Me.CurvePlot.Size = New System.Drawing.Size(316, 355)
        Me.CurvePlot.SymbolSize = 16
        Me.CurvePlot.TabIndex = 68
        Me.CurvePlot.titleReadOnly = False
        Me.CurvePlot.XAxisTitle = "(7-cR)/m(10-cE)"
        Me.CurvePlot.YAxisTitle = "-(7-qS)/e(10-cE)"
        '
        'ErrorSource
        '
        Me.ErrorSource.ContainerControl = Me
        '
        'ImageBox
        '
        Me.ImageBox.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ImageBox.Image = CType(resources.GetObject("fd.Image"), System.Drawing.Image)
        Me.ImageBox.InitialImage = CType(resources.GetObject("fd.InitialImage"), System.Drawing.Image)
        Me.ImageBox.Location = New System.Drawing.Point(2, 398)
        Me.ImageBox.Name = "ImageBox"
        Me.ImageBox.Size = New System.Drawing.Size(330, 29)
        Me.ImageBox.TabIndex = 2
        Me.ImageBox.TabStop = True
        '
        'InfoTextBox
        '
        Me.InfoTextBox.BackColor = System.Drawing.SystemColors.Info
        Me.InfoTextBox.Location = New System.Drawing.Point(17, 67)
        Me.InfoTextBox.Multiline = True
        Me.InfoTextBox.Name = "InfoTextBox"
        Me.InfoTextBox.ReadOnly = True
        Me.InfoTextBox.Size = New System.Drawing.Size(325, 399)
        Me.InfoTextBox.TabIndex = 0
        Me.InfoTextBox.Text = resources.GetString("fc.Text")
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.ImageGroup)
        Me.MainPanel.Controls.Add(Me.CurvePlot)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "Panel1"
        Me.MainPanel.Location = New System.Drawing.Point(1, 1)
        Me.MainPanel.Name = "MainPanel"
        Me.MainPanel.Size = New System.Drawing.Size(400, 355)
        Me.MainPanel.TabIndex = 43
        Me.MainPanel.Text = "Panel1"
        '
        'ExitButton
        '
        Me.ExitButton.Id = "btn_exit"
        Me.ExitButton.Location = New System.Drawing.Point(335, 401)
        Me.ExitButton.Name = "ExitButton"
        Me.ExitButton.Size = New System.Drawing.Size(351, 79)
        Me.ExitButton.TabIndex = 78
        Me.ExitButton.Text = "Exit"
        Me.ExitButton.WordWrap = False
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.DfrTextBox)
        Me.InputGroup.Controls.Add(Me.LabelFormulaRight)
        Me.InputGroup.Controls.Add(Me.DrTextBox)
        Me.InputGroup.Controls.Add(Me.LabelFormulaOp)
        Me.InputGroup.Controls.Add(Me.LabelDrCaption)
        Me.InputGroup.Controls.Add(Me.LabelFormulaPrefix)
        Me.InputGroup.Controls.Add(Me.LabelDrUnit)
        Me.InputGroup.Controls.Add(Me.LabelFormulaLeft)
        Me.InputGroup.Controls.Add(Me.LabelDfrUnit)
        Me.InputGroup.Controls.Add(Me.LabelDfrCaption)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.InputGroup.Location = New System.Drawing.Point(402, 395)
        Me.InputGroup.Name = "InputGroup"
        Me.InputGroup.Size = New System.Drawing.Size(320, 358)
        Me.InputGroup.TabIndex = 77
        Me.InputGroup.TabStop = True
        Me.InputGroup.Text = "Incognitas"
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "BTN_Accept"
        Me.AcceptButton.Location = New System.Drawing.Point(2, 360)
        Me.AcceptButton.Name = "AcceptButton"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 73)
        Me.AcceptButton.TabIndex = 76
        Me.AcceptButton.Text = "Accept"
        '
        'DfrTextBox
        '
        Me.DfrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DfrTextBox.Id = "TXT_qS"
        Me.DfrTextBox.Location = New System.Drawing.Point(403, 285)
        Me.DfrTextBox.Name = "DfrTextBox"
        Me.DfrTextBox.Size = New System.Drawing.Size(312, 67)
        Me.DfrTextBox.TabIndex = 75
        Me.DfrTextBox.Text = "0.0"
        Me.DfrTextBox.TextEditorWidth = 286
        '
        'DrTextBox
        '
        Me.DrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DrTextBox.Id = "TXT_DR"
        Me.DrTextBox.Location = New System.Drawing.Point(403, 73)
        Me.DrTextBox.Name = "DrTextBox"
        Me.DrTextBox.Size = New System.Drawing.Size(312, 67)
        Me.DrTextBox.TabIndex = 74
        Me.DrTextBox.Text = "0.0"
        Me.DrTextBox.TextEditorWidth = 286
        '
        'ImageGroup
        '
        Me.ImageGroup.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ImageGroup.Controls.Add(Me.InfoTextBox)
        Me.ImageGroup.Controls.Add(Me.ImageBox)
        Me.ImageGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ImageGroup.Location = New System.Drawing.Point(323, 2)
        Me.ImageGroup.Name = "ImageGroup"
        Me.ImageGroup.Size = New System.Drawing.Size(320, 361)
        Me.ImageGroup.TabIndex = 43
        Me.ImageGroup.TabStop = True
        Me.ImageGroup.Text = "Help"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ESTform_FpeakFromDR_Bolton
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 355)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "ESTform_FpeakFromDR_Bolton"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Picking Creep Load From Knowing DR - Bolton Method"
        CType(Me.ErrorSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(True)
        Me.InputGroup.ResumeLayout(True)
        Me.InputGroup.PerformLayout()
        Me.ImageGroup.ResumeLayout(True)
        Me.ImageGroup.PerformLayout()
        Me.ResumeLayout(True)

    End Sub

    Friend WithEvents LabelDfrCaption As Label
    Friend WithEvents LabelDfrUnit As Label
    Friend WithEvents LabelDrUnit As Label
    Friend WithEvents LabelDrCaption As Label
    Friend WithEvents LabelFormulaPrefix As Label
    Friend WithEvents CurvePlot As correlationControl.CorrelationValuePicker
    Friend WithEvents LabelFormulaRight As Label
    Friend WithEvents LabelFormulaOp As Label
    Friend WithEvents LabelFormulaLeft As Label
    Friend WithEvents ErrorSource As ErrorProvider
    Friend WithEvents InfoTextBox As TextBox
    Friend WithEvents ImageBox As PictureBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As GroupBox
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents DfrTextBox As Elegant.Ui.TextBox
    Friend WithEvents DrTextBox As Elegant.Ui.TextBox
    Friend WithEvents ImageGroup As GroupBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
