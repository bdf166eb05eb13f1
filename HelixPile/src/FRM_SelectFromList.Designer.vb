<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SelectFromList
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ChoiceBox = New System.Windows.Forms.ComboBox()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.BottomPanel = New Elegant.Ui.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.BottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'ChoiceBox
        '
        Me.ChoiceBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChoiceBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ChoiceBox.FormattingEnabled = True
        Me.ChoiceBox.Location = New System.Drawing.Point(1, 43)
        Me.ChoiceBox.Name = "CMBSelect"
        Me.ChoiceBox.Size = New System.Drawing.Size(826, 67)
        Me.ChoiceBox.TabIndex = 1
        '
        'TitleLabel
        '
        Me.TitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TitleLabel.Location = New System.Drawing.Point(1, 1)
        Me.TitleLabel.Name = "LBL_Message"
        Me.TitleLabel.Size = New System.Drawing.Size(826, 43)
        Me.TitleLabel.TabIndex = 0
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.OkButton)
        Me.BottomPanel.Controls.Add(Me.SpacerPanel)
        Me.BottomPanel.Controls.Add(Me.CancelButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(1, 1086)
        Me.BottomPanel.Name = "Panel1"
        Me.BottomPanel.Size = New System.Drawing.Size(826, 43)
        Me.BottomPanel.TabIndex = 262
        Me.BottomPanel.Text = "Panel1"
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "2d1d2570-3c9a-456d-885f-43137cd56b9d"
        Me.CancelButton.Location = New System.Drawing.Point(2117, 1)
        Me.CancelButton.Name = "Btn_cancel"
        Me.CancelButton.Size = New System.Drawing.Size(333, 43)
        Me.CancelButton.TabIndex = 259
        Me.CancelButton.Text = "Cancel"
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "7b9e7e40-c080-41db-8d26-32f4df9173bc"
        Me.OkButton.Location = New System.Drawing.Point(1092, 1)
        Me.OkButton.Name = "Btn_selection"
        Me.OkButton.Size = New System.Drawing.Size(293, 43)
        Me.OkButton.TabIndex = 258
        Me.OkButton.Text = "Selection"
        '
        'SpacerPanel
        '
        Me.SpacerPanel.BackColor = System.Drawing.Color.Transparent
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(804, 1)
        Me.SpacerPanel.Name = "Panel2"
        Me.SpacerPanel.Size = New System.Drawing.Size(27, 43)
        Me.SpacerPanel.TabIndex = 260
        '
        'FRM_SelectFromList
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(826, 289)
        Me.Controls.Add(Me.BottomPanel)
        Me.Controls.Add(Me.ChoiceBox)
        Me.Controls.Add(Me.TitleLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_SelectFromList"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "FRM_SelectFromList"
        Me.BottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ChoiceBox As ComboBox
    Friend WithEvents TitleLabel As Label
    Friend WithEvents BottomPanel As Elegant.Ui.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
End Class
