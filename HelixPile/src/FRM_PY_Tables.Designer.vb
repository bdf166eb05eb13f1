<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PY_Tables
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
        Me.ResultsGrid = New System.Windows.Forms.DataGridView()
        Me.PValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.YValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GridGroupBox = New System.Windows.Forms.GroupBox()
        Me.CopyButton = New System.Windows.Forms.Button()
        Me.StagePanel = New System.Windows.Forms.Panel()
        Me.StageComboBox = New System.Windows.Forms.ComboBox()
        Me.StageLabel = New System.Windows.Forms.Label()
        Me.SectionComboBox = New System.Windows.Forms.ComboBox()
        Me.SectionLabel = New System.Windows.Forms.Label()
        Me.GraphGroupBox = New System.Windows.Forms.GroupBox()
        Me.GraphPicker = New correlationControl.CorrelationValuePicker()
        Me.OptionsGroupBox = New System.Windows.Forms.GroupBox()
        Me.ShowLoadTestsCheckBox = New System.Windows.Forms.CheckBox()
        Me.DetailCheckBox = New System.Windows.Forms.CheckBox()
        Me.ShowAllSectionsCheckBox = New System.Windows.Forms.CheckBox()
        Me.AllStagesCheckBox = New System.Windows.Forms.CheckBox()
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GridGroupBox.SuspendLayout()
        Me.StagePanel.SuspendLayout()
        Me.GraphGroupBox.SuspendLayout()
        Me.OptionsGroupBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'ResultsGrid
        '
        Me.ResultsGrid.AllowUserToAddRows = True
        Me.ResultsGrid.AllowUserToDeleteRows = True
        Me.ResultsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ResultsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PValueColumn, Me.YValueColumn})
        Me.ResultsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ResultsGrid.Location = New System.Drawing.Point(2, 359)
        Me.ResultsGrid.Name = "DataGridView_Table"
        Me.ResultsGrid.Size = New System.Drawing.Size(384, 797)
        Me.ResultsGrid.TabIndex = 2
        '
        'PValueColumn
        '
        Me.PValueColumn.HeaderText = "Column1"
        Me.PValueColumn.Name = "Column1"
        Me.PValueColumn.ReadOnly = True
        '
        'YValueColumn
        '
        Me.YValueColumn.HeaderText = "Column2"
        Me.YValueColumn.Name = "Column2"
        Me.YValueColumn.ReadOnly = True
        '
        'GridGroupBox
        '
        Me.GridGroupBox.Controls.Add(Me.ResultsGrid)
        Me.GridGroupBox.Controls.Add(Me.CopyButton)
        Me.GridGroupBox.Controls.Add(Me.StagePanel)
        Me.GridGroupBox.Controls.Add(Me.StageLabel)
        Me.GridGroupBox.Controls.Add(Me.SectionComboBox)
        Me.GridGroupBox.Controls.Add(Me.SectionLabel)
        Me.GridGroupBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.GridGroupBox.Location = New System.Drawing.Point(1, 1)
        Me.GridGroupBox.Name = "GroupBox5"
        Me.GridGroupBox.Size = New System.Drawing.Size(899, 5168)
        Me.GridGroupBox.TabIndex = 15
        Me.GridGroupBox.TabStop = False
        Me.GridGroupBox.Text = "Opciones de Tabla"
        '
        'CopyButton
        '
        Me.CopyButton.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.CopyButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.CopyButton.Location = New System.Drawing.Point(2, 2082)
        Me.CopyButton.Name = "BTN_Copy"
        Me.CopyButton.Size = New System.Drawing.Size(384, 77)
        Me.CopyButton.TabIndex = 173
        Me.CopyButton.Text = "📋"
        Me.CopyButton.UseVisualStyleBackColor = False
        '
        'StagePanel
        '
        Me.StagePanel.Controls.Add(Me.StageComboBox)
        Me.StagePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.StagePanel.Location = New System.Drawing.Point(2, 286)
        Me.StagePanel.Name = "Panel2"
        Me.StagePanel.Size = New System.Drawing.Size(384, 70)
        Me.StagePanel.TabIndex = 16
        '
        'StageComboBox
        '
        Me.StageComboBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.StageComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StageComboBox.FormattingEnabled = True
        Me.StageComboBox.Location = New System.Drawing.Point(364, 1)
        Me.StageComboBox.Name = "CBX_Stage"
        Me.StageComboBox.Size = New System.Drawing.Size(299, 67)
        Me.StageComboBox.TabIndex = 17
        '
        'StageLabel
        '
        Me.StageLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.StageLabel.Location = New System.Drawing.Point(2, 54)
        Me.StageLabel.Name = "Label5"
        Me.StageLabel.Size = New System.Drawing.Size(384, 24)
        Me.StageLabel.TabIndex = 17
        Me.StageLabel.Text = "Etapa de Carga:"
        Me.StageLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SectionComboBox
        '
        Me.SectionComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.SectionComboBox.FormattingEnabled = True
        Me.SectionComboBox.Location = New System.Drawing.Point(2, 75)
        Me.SectionComboBox.Name = "CBX_DES"
        Me.SectionComboBox.Size = New System.Drawing.Size(384, 67)
        Me.SectionComboBox.TabIndex = 16
        '
        'SectionLabel
        '
        Me.SectionLabel.AutoSize = True
        Me.SectionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionLabel.Location = New System.Drawing.Point(2, 27)
        Me.SectionLabel.Name = "Label4"
        Me.SectionLabel.Size = New System.Drawing.Size(396, 24)
        Me.SectionLabel.TabIndex = 16
        Me.SectionLabel.Text = "Sección de diseño:"
        '
        'GraphGroupBox
        '
        Me.GraphGroupBox.Controls.Add(Me.GraphPicker)
        Me.GraphGroupBox.Controls.Add(Me.OptionsGroupBox)
        Me.GraphGroupBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphGroupBox.Location = New System.Drawing.Point(899, 1)
        Me.GraphGroupBox.Name = "GroupBox1"
        Me.GraphGroupBox.Size = New System.Drawing.Size(3313, 5168)
        Me.GraphGroupBox.TabIndex = 16
        Me.GraphGroupBox.TabStop = False
        Me.GraphGroupBox.Text = "Gráfica"
        '
        'GraphPicker
        '
        Me.GraphPicker.CurveSelectorVisible = False
        Me.GraphPicker.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GraphPicker.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Pixel, CType(1, Byte))
        Me.GraphPicker.GraphTitle = "Diagrama p-y"
        Me.GraphPicker.Location = New System.Drawing.Point(2, 54)
        Me.GraphPicker.Margin = New System.Windows.Forms.Padding(15)
        Me.GraphPicker.MinimumSize = New System.Drawing.Size(316, 65)
        Me.GraphPicker.Name = "ProgresionCorrelationControl1"
        Me.GraphPicker.Size = New System.Drawing.Size(316, 2089)
        Me.GraphPicker.SymbolSize = 16
        Me.GraphPicker.TabIndex = 71
        Me.GraphPicker.titleReadOnly = False
        Me.GraphPicker.XAxisTitle = "P normalizada"
        Me.GraphPicker.YAxisTitle = "Deformación normalizada"
        '
        'OptionsGroupBox
        '
        Me.OptionsGroupBox.Controls.Add(Me.ShowLoadTestsCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.DetailCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.ShowAllSectionsCheckBox)
        Me.OptionsGroupBox.Controls.Add(Me.AllStagesCheckBox)
        Me.OptionsGroupBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.OptionsGroupBox.Location = New System.Drawing.Point(2, 27)
        Me.OptionsGroupBox.Name = "GroupBox3"
        Me.OptionsGroupBox.Size = New System.Drawing.Size(3325, 79)
        Me.OptionsGroupBox.TabIndex = 1
        Me.OptionsGroupBox.TabStop = False
        Me.OptionsGroupBox.Text = "Plano"
        '
        'ShowLoadTestsCheckBox
        '
        Me.ShowLoadTestsCheckBox.AutoSize = True
        Me.ShowLoadTestsCheckBox.Checked = False
        Me.ShowLoadTestsCheckBox.CheckState = System.Windows.Forms.CheckState.Unchecked
        Me.ShowLoadTestsCheckBox.Location = New System.Drawing.Point(862, 23)
        Me.ShowLoadTestsCheckBox.Name = "CHK_ShowLoadTests"
        Me.ShowLoadTestsCheckBox.Size = New System.Drawing.Size(289, 28)
        Me.ShowLoadTestsCheckBox.TabIndex = 2
        Me.ShowLoadTestsCheckBox.Text = "Mostrar pruebas de carga (fuera de línea)"
        Me.ShowLoadTestsCheckBox.UseVisualStyleBackColor = False
        '
        'DetailCheckBox
        '
        Me.DetailCheckBox.AutoSize = True
        Me.DetailCheckBox.Location = New System.Drawing.Point(353, 24)
        Me.DetailCheckBox.Name = "CHK_AllStages"
        Me.DetailCheckBox.Size = New System.Drawing.Size(439, 28)
        Me.DetailCheckBox.TabIndex = 3
        Me.DetailCheckBox.Text = "Mostrar para todas las etapas de carga"
        Me.DetailCheckBox.UseVisualStyleBackColor = False
        '
        'ShowAllSectionsCheckBox
        '
        Me.ShowAllSectionsCheckBox.AutoSize = True
        Me.ShowAllSectionsCheckBox.Location = New System.Drawing.Point(1101, 26)
        Me.ShowAllSectionsCheckBox.Name = "CHK_ShowAllDS"
        Me.ShowAllSectionsCheckBox.Size = New System.Drawing.Size(1096, 28)
        Me.ShowAllSectionsCheckBox.TabIndex = 0
        Me.ShowAllSectionsCheckBox.Text = "Mostrar para todas las secciones (pruebas no coincidentes se ignorarán)"
        Me.ShowAllSectionsCheckBox.UseVisualStyleBackColor = False
        '
        'AllStagesCheckBox
        '
        Me.AllStagesCheckBox.AutoSize = True
        Me.AllStagesCheckBox.Location = New System.Drawing.Point(17, 26)
        Me.AllStagesCheckBox.Name = "CHK_All"
        Me.AllStagesCheckBox.Size = New System.Drawing.Size(45, 28)
        Me.AllStagesCheckBox.TabIndex = 1
        Me.AllStagesCheckBox.Text = "All"
        Me.AllStagesCheckBox.UseVisualStyleBackColor = False
        '
        'FRM_PY_Tables
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(354, 5168)
        Me.Controls.Add(Me.GraphGroupBox)
        Me.Controls.Add(Me.GridGroupBox)
        Me.Name = "FRM_PY_Tables"
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = "Propiedades de la transferencia de cargas"
        CType(Me.ResultsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GridGroupBox.ResumeLayout(False)
        Me.GridGroupBox.PerformLayout()
        Me.StagePanel.ResumeLayout(False)
        Me.GraphGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.ResumeLayout(False)
        Me.OptionsGroupBox.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ResultsGrid As DataGridView
    Friend WithEvents PValueColumn As DataGridViewTextBoxColumn
    Friend WithEvents YValueColumn As DataGridViewTextBoxColumn
    Friend WithEvents GridGroupBox As GroupBox
    Friend WithEvents CopyButton As Button
    Friend WithEvents StagePanel As Panel
    Friend WithEvents StageComboBox As ComboBox
    Friend WithEvents StageLabel As Label
    Friend WithEvents SectionComboBox As ComboBox
    Friend WithEvents SectionLabel As Label
    Friend WithEvents GraphGroupBox As GroupBox
    Friend WithEvents OptionsGroupBox As GroupBox
    Friend WithEvents GraphPicker As correlationControl.CorrelationValuePicker
    Friend WithEvents ShowAllSectionsCheckBox As CheckBox
    Friend WithEvents AllStagesCheckBox As CheckBox
    Friend WithEvents DetailCheckBox As CheckBox
    Friend WithEvents ShowLoadTestsCheckBox As CheckBox
End Class
