<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ESTform_TiebackBond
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ESTform_TiebackBond))
        Me.CorrelationPicker = New correlationControl.CorrelationValuePicker()
        Me.QsUnitLabel = New System.Windows.Forms.Label()
        Me.PlUnitLabel = New System.Windows.Forms.Label()
        Me.PlLabel = New System.Windows.Forms.Label()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.NoteLabel = New System.Windows.Forms.Label()
        Me.QsLabel = New System.Windows.Forms.Label()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.InfoTextBox = New System.Windows.Forms.TextBox()
        Me.MainPanel = New Elegant.Ui.Panel()
        Me.ExitButton = New Elegant.Ui.Button()
        Me.InputGroup = New System.Windows.Forms.GroupBox()
        Me.AcceptButton = New Elegant.Ui.Button()
        Me.QsTextBox = New Elegant.Ui.TextBox()
        Me.PlTextBox = New Elegant.Ui.TextBox()
        Me.NotesGroup = New System.Windows.Forms.GroupBox()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MainPanel.SuspendLayout()
        Me.InputGroup.SuspendLayout()
        Me.NotesGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'CorrelationValuePicker1
        '
        Me.CorrelationPicker.CurveSelectorVisible = True
        Me.CorrelationPicker.Dock = System.Windows.Forms.DockStyle.Left
        Me.CorrelationPicker.Font = New System.Drawing.Font("EPSN 240", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CorrelationPicker.GraphTitle = "Scegli valori per Adesivo Terreno-Malta."
        Me.CorrelationPicker.Location = New System.Drawing.Point(0, 0)
        Me.CorrelationPicker.Margin = New System.Windows.Forms.Padding(4)
        Me.CorrelationPicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.CorrelationPicker.Name = "CorrelationValuePicker1"
        Me.CorrelationPicker.Size = New System.Drawing.Size(316, 457)
        Me.CorrelationPicker.SymbolSize = 5
        Me.CorrelationPicker.TabIndex = 2
        Me.CorrelationPicker.titleReadOnly = True
        Me.CorrelationPicker.XAxisTitle = "Lunghezza di Adesivo [m]"
        Me.CorrelationPicker.YAxisTitle = "Carico limite [kN]"
        '
        'Label12
        '
        Me.QsUnitLabel.Font = New System.Drawing.Font("Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QsUnitLabel.Location = New System.Drawing.Point(63, 285)
        Me.QsUnitLabel.Name = "Label12"
        Me.QsUnitLabel.Size = New System.Drawing.Size(285, 68)
        Me.QsUnitLabel.TabIndex = 70
        Me.QsUnitLabel.Text = ""
        Me.QsUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.PlUnitLabel.Font = New System.Drawing.Font("Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlUnitLabel.Location = New System.Drawing.Point(63, 73)
        Me.PlUnitLabel.Name = "Label13"
        Me.PlUnitLabel.Size = New System.Drawing.Size(285, 68)
        Me.PlUnitLabel.TabIndex = 69
        Me.PlUnitLabel.Text = ""
        Me.PlUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.PlLabel.Font = New System.Drawing.Font("Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlLabel.Location = New System.Drawing.Point(342, 81)
        Me.PlLabel.Name = "Label10"
        Me.PlLabel.Size = New System.Drawing.Size(68, 68)
        Me.PlLabel.TabIndex = 68
        Me.PlLabel.Text = "kN/m"
        Me.PlLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.TitleLabel.Font = New System.Drawing.Font("Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TitleLabel.Location = New System.Drawing.Point(26, 70)
        Me.TitleLabel.Name = "Label5"
        Me.TitleLabel.Size = New System.Drawing.Size(262, 68)
        Me.TitleLabel.TabIndex = 42
        Me.TitleLabel.Text = "qs-fk["
        Me.TitleLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'Label58
        '
        Me.NoteLabel.Font = New System.Drawing.Font("Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NoteLabel.Location = New System.Drawing.Point(342, 458)
        Me.NoteLabel.Name = "Label58"
        Me.NoteLabel.Size = New System.Drawing.Size(68, 68)
        Me.NoteLabel.TabIndex = 66
        Me.NoteLabel.Text = "[m]"
        Me.NoteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.QsLabel.Font = New System.Drawing.Font("Symbol", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.QsLabel.Location = New System.Drawing.Point(26, 295)
        Me.QsLabel.Name = "Label5"
        Me.QsLabel.Size = New System.Drawing.Size(262, 68)
        Me.QsLabel.TabIndex = 27
        Me.QsLabel.Text = ""
        Me.QsLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'ErrorProvider1
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'TextBox1
        '
        Me.InfoTextBox.BackColor = System.Drawing.SystemColors.Info
        Me.InfoTextBox.Location = New System.Drawing.Point(5, 67)
        Me.InfoTextBox.Multiline = True
        Me.InfoTextBox.Name = "TextBox1"
        Me.InfoTextBox.ReadOnly = True
        Me.InfoTextBox.Size = New System.Drawing.Size(325, 459)
        Me.InfoTextBox.TabIndex = 1
        Me.InfoTextBox.Text = resources.GetString("TextBox1.Text")
        '
        'Panel1
        '
        Me.MainPanel.Controls.Add(Me.ExitButton)
        Me.MainPanel.Controls.Add(Me.InputGroup)
        Me.MainPanel.Controls.Add(Me.NotesGroup)
        Me.MainPanel.Controls.Add(Me.CorrelationPicker)
        Me.MainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainPanel.Id = "Panel1"
        Me.MainPanel.Location = New System.Drawing.Point(0, 0)
        Me.MainPanel.Name = "Panel1"
        Me.MainPanel.Size = New System.Drawing.Size(338, 457)
        Me.MainPanel.TabIndex = 28
        Me.MainPanel.Text = "Panel1"
        '
        'BTN_EXIT
        '
        Me.ExitButton.Id = "BTN_EXIT"
        Me.ExitButton.Location = New System.Drawing.Point(323, 460)
        Me.ExitButton.Name = "BTN_EXIT"
        Me.ExitButton.Size = New System.Drawing.Size(320, 78)
        Me.ExitButton.TabIndex = 66
        Me.ExitButton.Text = "Annulla"
        Me.ExitButton.WordWrap = True
        '
        'GroupBox2
        '
        Me.InputGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InputGroup.Controls.Add(Me.AcceptButton)
        Me.InputGroup.Controls.Add(Me.QsTextBox)
        Me.InputGroup.Controls.Add(Me.QsUnitLabel)
        Me.InputGroup.Controls.Add(Me.PlTextBox)
        Me.InputGroup.Controls.Add(Me.TitleLabel)
        Me.InputGroup.Controls.Add(Me.PlUnitLabel)
        Me.InputGroup.Controls.Add(Me.QsLabel)
        Me.InputGroup.Controls.Add(Me.NoteLabel)
        Me.InputGroup.Controls.Add(Me.PlLabel)
        Me.InputGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.InputGroup.Location = New System.Drawing.Point(323, 357)
        Me.InputGroup.Name = "GroupBox2"
        Me.InputGroup.Size = New System.Drawing.Size(320, 358)
        Me.InputGroup.TabIndex = 14
        Me.InputGroup.TabStop = False
        Me.InputGroup.Text = "SOLLECITAZIONI"
        '
        'Button1
        '
        Me.AcceptButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AcceptButton.Id = "Button1"
        Me.AcceptButton.Location = New System.Drawing.Point(3, 415)
        Me.AcceptButton.Name = "Button1"
        Me.AcceptButton.Size = New System.Drawing.Size(330, 72)
        Me.AcceptButton.TabIndex = 74
        Me.AcceptButton.Text = "Accetta"
        '
        'TXTdo
        '
        Me.QsTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.QsTextBox.Id = "TXTdo"
        Me.QsTextBox.Location = New System.Drawing.Point(364, 295)
        Me.QsTextBox.Name = "TXTdo"
        Me.QsTextBox.Size = New System.Drawing.Size(312, 67)
        Me.QsTextBox.TabIndex = 73
        Me.QsTextBox.Text = "TextBox1"
        Me.QsTextBox.TextEditorWidth = 286
        '
        'TXTdfk
        '
        Me.PlTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.PlTextBox.Id = "TXTdfk"
        Me.PlTextBox.Location = New System.Drawing.Point(364, 71)
        Me.PlTextBox.Name = "TXTdfk"
        Me.PlTextBox.Size = New System.Drawing.Size(312, 67)
        Me.PlTextBox.TabIndex = 72
        Me.PlTextBox.Text = "TextBox1"
        Me.PlTextBox.TextEditorWidth = 286
        '
        'GroupBox1
        '
        Me.NotesGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(227, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.NotesGroup.Controls.Add(Me.InfoTextBox)
        Me.NotesGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.NotesGroup.Location = New System.Drawing.Point(323, 3)
        Me.NotesGroup.Name = "GroupBox1"
        Me.NotesGroup.Size = New System.Drawing.Size(320, 361)
        Me.NotesGroup.TabIndex = 28
        Me.NotesGroup.TabStop = False
        Me.NotesGroup.Text = "NOTE e MODELLO DI CALCOLO"
        '
        'FormFrameSkinner1
        '
        Me.FrameSkinner.Form = Me
        '
        'ESTform_TiebackBond
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 457)
        Me.Controls.Add(Me.MainPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ESTform_TiebackBond"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Comb. TBD, mensole, cls, palo, cordolo"
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MainPanel.ResumeLayout(False)
        Me.InputGroup.ResumeLayout(False)
        Me.InputGroup.PerformLayout()
        Me.NotesGroup.ResumeLayout(False)
        Me.NotesGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CorrelationPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents QsLabel As Label
    Friend WithEvents PlLabel As Label
    Friend WithEvents TitleLabel As Label
    Friend WithEvents NoteLabel As Label
    Friend WithEvents QsUnitLabel As Label
    Friend WithEvents PlUnitLabel As Label
    Friend WithEvents ValidationErrors As ErrorProvider
    Friend WithEvents InfoTextBox As TextBox
    Friend WithEvents MainPanel As Elegant.Ui.Panel
    Friend WithEvents ExitButton As Elegant.Ui.Button
    Friend WithEvents InputGroup As GroupBox
    Friend WithEvents AcceptButton As Elegant.Ui.Button
    Friend WithEvents QsTextBox As Elegant.Ui.TextBox
    Friend WithEvents PlTextBox As Elegant.Ui.TextBox
    Friend WithEvents NotesGroup As GroupBox
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
End Class
