<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_SuNkPI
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
        Me.UnitLabelThree = New System.Windows.Forms.Label()
        Me.CaptionLabelN = New System.Windows.Forms.Label()
        Me.CaptionLabelO = New System.Windows.Forms.Label()
        Me.CaptionLabelK = New System.Windows.Forms.Label()
        Me.SubscriptLabelRight = New System.Windows.Forms.Label()
        Me.CaptionLabelJ = New System.Windows.Forms.Label()
        Me.UnitLabelTwo = New System.Windows.Forms.Label()
        Me.CaptionLabelH = New System.Windows.Forms.Label()
        Me.CaptionLabelI = New System.Windows.Forms.Label()
        Me.UnitLabelOne = New System.Windows.Forms.Label()
        Me.CaptionLabelD = New System.Windows.Forms.Label()
        Me.SubscriptLabelLeft = New System.Windows.Forms.Label()
        Me.PlasticityLabel = New System.Windows.Forms.Label()
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.ValidationErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroupBox = New System.Windows.Forms.GroupBox()
        Me.NkTextBox = New Elegant.Ui.TextBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.SuTextBox = New Elegant.Ui.TextBox()
        Me.QcTextBox = New Elegant.Ui.TextBox()
        Me.SvtTextBox = New Elegant.Ui.TextBox()
        Me.PlasticityIndexTextBox = New Elegant.Ui.TextBox()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ValidationErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelX13
        '
        Me.UnitLabelThree.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitLabelThree.Location = New System.Drawing.Point(430, 431)
        Me.UnitLabelThree.Name = "LabelX13"
        Me.UnitLabelThree.Size = New System.Drawing.Size(285, 68)
        Me.UnitLabelThree.TabIndex = 172
        Me.UnitLabelThree.Text = "kPa"
        Me.UnitLabelThree.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelX12
        '
        Me.CaptionLabelN.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelN.Location = New System.Drawing.Point(291, 432)
        Me.CaptionLabelN.Name = "LabelX12"
        Me.CaptionLabelN.Size = New System.Drawing.Size(172, 68)
        Me.CaptionLabelN.TabIndex = 39
        Me.CaptionLabelN.Text = "SuVT [kPa] is equal to Svt/2"
        Me.CaptionLabelN.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelX11
        '
        Me.CaptionLabelO.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelO.Location = New System.Drawing.Point(79, 382)
        Me.CaptionLabelO.Name = "LabelX11"
        Me.CaptionLabelO.Size = New System.Drawing.Size(43, 68)
        Me.CaptionLabelO.TabIndex = 257
        Me.CaptionLabelO.Text = "c)"
        Me.CaptionLabelO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelX10
        '
        Me.CaptionLabelK.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelK.Location = New System.Drawing.Point(433, 434)
        Me.CaptionLabelK.Name = "LabelX10"
        Me.CaptionLabelK.Size = New System.Drawing.Size(26, 68)
        Me.CaptionLabelK.TabIndex = 256
        Me.CaptionLabelK.Text = "<"
        '
        'LabelX9
        '
        Me.SubscriptLabelRight.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(3, Byte))
        Me.SubscriptLabelRight.Location = New System.Drawing.Point(313, 352)
        Me.SubscriptLabelRight.Name = "LabelX9"
        Me.SubscriptLabelRight.Size = New System.Drawing.Size(71, 68)
        Me.SubscriptLabelRight.TabIndex = 82
        Me.SubscriptLabelRight.Text = "φu"
        Me.SubscriptLabelRight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelX8
        '
        Me.CaptionLabelJ.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelJ.Location = New System.Drawing.Point(70, 435)
        Me.CaptionLabelJ.Name = "LabelX8"
        Me.CaptionLabelJ.Size = New System.Drawing.Size(345, 68)
        Me.CaptionLabelJ.TabIndex = 81
        Me.CaptionLabelJ.Text = "cohesion + effective stress*tan(phi) = c + sigma*tan(phi)"
        Me.CaptionLabelJ.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelX7
        '
        Me.UnitLabelTwo.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitLabelTwo.Location = New System.Drawing.Point(430, 371)
        Me.UnitLabelTwo.Name = "LabelX7"
        Me.UnitLabelTwo.Size = New System.Drawing.Size(285, 68)
        Me.UnitLabelTwo.TabIndex = 80
        Me.UnitLabelTwo.Text = "kPa"
        Me.UnitLabelTwo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelX6
        '
        Me.CaptionLabelH.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelH.Location = New System.Drawing.Point(291, 424)
        Me.CaptionLabelH.Name = "LabelX6"
        Me.CaptionLabelH.Size = New System.Drawing.Size(172, 68)
        Me.CaptionLabelH.TabIndex = 79
        Me.CaptionLabelH.Text = "[kPa]"
        Me.CaptionLabelH.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelX5
        '
        Me.CaptionLabelI.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelI.Location = New System.Drawing.Point(79, 415)
        Me.CaptionLabelI.Name = "LabelX5"
        Me.CaptionLabelI.Size = New System.Drawing.Size(43, 68)
        Me.CaptionLabelI.TabIndex = 77
        Me.CaptionLabelI.Text = "ca)"
        Me.CaptionLabelI.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelX4
        '
        Me.UnitLabelOne.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UnitLabelOne.Location = New System.Drawing.Point(430, 389)
        Me.UnitLabelOne.Name = "LabelX4"
        Me.UnitLabelOne.Size = New System.Drawing.Size(81, 68)
        Me.UnitLabelOne.TabIndex = 76
        Me.UnitLabelOne.Text = "Qc ≥"
        '
        'LabelX3
        '
        Me.CaptionLabelD.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CaptionLabelD.Location = New System.Drawing.Point(291, 374)
        Me.CaptionLabelD.Name = "LabelX3"
        Me.CaptionLabelD.Size = New System.Drawing.Size(72, 68)
        Me.CaptionLabelD.TabIndex = 75
        Me.CaptionLabelD.Text = "<"
        '
        'LabelX2
        '
        Me.SubscriptLabelLeft.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(3, Byte))
        Me.SubscriptLabelLeft.Location = New System.Drawing.Point(37, 344)
        Me.SubscriptLabelLeft.Name = "LabelX2"
        Me.SubscriptLabelLeft.Size = New System.Drawing.Size(71, 68)
        Me.SubscriptLabelLeft.TabIndex = 73
        Me.SubscriptLabelLeft.Text = "Cu"
        Me.SubscriptLabelLeft.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelX1
        '
        Me.PlasticityLabel.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlasticityLabel.Location = New System.Drawing.Point(76, 301)
        Me.PlasticityLabel.Name = "LabelX1"
        Me.PlasticityLabel.Size = New System.Drawing.Size(43, 68)
        Me.PlasticityLabel.TabIndex = 72
        Me.PlasticityLabel.Text = "c ≤"
        Me.PlasticityLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'hy
        '
        Me.HeaderLabel.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.HeaderLabel.Location = New System.Drawing.Point(306, 67)
        Me.HeaderLabel.Name = "hy"
        Me.HeaderLabel.Size = New System.Drawing.Size(43, 68)
        Me.HeaderLabel.TabIndex = 42
        Me.HeaderLabel.Text = "PI"
        Me.HeaderLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'hz
        '
        Me.NoteLabel.Font = New System.Drawing.Font("Verdana", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(342, 334)
        Me.NoteLabel.Name = "hz"
        Me.NoteLabel.Size = New System.Drawing.Size(296, 68)
        Me.NoteLabel.TabIndex = 66
        Me.NoteLabel.Text = "Su ≥ 4.5kPa + 0.2*ΔVT"
        '
        'ia
        '
        Me.CorrelationPicker.CurveSelectorVisible = True
        Me.CorrelationPicker.Dock = System.Windows.Forms.DockStyle.Top
        Me.CorrelationPicker.Font = New System.Drawing.Font("Times New Roman", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrelationPicker.GraphTitle = "Su  =  (Su/N)60 * N60 [kPa]"
        Me.CorrelationPicker.Location = New System.Drawing.Point(1, 1)
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CorrelationPicker.Name = "ia"
        Me.CorrelationPicker.Size = New System.Drawing.Size(316, 317)
        Me.CorrelationPicker.SymbolSize = 16
        Me.CorrelationPicker.TabIndex = 43
        Me.CorrelationPicker.titleReadOnly = True
        Me.CorrelationPicker.XAxisTitle = "Plasticity [PI]"
        Me.CorrelationPicker.YAxisTitle = "Nk'60'"
        '
        'ip
        '
        Me.ValidationErrorProvider.ContainerControl = Me
        '
        'iq
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroupBox)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "a073a8ee-3a08-423f-bfe4-7764dbcfc22d"
        Me.MainPanel.Location = New System.Drawing.Point(1, 1)
        Me.MainPanel.Name = "PanelEx4"
        Me.MainPanel.Size = New System.Drawing.Size(346, 317)
        Me.MainPanel.TabIndex = 79
        Me.MainPanel.Text = "PanelEx4"
        '
        'BTN_EXIT
        '
        Me.ExitButton.Id = "cdc41060-28ae-4f4e-8432-29f7bbafeaff"
        Me.ExitButton.Location = New System.Drawing.Point(335, 436)
        Me.ExitButton.Name = "BTN_EXIT"
        Me.ExitButton.Size = New System.Drawing.Size(337, 78)
        Me.ExitButton.TabIndex = 80
        Me.ExitButton.Text = "Exit"
        Me.ExitButton.WordWrap = True
        '
        'GroupBox1
        '
        Me.InputGroupBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InputGroupBox.Controls.Add(Me.NkTextBox)
        Me.InputGroupBox.Controls.Add(Me.AcceptButton)
        Me.InputGroupBox.Controls.Add(Me.SuTextBox)
        Me.InputGroupBox.Controls.Add(Me.UnitLabelThree)
        Me.InputGroupBox.Controls.Add(Me.QcTextBox)
        Me.InputGroupBox.Controls.Add(Me.NoteLabel)
        Me.InputGroupBox.Controls.Add(Me.SvtTextBox)
        Me.InputGroupBox.Controls.Add(Me.CaptionLabelN)
        Me.InputGroupBox.Controls.Add(Me.HeaderLabel)
        Me.InputGroupBox.Controls.Add(Me.PlasticityIndexTextBox)
        Me.InputGroupBox.Controls.Add(Me.CaptionLabelO)
        Me.InputGroupBox.Controls.Add(Me.PlasticityLabel)
        Me.InputGroupBox.Controls.Add(Me.CaptionLabelK)
        Me.InputGroupBox.Controls.Add(Me.SubscriptLabelLeft)
        Me.InputGroupBox.Controls.Add(Me.SubscriptLabelRight)
        Me.InputGroupBox.Controls.Add(Me.CaptionLabelD)
        Me.InputGroupBox.Controls.Add(Me.UnitLabelOne)
        Me.InputGroupBox.Controls.Add(Me.UnitLabelTwo)
        Me.InputGroupBox.Controls.Add(Me.CaptionLabelI)
        Me.InputGroupBox.Controls.Add(Me.CaptionLabelH)
        Me.InputGroupBox.Controls.Add(Me.CaptionLabelJ)
        Me.InputGroupBox.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.InputGroupBox.Location = New System.Drawing.Point(323, 398)
        Me.InputGroupBox.Name = "GroupBox1"
        Me.InputGroupBox.Size = New System.Drawing.Size(320, 437)
        Me.InputGroupBox.TabIndex = 79
        Me.InputGroupBox.TabStop = False
        Me.InputGroupBox.Text = "Sources"
        '
        'TXT_Nk_Prime
        '
        Me.NkTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NkTextBox.Id = "4b5aafd4-b169-4629-ba00-10aefbfbe6c1"
        Me.NkTextBox.Location = New System.Drawing.Point(359, 293)
        Me.NkTextBox.Name = "TXT_Nk_Prime"
        Me.NkTextBox.Size = New System.Drawing.Size(332, 67)
        Me.NkTextBox.TabIndex = 260
        Me.NkTextBox.Text = "93.2208"
        Me.NkTextBox.TextEditorWidth = 288
        '
        'BTN_Accept
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "854c4b1b-7db5-421f-bf9a-8a4f9a76e23a"
        Me.AcceptButton.Location = New System.Drawing.Point(2, 438)
        Me.AcceptButton.Name = "BTN_Accept"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 73)
        Me.AcceptButton.TabIndex = 262
        Me.AcceptButton.Text = "Accept"
        '
        'TXT_SU
        '
        Me.SuTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SuTextBox.Id = "88ccb6b7-c69c-49be-896d-f7909bfc81d8"
        Me.SuTextBox.Location = New System.Drawing.Point(359, 439)
        Me.SuTextBox.Name = "TXT_SU"
        Me.SuTextBox.Size = New System.Drawing.Size(332, 67)
        Me.SuTextBox.TabIndex = 174
        Me.SuTextBox.Text = "13"
        Me.SuTextBox.TextEditorWidth = 288
        '
        'TXT_Qc
        '
        Me.QcTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.QcTextBox.Id = "bea83331-ecfa-4f9b-938c-85c4b36d3a57"
        Me.QcTextBox.Location = New System.Drawing.Point(359, 375)
        Me.QcTextBox.Name = "TXT_Qc"
        Me.QcTextBox.Size = New System.Drawing.Size(332, 67)
        Me.QcTextBox.TabIndex = 261
        Me.QcTextBox.Text = "8"
        Me.QcTextBox.TextEditorWidth = 288
        '
        'TXT_SVT
        '
        Me.SvtTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.SvtTextBox.Id = "4bee154f-aa1d-4ff3-b87c-316a804c0211"
        Me.SvtTextBox.Location = New System.Drawing.Point(359, 305)
        Me.SvtTextBox.Name = "TXT_SVT"
        Me.SvtTextBox.Size = New System.Drawing.Size(332, 67)
        Me.SvtTextBox.TabIndex = 173
        Me.SvtTextBox.Text = "50"
        Me.SvtTextBox.TextEditorWidth = 288
        '
        'TXT_PIindex
        '
        Me.PlasticityIndexTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.PlasticityIndexTextBox.Id = "81a8b934-e266-429c-aea3-a0812782d604"
        Me.PlasticityIndexTextBox.Location = New System.Drawing.Point(359, 70)
        Me.PlasticityIndexTextBox.Name = "TXT_PIindex"
        Me.PlasticityIndexTextBox.Size = New System.Drawing.Size(332, 67)
        Me.PlasticityIndexTextBox.TabIndex = 259
        Me.PlasticityIndexTextBox.Text = "11"
        Me.PlasticityIndexTextBox.TextEditorWidth = 288
        '
        'ESTform_SuNkPI
        '
        Me.FrameSkinner.Form = Me
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 317)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ESTform_SuNkPI"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "EST Undrained Shear Strength  Su = (Su/N)60*N60"
        CType(Me.ValidationErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.InputGroupBox.ResumeLayout(False)
        Me.InputGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents NoteLabel As System.Windows.Forms.Label
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents PlasticityLabel As System.Windows.Forms.Label
    Friend WithEvents UnitLabelOne As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelD As System.Windows.Forms.Label
    Friend WithEvents SubscriptLabelLeft As System.Windows.Forms.Label
    Friend WithEvents UnitLabelTwo As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelH As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelI As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelJ As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelK As System.Windows.Forms.Label
    Friend WithEvents SubscriptLabelRight As System.Windows.Forms.Label
    Friend WithEvents UnitLabelThree As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelN As System.Windows.Forms.Label
    Friend WithEvents CaptionLabelO As System.Windows.Forms.Label
    Friend WithEvents ValidationErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents InputGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents NkTextBox As Elegant.Ui.TextBox
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents SuTextBox As Elegant.Ui.TextBox
    Friend WithEvents QcTextBox As Elegant.Ui.TextBox
    Friend WithEvents SvtTextBox As Elegant.Ui.TextBox
    Friend WithEvents PlasticityIndexTextBox As Elegant.Ui.TextBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
