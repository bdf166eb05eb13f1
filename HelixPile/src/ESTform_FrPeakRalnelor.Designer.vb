<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_FrPeakRalnelor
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_FrPeakRalnelor))
        Me.LabelFrPeakUnit = New System.Windows.Forms.Label()
        Me.LabelDrUnit = New System.Windows.Forms.Label()
        Me.LabelDr = New System.Windows.Forms.Label()
        Me.LabelHeading = New System.Windows.Forms.Label()
        Me.LabelFrPeak = New System.Windows.Forms.Label()
        Me.GraphPicker = New correlationControl.CorrelationValuePicker()
        Me.ErrorProvider = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FooterPicture = New System.Windows.Forms.PictureBox()
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.FrPeakTextBox = New Elegant.Ui.TextBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.DrTextBox = New Elegant.Ui.TextBox()
        Me.InfoGroup = New System.Windows.Forms.GroupBox()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FooterPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.InfoGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'LabelFrPeakUnit
        '
        Me.LabelFrPeakUnit.Font = New System.Drawing.Font("Segoe UI Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelFrPeakUnit.Location = New System.Drawing.Point(373, 292)
        Me.LabelFrPeakUnit.Name = "Label4"
        Me.LabelFrPeakUnit.Size = New System.Drawing.Size(81, 68)
        Me.LabelFrPeakUnit.TabIndex = 70
        Me.LabelFrPeakUnit.Text = "qS"
        '
        'LabelDrUnit
        '
        Me.LabelDrUnit.Font = New System.Drawing.Font("Segoe UI Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDrUnit.Location = New System.Drawing.Point(410, 256)
        Me.LabelDrUnit.Name = "Label3"
        Me.LabelDrUnit.Size = New System.Drawing.Size(172, 68)
        Me.LabelDrUnit.TabIndex = 68
        Me.LabelDrUnit.Text = "kPa"
        Me.LabelDrUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelDr
        '
        Me.LabelDr.Font = New System.Drawing.Font("Segoe UI Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelDr.Location = New System.Drawing.Point(301, 72)
        Me.LabelDr.Name = "Label2"
        Me.LabelDr.Size = New System.Drawing.Size(43, 68)
        Me.LabelDr.TabIndex = 42
        Me.LabelDr.Text = "δ"
        Me.LabelDr.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelHeading
        '
        Me.LabelHeading.Font = New System.Drawing.Font("Segoe UI Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LabelHeading.Location = New System.Drawing.Point(301, 389)
        Me.LabelHeading.Name = "Label6"
        Me.LabelHeading.Size = New System.Drawing.Size(296, 68)
        Me.LabelHeading.TabIndex = 66
        Me.LabelHeading.Text = "kPa"
        '
        'LabelFrPeak
        '
        Me.LabelFrPeak.Font = New System.Drawing.Font("Segoe UI Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.LabelFrPeak.Location = New System.Drawing.Point(81, 331)
        Me.LabelFrPeak.Name = "Label5"
        Me.LabelFrPeak.Size = New System.Drawing.Size(71, 68)
        Me.LabelFrPeak.TabIndex = 64
        Me.LabelFrPeak.Text = "fp [kPa]"
        Me.LabelFrPeak.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GraphPicker
        '
        Me.GraphPicker.CurveSelectorVisible = True
        Me.GraphPicker.Dock = System.Windows.Forms.DockStyle.Left
        Me.GraphPicker.Font = New System.Drawing.Font("Segoe UI", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GraphPicker.GraphTitle = "Ralnelor (1970) - Correlation Between fp and (qc)aver"
        Me.GraphPicker.Location = New System.Drawing.Point(0, 0)
        Me.GraphPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.GraphPicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.GraphPicker.Name = "CorrelationValuePicker1"
        Me.GraphPicker.Size = New System.Drawing.Size(316, 411)
        Me.GraphPicker.SymbolSize = 5
        Me.GraphPicker.TabIndex = 71
        Me.GraphPicker.titleReadOnly = True
        Me.GraphPicker.XAxisTitle = "(qc)aver [kPa]"
        Me.GraphPicker.YAxisTitle = "Friction ratio (fp) %"
        '
        'ErrorProvider
        '
        Me.ErrorProvider.ContainerControl = Me
        '
        'FooterPicture
        '
        Me.FooterPicture.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.FooterPicture.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.FooterPicture.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.FooterPicture.Location = New System.Drawing.Point(3, 398)
        Me.FooterPicture.Name = "PictureBox1"
        Me.FooterPicture.Size = New System.Drawing.Size(330, 29)
        Me.FooterPicture.TabIndex = 3
        Me.FooterPicture.TabStop = False
        '
        'InfoTextBox
        '
        Me.InfoTextBox.BackColor = System.Drawing.SystemColors.Info
        Me.InfoTextBox.Location = New System.Drawing.Point(5, 67)
        Me.InfoTextBox.Multiline = True
        Me.InfoTextBox.Name = "formLabes"
        Me.InfoTextBox.ReadOnly = True
        Me.InfoTextBox.Size = New System.Drawing.Size(325, 399)
        Me.InfoTextBox.TabIndex = 1
        Me.InfoTextBox.Text = resources.GetString("formLabes.Text")
        '
        'MainPanel
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.InfoGroup)
        Me.MainPanel.Controls.Add(Me.GraphPicker)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "11d3367c-7ace-4d78-80de-21dc57a11b4d"
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "Panel1"
        Me.MainPanel.Size = New System.Drawing.Size(400, 411)
        Me.MainPanel.TabIndex = 77
        Me.MainPanel.Text = "Panel1"
        '
        'ExitButton
        '
        Me.ExitButton.Id = "d2a07cab-a64b-4f37-8939-7fe312893fe1"
        Me.ExitButton.Location = New System.Drawing.Point(412, 409)
        Me.ExitButton.Name = "BTN_EXIT"
        Me.ExitButton.Size = New System.Drawing.Size(413, 78)
        Me.ExitButton.TabIndex = 79
        Me.ExitButton.Text = "ESCI"
        Me.ExitButton.WordWrap = True
        '
        'InputGroup
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.FrPeakTextBox)
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.LabelHeading)
        Me.InputGroup.Controls.Add(Me.LabelDr)
        Me.InputGroup.Controls.Add(Me.DrTextBox)
        Me.InputGroup.Controls.Add(Me.LabelFrPeakUnit)
        Me.InputGroup.Controls.Add(Me.LabelFrPeak)
        Me.InputGroup.Controls.Add(Me.LabelDrUnit)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(323, 414)
        Me.InputGroup.Name = "GroupBox3"
        Me.InputGroup.Size = New System.Drawing.Size(255, 358)
        Me.InputGroup.TabIndex = 78
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "Data"
        '
        'FrPeakTextBox
        '
        Me.FrPeakTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.FrPeakTextBox.Id = "fd64993d-b47e-42ce-8dd6-f379caa1bfcf"
        Me.FrPeakTextBox.Location = New System.Drawing.Point(310, 331)
        Me.FrPeakTextBox.Name = "TXT_qS"
        Me.FrPeakTextBox.Size = New System.Drawing.Size(312, 67)
        Me.FrPeakTextBox.TabIndex = 73
        Me.FrPeakTextBox.Text = "814"
        Me.FrPeakTextBox.TextEditorWidth = 286
        '
        'AcceptButton
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "0bfc2c34-c6d3-46f5-a956-6ff3a4cfc2a5"
        Me.AcceptButton.Location = New System.Drawing.Point(3, 415)
        Me.AcceptButton.Name = "BTN_Accept"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 72)
        Me.AcceptButton.TabIndex = 74
        Me.AcceptButton.Text = "Accetta"
        '
        'DrTextBox
        '
        Me.DrTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.DrTextBox.Id = "d2f3b177-e31d-4cc4-89d1-0238fb3d181b"
        Me.DrTextBox.Location = New System.Drawing.Point(310, 73)
        Me.DrTextBox.Name = "TXT_DR"
        Me.DrTextBox.Size = New System.Drawing.Size(312, 67)
        Me.DrTextBox.TabIndex = 72
        Me.DrTextBox.Text = "0.85"
        Me.DrTextBox.TextEditorWidth = 286
        '
        'InfoGroup
        '
        Me.InfoGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InfoGroup.Controls.Add(Me.InfoTextBox)
        Me.InfoGroup.Controls.Add(Me.FooterPicture)
        Me.InfoGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(153, Byte), Integer))
        Me.InfoGroup.Location = New System.Drawing.Point(323, 3)
        Me.InfoGroup.Name = "GroupBox1"
        Me.InfoGroup.Size = New System.Drawing.Size(255, 361)
        Me.InfoGroup.TabIndex = 77
        Me.InfoGroup.TabStop = False
        Me.InfoGroup.Text = "Info"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'ESTform_FrPeakRalnelor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 411)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ESTform_FrPeakRalnelor"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "fp "
        CType(Me.ErrorProvider, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FooterPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.InfoGroup.ResumeLayout(False)
        Me.InfoGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents LabelFrPeakUnit As System.Windows.Forms.Label
    Friend WithEvents LabelDrUnit As System.Windows.Forms.Label
    Friend WithEvents LabelDr As System.Windows.Forms.Label
    Friend WithEvents LabelHeading As System.Windows.Forms.Label
    Friend WithEvents LabelFrPeak As System.Windows.Forms.Label
    Friend WithEvents GraphPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents ErrorProvider As System.Windows.Forms.ErrorProvider
    Friend WithEvents FooterPicture As System.Windows.Forms.PictureBox
    Friend WithEvents InfoTextBox As System.Windows.Forms.TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents InputGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InfoGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents FrPeakTextBox As Elegant.Ui.TextBox
    Friend Shadows WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents DrTextBox As Elegant.Ui.TextBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
