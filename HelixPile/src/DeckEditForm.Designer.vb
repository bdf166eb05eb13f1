<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DeckEditForm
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
        Me.GeometryGroup = New System.Windows.Forms.GroupBox
        Me.ParametersGroup = New System.Windows.Forms.GroupBox
        Me.PiersGroup = New System.Windows.Forms.GroupBox
        Me.PierGrid = New System.Windows.Forms.DataGridView
        Me.PierNameColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.SpanLengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.AddPierButton = New System.Windows.Forms.Button
        Me.DeletePierButton = New System.Windows.Forms.Button
        Me.FieldsGroup = New System.Windows.Forms.GroupBox
        Me.LengthLabelText = New System.Windows.Forms.Label
        Me.ElevationTextBox = New System.Windows.Forms.TextBox
        Me.CurvatureLabel = New System.Windows.Forms.Label
        Me.CurvatureTextBox = New System.Windows.Forms.TextBox
        Me.LengthTextBox = New System.Windows.Forms.TextBox
        Me.ElevationLabel = New System.Windows.Forms.Label
        Me.ButtonsGroup = New System.Windows.Forms.GroupBox
        Me.CancelButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.GeometryGroup.SuspendLayout()
        Me.ParametersGroup.SuspendLayout()
        Me.PiersGroup.SuspendLayout()
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.FieldsGroup.SuspendLayout()
        Me.ButtonsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'GeometryGroup
        '
        Me.GeometryGroup.Controls.Add(Me.ParametersGroup)
        Me.GeometryGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GeometryGroup.Location = New System.Drawing.Point(0, 0)
        Me.GeometryGroup.Name = "GroupBox1"
        Me.GeometryGroup.Size = New System.Drawing.Size(367, 399)
        Me.GeometryGroup.TabIndex = 2
        Me.GeometryGroup.TabStop = False
        '
        'ParametersGroup
        '
        Me.ParametersGroup.Controls.Add(Me.PiersGroup)
        Me.ParametersGroup.Controls.Add(Me.FieldsGroup)
        Me.ParametersGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ParametersGroup.Location = New System.Drawing.Point(3, 26)
        Me.ParametersGroup.Name = "GroupBox4"
        Me.ParametersGroup.Size = New System.Drawing.Size(402, 427)
        Me.ParametersGroup.TabIndex = 1
        Me.ParametersGroup.TabStop = False
        '
        'PiersGroup
        '
        Me.PiersGroup.Controls.Add(Me.PierGrid)
        Me.PiersGroup.Controls.Add(Me.AddPierButton)
        Me.PiersGroup.Controls.Add(Me.DeletePierButton)
        Me.PiersGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PiersGroup.Location = New System.Drawing.Point(437, 16)
        Me.PiersGroup.Name = "GroupBox5"
        Me.PiersGroup.Size = New System.Drawing.Size(883, 894)
        Me.PiersGroup.TabIndex = 19
        Me.PiersGroup.TabStop = False
        Me.PiersGroup.Text = "Estaciones"
        '
        'PierGrid
        '
        Me.PierGrid.AllowUserToAddRows = False
        Me.PierGrid.AllowUserToResizeColumns = False
        Me.PierGrid.AllowUserToResizeRows = False
        Me.PierGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.PierGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PierGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PierNameColumn, Me.SpanLengthColumn})
        Me.PierGrid.Location = New System.Drawing.Point(3, 16)
        Me.PierGrid.Name = "DataGridView1"
        Me.PierGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PierGrid.Size = New System.Drawing.Size(877, 362)
        Me.PierGrid.TabIndex = 2
        '
        'PierNameColumn
        '
        Me.PierNameColumn.HeaderText = "Id"
        Me.PierNameColumn.Name = "Column1"
        Me.PierNameColumn.ReadOnly = True
        '
        'SpanLengthColumn
        '
        Me.SpanLengthColumn.HeaderText = "Distancias a origen"
        Me.SpanLengthColumn.Name = "Column2"
        '
        'AddPierButton
        '
        Me.AddPierButton.Location = New System.Drawing.Point(388, 360)
        Me.AddPierButton.Name = "addpierlocation"
        Me.AddPierButton.Size = New System.Drawing.Size(379, 69)
        Me.AddPierButton.TabIndex = 1
        Me.AddPierButton.Text = "Añadir"
        Me.AddPierButton.UseVisualStyleBackColor = True
        '
        'DeletePierButton
        '
        Me.DeletePierButton.Location = New System.Drawing.Point(433, 360)
        Me.DeletePierButton.Name = "deletepierlocation"
        Me.DeletePierButton.Size = New System.Drawing.Size(379, 69)
        Me.DeletePierButton.TabIndex = 0
        Me.DeletePierButton.Text = "Eliminar"
        Me.DeletePierButton.UseVisualStyleBackColor = True
        '
        'FieldsGroup
        '
        Me.FieldsGroup.Controls.Add(Me.LengthLabelText)
        Me.FieldsGroup.Controls.Add(Me.ElevationTextBox)
        Me.FieldsGroup.Controls.Add(Me.CurvatureLabel)
        Me.FieldsGroup.Controls.Add(Me.CurvatureTextBox)
        Me.FieldsGroup.Controls.Add(Me.LengthTextBox)
        Me.FieldsGroup.Controls.Add(Me.ElevationLabel)
        Me.FieldsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.FieldsGroup.Location = New System.Drawing.Point(3, 16)
        Me.FieldsGroup.Name = "GroupBox2"
        Me.FieldsGroup.Size = New System.Drawing.Size(1377, 894)
        Me.FieldsGroup.TabIndex = 18
        Me.FieldsGroup.TabStop = False
        Me.FieldsGroup.Text = "Datos del tablero"
        '
        'LengthLabelText
        '
        Me.LengthLabelText.AutoSize = True
        Me.LengthLabelText.Location = New System.Drawing.Point(80, 71)
        Me.LengthLabelText.Name = "Label1"
        Me.LengthLabelText.Size = New System.Drawing.Size(1082, 24)
        Me.LengthLabelText.TabIndex = 3
        Me.LengthLabelText.Text = "Cota del tablero (distancia vertical a la cabeza de los pilotes) [m]"
        '
        'ElevationTextBox
        '
        Me.ElevationTextBox.Location = New System.Drawing.Point(433, 362)
        Me.ElevationTextBox.Name = "pieralinement"
        Me.ElevationTextBox.Size = New System.Drawing.Size(350, 42)
        Me.ElevationTextBox.TabIndex = 17
        '
        'CurvatureLabel
        '
        Me.CurvatureLabel.AutoSize = True
        Me.CurvatureLabel.Location = New System.Drawing.Point(5, 294)
        Me.CurvatureLabel.Name = "deckelevation"
        Me.CurvatureLabel.Size = New System.Drawing.Size(1516, 24)
        Me.CurvatureLabel.TabIndex = 1
        Me.CurvatureLabel.Text = "Inclinación entre apoyos (%, positivo en sentido creciente de las estaciones)"
        '
        'CurvatureTextBox
        '
        Me.CurvatureTextBox.Location = New System.Drawing.Point(433, 390)
        Me.CurvatureTextBox.Name = "deckcurvature"
        Me.CurvatureTextBox.Size = New System.Drawing.Size(350, 42)
        Me.CurvatureTextBox.TabIndex = 5
        '
        'LengthTextBox
        '
        Me.LengthTextBox.Location = New System.Drawing.Point(433, 68)
        Me.LengthTextBox.Name = "lengthdeck"
        Me.LengthTextBox.Size = New System.Drawing.Size(350, 42)
        Me.LengthTextBox.TabIndex = 2
        '
        'ElevationLabel
        '
        Me.ElevationLabel.AutoSize = True
        Me.ElevationLabel.Location = New System.Drawing.Point(66, 1089)
        Me.ElevationLabel.Name = "Label2"
        Me.ElevationLabel.Size = New System.Drawing.Size(375, 24)
        Me.ElevationLabel.TabIndex = 15
        Me.ElevationLabel.Text = "Radio de curvatura de la planta [m]"
        '
        'ButtonsGroup
        '
        Me.ButtonsGroup.Controls.Add(Me.CancelButton)
        Me.ButtonsGroup.Controls.Add(Me.OkButton)
        Me.ButtonsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonsGroup.Location = New System.Drawing.Point(0, 399)
        Me.ButtonsGroup.Name = "GroupBox3"
        Me.ButtonsGroup.Size = New System.Drawing.Size(367, 390)
        Me.ButtonsGroup.TabIndex = 3
        Me.ButtonsGroup.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(3278, 66)
        Me.CancelButton.Name = "Cancel"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(3279, 67)
        Me.OkButton.Name = "Ok"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'DeckEditForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 384)
        Me.Controls.Add(Me.GeometryGroup)
        Me.Controls.Add(Me.ButtonsGroup)
        Me.Name = "frmDeckProperties"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Propiedades del tablero"
        Me.GeometryGroup.ResumeLayout(False)
        Me.ParametersGroup.ResumeLayout(False)
        Me.PiersGroup.ResumeLayout(False)
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.FieldsGroup.ResumeLayout(False)
        Me.FieldsGroup.PerformLayout()
        Me.ButtonsGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GeometryGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ParametersGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CurvatureLabel As System.Windows.Forms.Label
    Friend WithEvents ButtonsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents LengthTextBox As System.Windows.Forms.TextBox
    Friend WithEvents CurvatureTextBox As System.Windows.Forms.TextBox
    Friend WithEvents ElevationLabel As System.Windows.Forms.Label
    Friend WithEvents ElevationTextBox As System.Windows.Forms.TextBox
    Friend WithEvents LengthLabelText As System.Windows.Forms.Label
    Friend WithEvents FieldsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PiersGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PierGrid As System.Windows.Forms.DataGridView
    Friend WithEvents PierNameColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SpanLengthColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents AddPierButton As System.Windows.Forms.Button
    Friend WithEvents DeletePierButton As System.Windows.Forms.Button
End Class
