<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_capEdit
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
        Me.ButtonPanel = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.EditGroup = New System.Windows.Forms.GroupBox()
        Me.EditSectionsButton = New System.Windows.Forms.Button()
        Me.TabGroup = New System.Windows.Forms.GroupBox()
        Me.MainTabs = New System.Windows.Forms.TabControl()
        Me.GridTab = New System.Windows.Forms.TabPage()
        Me.ActionGroup = New System.Windows.Forms.GroupBox()
        Me.DeleteRowButton = New System.Windows.Forms.Button()
        Me.AddRowButton = New System.Windows.Forms.Button()
        Me.PierGrid = New System.Windows.Forms.DataGridView()
        Me.ValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LevelColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MaterialColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SectionColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ButtonPanel.SuspendLayout()
        Me.MainGroup.SuspendLayout()
        Me.EditGroup.SuspendLayout()
        Me.TabGroup.SuspendLayout()
        Me.MainTabs.SuspendLayout()
        Me.GridTab.SuspendLayout()
        Me.ActionGroup.SuspendLayout()
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ButtonPanel
        '
        Me.ButtonPanel.Controls.Add(Me.CancelButton)
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(0, 3231)
        Me.ButtonPanel.Name = "GroupBox3"
        Me.ButtonPanel.Size = New System.Drawing.Size(3293, 304)
        Me.ButtonPanel.TabIndex = 25
        Me.ButtonPanel.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(1600, 66)
        Me.CancelButton.Name = "CANCELAR"
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "CANCELAR"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(2639, 66)
        Me.OkButton.Name = "OK"
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "OK"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.EditGroup)
        Me.MainGroup.Controls.Add(Me.TabGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = "GroupBox1"
        Me.MainGroup.Size = New System.Drawing.Size(3293, 3231)
        Me.MainGroup.TabIndex = 26
        Me.MainGroup.TabStop = False
        '
        'EditGroup
        '
        Me.EditGroup.Controls.Add(Me.EditSectionsButton)
        Me.EditGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EditGroup.Location = New System.Drawing.Point(3, 27)
        Me.EditGroup.Name = "GroupBox4"
        Me.EditGroup.Size = New System.Drawing.Size(384, 2242)
        Me.EditGroup.TabIndex = 5
        Me.EditGroup.TabStop = False
        Me.EditGroup.Text = "Secciones"
        '
        'EditSectionsButton
        '
        Me.EditSectionsButton.Location = New System.Drawing.Point(260, 66)
        Me.EditSectionsButton.Name = "editSections"
        Me.EditSectionsButton.Size = New System.Drawing.Size(322, 69)
        Me.EditSectionsButton.TabIndex = 3
        Me.EditSectionsButton.Text = "EDITAR SECCIONES"
        Me.EditSectionsButton.UseVisualStyleBackColor = True
        '
        'TabGroup
        '
        Me.TabGroup.Controls.Add(Me.MainTabs)
        Me.TabGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.TabGroup.Location = New System.Drawing.Point(886, 27)
        Me.TabGroup.Name = "GroupBox2"
        Me.TabGroup.Size = New System.Drawing.Size(2814, 2242)
        Me.TabGroup.TabIndex = 4
        Me.TabGroup.TabStop = False
        Me.TabGroup.Text = "Secciones"
        '
        'MainTabs
        '
        Me.MainTabs.Controls.Add(Me.GridTab)
        Me.MainTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainTabs.Location = New System.Drawing.Point(3, 27)
        Me.MainTabs.Name = "TabControl1"
        Me.MainTabs.SelectedIndex = 0
        Me.MainTabs.Size = New System.Drawing.Size(2281, 3294)
        Me.MainTabs.TabIndex = 3
        '
        'GridTab
        '
        Me.GridTab.Controls.Add(Me.ActionGroup)
        Me.GridTab.Controls.Add(Me.PierGrid)
        Me.GridTab.Location = New System.Drawing.Point(15, 68)
        Me.GridTab.Name = "TabPage2"
        Me.GridTab.Padding = New System.Windows.Forms.Padding(3)
        Me.GridTab.Size = New System.Drawing.Size(2806, 2224)
        Me.GridTab.TabIndex = 0
        Me.GridTab.Text = "NODOS SECCIONADOS"
        Me.GridTab.UseVisualStyleBackColor = True
        '
        'ActionGroup
        '
        Me.ActionGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ActionGroup.Controls.Add(Me.DeleteRowButton)
        Me.ActionGroup.Controls.Add(Me.AddRowButton)
        Me.ActionGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionGroup.Location = New System.Drawing.Point(3, 1067)
        Me.ActionGroup.Name = "GroupBox6"
        Me.ActionGroup.Size = New System.Drawing.Size(2069, 298)
        Me.ActionGroup.TabIndex = 3
        Me.ActionGroup.TabStop = False
        '
        'DeleteRowButton
        '
        Me.DeleteRowButton.Enabled = False
        Me.DeleteRowButton.Location = New System.Drawing.Point(3295, 66)
        Me.DeleteRowButton.Name = "Button6"
        Me.DeleteRowButton.Size = New System.Drawing.Size(310, 69)
        Me.DeleteRowButton.TabIndex = 3
        Me.DeleteRowButton.Text = "ELIMINAR"
        Me.DeleteRowButton.UseVisualStyleBackColor = True
        '
        'AddRowButton
        '
        Me.AddRowButton.Enabled = False
        Me.AddRowButton.Location = New System.Drawing.Point(1526, 66)
        Me.AddRowButton.Name = "Button1"
        Me.AddRowButton.Size = New System.Drawing.Size(310, 69)
        Me.AddRowButton.TabIndex = 2
        Me.AddRowButton.Text = "AÑADIR"
        Me.AddRowButton.UseVisualStyleBackColor = True
        '
        'PierGrid
        '
        Me.PierGrid.AllowUserToAddRows = False
        Me.PierGrid.AllowUserToDeleteRows = False
        Me.PierGrid.AllowUserToResizeColumns = False
        Me.PierGrid.AllowUserToResizeRows = False
        Me.PierGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PierGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.PierGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ValueColumn, Me.LevelColumn, Me.MaterialColumn, Me.SectionColumn})
        Me.PierGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PierGrid.Location = New System.Drawing.Point(3, 3)
        Me.PierGrid.Name = "DataGridView1"
        Me.PierGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PierGrid.Size = New System.Drawing.Size(2069, 2108)
        Me.PierGrid.TabIndex = 2
        '
        'ValueColumn
        '
        Me.ValueColumn.HeaderText = "nodo inicial"
        Me.ValueColumn.Name = "DataGridViewTextBoxColumn1"
        '
        'LevelColumn
        '
        Me.LevelColumn.HeaderText = "nodo final"
        Me.LevelColumn.Name = "DataGridViewTextBoxColumn2"
        '
        'MaterialColumn
        '
        Me.MaterialColumn.HeaderText = "sección"
        Me.MaterialColumn.Name = "DataGridViewComboBoxColumn1"
        '
        'SectionColumn
        '
        Me.SectionColumn.HeaderText = "nueva sección"
        Me.SectionColumn.Name = "DataGridViewComboBoxColumn2"
        '
        'Form_capEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3293, 3296)
        Me.Controls.Add(Me.MainGroup)
        Me.Controls.Add(Me.ButtonPanel)
        Me.Name = "Form_capEdit"
        Me.ShowIcon = False
        Me.Text = "HERRAMIENTA DE MODIFICACION DE CURVAS PARA CABEZALES"
        Me.ButtonPanel.ResumeLayout(False)
        Me.MainGroup.ResumeLayout(False)
        Me.EditGroup.ResumeLayout(False)
        Me.TabGroup.ResumeLayout(False)
        Me.MainTabs.ResumeLayout(False)
        Me.GridTab.ResumeLayout(False)
        Me.ActionGroup.ResumeLayout(False)
        CType(Me.PierGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As GroupBox
    Friend WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents MainGroup As GroupBox
    Friend WithEvents MainTabs As TabControl
    Friend WithEvents GridTab As TabPage
    Friend WithEvents ActionGroup As GroupBox
    Friend WithEvents DeleteRowButton As Button
    Friend WithEvents AddRowButton As Button
    Friend WithEvents PierGrid As DataGridView
    Friend WithEvents ValueColumn As DataGridViewTextBoxColumn
    Friend WithEvents LevelColumn As DataGridViewTextBoxColumn
    Friend WithEvents MaterialColumn As DataGridViewComboBoxColumn
    Friend WithEvents SectionColumn As DataGridViewComboBoxColumn
    Friend WithEvents EditGroup As GroupBox
    Friend WithEvents TabGroup As GroupBox
    Friend WithEvents EditSectionsButton As Button
End Class
