<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BuildingEdit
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
        Me.ColumnLabel = New System.Windows.Forms.Label()
        Me.ColumnComboBox = New System.Windows.Forms.ComboBox()
        Me.CloseButton = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'ColumnLabel
        '
        Me.ColumnLabel.AutoSize = NumericConstants.GetInt(0)
        Me.ColumnLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(71), NumericConstants.GetInt(78))
        Me.ColumnLabel.Name = StringResources.Decode("Ü±¾¼»ïüñɺÂúÔºÕàãïÌèü¬äèÜ¼Ç¶¸¼¾¿¸¼ÊÂûâÌÕÔÉí¸ãþÂñǹÈÉƶÍóÅöÜôÄí°Ô½­", 62631)
        Me.ColumnLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(294), NumericConstants.GetInt(27))
        Me.ColumnLabel.TabIndex = NumericConstants.GetInt(0)
        Me.ColumnLabel.Text = StringResources.Decode("Ü±¾»ïüñɺ", 59633)
        Me.ColumnLabel.TextAlign = CType(NumericConstants.GetInt(77), System.Drawing.ContentAlignment)
        '
        'ColumnComboBox
        '
        Me.ColumnComboBox.DropDownStyle = CType(NumericConstants.GetInt(3), System.Windows.Forms.ComboBoxStyle)
        Me.ColumnComboBox.FormattingEnabled = NumericConstants.GetInt(0)
        Me.ColumnComboBox.Location = New System.Drawing.Point(NumericConstants.GetInt(309), NumericConstants.GetInt(71))
        Me.ColumnComboBox.Name = StringResources.Decode("Ü±¾¼»ïüñɺ", 63274)
        Me.ColumnComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(373), NumericConstants.GetInt(70))
        Me.ColumnComboBox.TabIndex = NumericConstants.GetInt(1)
        '
        'CloseButton
        '
        Me.CloseButton.Location = New System.Drawing.Point(NumericConstants.GetInt(330), NumericConstants.GetInt(2633))
        Me.CloseButton.Name = StringResources.Decode("ÎÜ»ïñɺ", 58950)
        Me.CloseButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(69))
        Me.CloseButton.TabIndex = NumericConstants.GetInt(3)
        Me.CloseButton.Text = StringResources.Decode("íüñɺ", 59367)
        Me.CloseButton.UseVisualStyleBackColor = NumericConstants.GetInt(0)
        '
        'BuildingEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(5), NumericConstants.GetFloat(74))
        Me.AutoScaleMode = CType(NumericConstants.GetInt(0), System.Windows.Forms.AutoScaleMode)
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(1592), NumericConstants.GetInt(812))
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.ColumnLabel)
        Me.Controls.Add(Me.ColumnComboBox)
        Me.Name = StringResources.Decode("Ü±¾¿í", 58661)
        Me.Text = StringResources.Decode("Ü±¾è©Î", 58661)
        Me.ResumeLayout(NumericConstants.GetInt(1) <> 0)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ColumnLabel As System.Windows.Forms.Label
    Friend WithEvents ColumnComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents CloseButton As System.Windows.Forms.Button
End Class
