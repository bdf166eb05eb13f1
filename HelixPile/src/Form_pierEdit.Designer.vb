<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_pierEdit
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ButtonGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.SectionsGroup = New System.Windows.Forms.GroupBox()
        Me.EditSectionsButton = New System.Windows.Forms.Button()
        Me.TabGroup = New System.Windows.Forms.GroupBox()
        Me.PierTabs = New System.Windows.Forms.TabControl()
        Me.SectionsTab = New System.Windows.Forms.TabPage()
        Me.GridButtonGroup = New System.Windows.Forms.GroupBox()
        Me.RemoveRowButton = New System.Windows.Forms.Button()
        Me.AddRowButton = New System.Windows.Forms.Button()
        Me.SectionsGrid = New System.Windows.Forms.DataGridView()
        Me.LiColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.LfColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RemarkColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SectionColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ActionsGroup = New System.Windows.Forms.GroupBox()
        Me.PropertiesGroup = New System.Windows.Forms.GroupBox()
        Me.SliderGroup = New System.Windows.Forms.GroupBox()
        Me.PierTrackBar = New System.Windows.Forms.TrackBar()
        Me.ImageGroup = New System.Windows.Forms.GroupBox()
        Me.ImageBox = New System.Windows.Forms.PictureBox()
        Me.ChartGroup = New System.Windows.Forms.GroupBox()
        Me.ChartBox = New System.Windows.Forms.PictureBox()
        Me.OptionsGroup = New System.Windows.Forms.GroupBox()
        Me.AutoSizeCheckBox = New System.Windows.Forms.CheckBox()
        Me.ButtonGroup.SuspendLayout()
        Me.MainGroup.SuspendLayout()
        Me.SectionsGroup.SuspendLayout()
        Me.TabGroup.SuspendLayout()
        Me.PierTabs.SuspendLayout()
        Me.SectionsTab.SuspendLayout()
        Me.GridButtonGroup.SuspendLayout()
        CType(Me.SectionsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ActionsGroup.SuspendLayout()
        Me.PropertiesGroup.SuspendLayout()
        Me.SliderGroup.SuspendLayout()
        CType(Me.PierTrackBar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ImageGroup.SuspendLayout()
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChartGroup.SuspendLayout()
        CType(Me.ChartBox, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.OptionsGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButtonGroup
        '
        Me.ButtonGroup.Controls.Add(Me.CancelButton)
        Me.ButtonGroup.Controls.Add(Me.OkButton)
        Me.ButtonGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroup.Location = New System.Drawing.Point(0, BinaryResources.GetInt(3231))
        Me.ButtonGroup.Name = "pierproperties"
        Me.ButtonGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(3293), BinaryResources.GetInt(304))
        Me.ButtonGroup.TabIndex = BinaryResources.GetInt(25)
        Me.ButtonGroup.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(BinaryResources.GetInt(1600), BinaryResources.GetInt(66))
        Me.CancelButton.Name = "Cancel"
        Me.CancelButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(69))
        Me.CancelButton.TabIndex = 1
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(BinaryResources.GetInt(2639), BinaryResources.GetInt(66))
        Me.OkButton.Name = "Ok"
        Me.OkButton.Size = New System.Drawing.Size(BinaryResources.GetInt(379), BinaryResources.GetInt(69))
        Me.OkButton.TabIndex = 0
        Me.OkButton.Text = "Ok"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.PropertiesGroup)
        Me.MainGroup.Controls.Add(Me.SectionsGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = "GroupBox2"
        Me.MainGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(3293), BinaryResources.GetInt(3231))
        Me.MainGroup.TabIndex = BinaryResources.GetInt(26)
        Me.MainGroup.TabStop = False
        '
        'SectionsGroup
        '
        Me.SectionsGroup.Controls.Add(Me.TabGroup)
        Me.SectionsGroup.Controls.Add(Me.ActionsGroup)
        Me.SectionsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SectionsGroup.Location = New System.Drawing.Point(3, 16)
        Me.SectionsGroup.Name = "geometriaGroupBox"
        Me.SectionsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(806), BinaryResources.GetInt(2242))
        Me.SectionsGroup.TabIndex = 5
        Me.SectionsGroup.TabStop = False
        Me.SectionsGroup.Text = "GroupBox4"
        '
        'EditSectionsButton
        '
        Me.EditSectionsButton.Location = New System.Drawing.Point(BinaryResources.GetInt(42), BinaryResources.GetInt(77))
        Me.EditSectionsButton.Name = "editPierSections"
        Me.EditSectionsButton.Size = New System.Drawing.Size(BinaryResources.GetInt(322), BinaryResources.GetInt(69))
        Me.EditSectionsButton.TabIndex = 3
        Me.EditSectionsButton.Text = "Edit Sections"
        Me.EditSectionsButton.UseVisualStyleBackColor = True
        '
        'TabGroup
        '
        Me.TabGroup.Controls.Add(Me.PierTabs)
        Me.TabGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabGroup.Location = New System.Drawing.Point(3, BinaryResources.GetInt(396))
        Me.TabGroup.Name = "altresGroupBox"
        Me.TabGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(2633), BinaryResources.GetInt(1575))
        Me.TabGroup.TabIndex = 4
        Me.TabGroup.TabStop = False
        Me.TabGroup.Text = "GroupBox4"
        '
        'PierTabs
        '
        Me.PierTabs.Controls.Add(Me.SectionsTab)
        Me.PierTabs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PierTabs.Location = New System.Drawing.Point(3, 16)
        Me.PierTabs.Name = "TabControl"
        Me.PierTabs.SelectedIndex = 0
        Me.PierTabs.Size = New System.Drawing.Size(BinaryResources.GetInt(787), BinaryResources.GetInt(2088))
        Me.PierTabs.TabIndex = 3
        '
        'SectionsTab
        '
        Me.SectionsTab.Controls.Add(Me.GridButtonGroup)
        Me.SectionsTab.Controls.Add(Me.SectionsGrid)
        Me.SectionsTab.Location = New System.Drawing.Point(4, BinaryResources.GetInt(68))
        Me.SectionsTab.Name = "TabPage2"
        Me.SectionsTab.Padding = New System.Windows.Forms.Padding(3)
        Me.SectionsTab.Size = New System.Drawing.Size(BinaryResources.GetInt(2077), BinaryResources.GetInt(1589))
        Me.SectionsTab.TabIndex = 0
        Me.SectionsTab.Text = "Sections"
        Me.SectionsTab.UseVisualStyleBackColor = True
        '
        'GridButtonGroup
        '
        Me.GridButtonGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.GridButtonGroup.Controls.Add(Me.RemoveRowButton)
        Me.GridButtonGroup.Controls.Add(Me.AddRowButton)
        Me.GridButtonGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GridButtonGroup.Location = New System.Drawing.Point(3, BinaryResources.GetInt(328))
        Me.GridButtonGroup.Name = "ArmaduraLongitudinal"
        Me.GridButtonGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(420), BinaryResources.GetInt(298))
        Me.GridButtonGroup.TabIndex = 3
        Me.GridButtonGroup.TabStop = False
        '
        'RemoveRowButton
        '
        Me.RemoveRowButton.Enabled = False
        Me.RemoveRowButton.Location = New System.Drawing.Point(BinaryResources.GetInt(397), BinaryResources.GetInt(66))
        Me.RemoveRowButton.Name = "del_long"
        Me.RemoveRowButton.Size = New System.Drawing.Size(BinaryResources.GetInt(310), BinaryResources.GetInt(69))
        Me.RemoveRowButton.TabIndex = 3
        Me.RemoveRowButton.Text = "Delete"
        Me.RemoveRowButton.UseVisualStyleBackColor = True
        '
        'AddRowButton
        '
        Me.AddRowButton.Enabled = False
        Me.AddRowButton.Location = New System.Drawing.Point(BinaryResources.GetInt(296), BinaryResources.GetInt(66))
        Me.AddRowButton.Name = "Add_long"
        Me.AddRowButton.Size = New System.Drawing.Size(BinaryResources.GetInt(310), BinaryResources.GetInt(69))
        Me.AddRowButton.TabIndex = 2
        Me.AddRowButton.Text = "Add"
        Me.AddRowButton.UseVisualStyleBackColor = True
        '
        'SectionsGrid
        '
        Me.SectionsGrid.AllowUserToAddRows = False
        Me.SectionsGrid.AllowUserToDeleteRows = False
        Me.SectionsGrid.AllowUserToResizeColumns = False
        Me.SectionsGrid.AllowUserToResizeRows = False
        Me.SectionsGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.SectionsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.SectionsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LiColumn, Me.LfColumn, Me.RemarkColumn, Me.SectionColumn})
        Me.SectionsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SectionsGrid.Location = New System.Drawing.Point(3, 3)
        Me.SectionsGrid.Name = "DataGridView1"
        Me.SectionsGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.SectionsGrid.Size = New System.Drawing.Size(BinaryResources.GetInt(420), BinaryResources.GetInt(1071))
        Me.SectionsGrid.TabIndex = 2
        '
        'LiColumn
        '
        Me.LiColumn.HeaderText = "Initial elevation"
        Me.LiColumn.Name = "Column1"
        '
        'LfColumn
        '
        Me.LfColumn.HeaderText = "Final elevation"
        Me.LfColumn.Name = "Column2"
        '
        'RemarkColumn
        '
        Me.RemarkColumn.HeaderText = "Geometry"
        Me.RemarkColumn.Name = "Column3"
        '
        'SectionColumn
        '
        Me.SectionColumn.HeaderText = "Material"
        Me.SectionColumn.Name = "Column4"
        '
        'ActionsGroup
        '
        Me.ActionsGroup.Controls.Add(Me.EditSectionsButton)
        Me.ActionsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ActionsGroup.Location = New System.Drawing.Point(3, 16)
        Me.ActionsGroup.Name = "GroupBox4"
        Me.ActionsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(2633), BinaryResources.GetInt(342))
        Me.ActionsGroup.TabIndex = BinaryResources.GetInt(17)
        Me.ActionsGroup.TabStop = False
        Me.ActionsGroup.Text = "GroupBox4"
        '
        'PropertiesGroup
        '
        Me.PropertiesGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.PropertiesGroup.Controls.Add(Me.SliderGroup)
        Me.PropertiesGroup.Controls.Add(Me.ImageGroup)
        Me.PropertiesGroup.Controls.Add(Me.ChartGroup)
        Me.PropertiesGroup.Controls.Add(Me.OptionsGroup)
        Me.PropertiesGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertiesGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.PropertiesGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(3297), 16)
        Me.PropertiesGroup.Name = "GroupBox3"
        Me.PropertiesGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(3231), BinaryResources.GetInt(2242))
        Me.PropertiesGroup.TabIndex = BinaryResources.GetInt(396)
        Me.PropertiesGroup.TabStop = False
        Me.PropertiesGroup.Text = "Inclination and Eccentricity"
        '
        'SliderGroup
        '
        Me.SliderGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.SliderGroup.Controls.Add(Me.PierTrackBar)
        Me.SliderGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.SliderGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(28), 16)
        Me.SliderGroup.Name = "opcionesGeometricasGroupBox"
        Me.SliderGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(37), BinaryResources.GetInt(425))
        Me.SliderGroup.TabIndex = BinaryResources.GetInt(405)
        Me.SliderGroup.TabStop = False
        '
        'PierTrackBar
        '
        Me.PierTrackBar.Location = New System.Drawing.Point(BinaryResources.GetInt(1561), 16)
        Me.PierTrackBar.Maximum = BinaryResources.GetInt(290)
        Me.PierTrackBar.Name = "moveProyeccion"
        Me.PierTrackBar.Orientation = System.Windows.Forms.Orientation.Vertical
        Me.PierTrackBar.Size = New System.Drawing.Size(BinaryResources.GetInt(260), BinaryResources.GetInt(881))
        Me.PierTrackBar.TabIndex = 0
        '
        'ImageGroup
        '
        Me.ImageGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ImageGroup.Controls.Add(Me.ImageBox)
        Me.ImageGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.ImageGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.ImageGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(298), 16)
        Me.ImageGroup.Name = "visualizacionGroupBox"
        Me.ImageGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(378), BinaryResources.GetInt(425))
        Me.ImageGroup.TabIndex = BinaryResources.GetInt(1086)
        Me.ImageGroup.TabStop = False
        Me.ImageGroup.Text = "Vertical section"
        '
        'ImageBox
        '
        Me.ImageBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(169), BinaryResources.GetInt(169), BinaryResources.GetInt(444))
        Me.ImageBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ImageBox.InitialImage = Nothing
        Me.ImageBox.Location = New System.Drawing.Point(3, 16)
        Me.ImageBox.Name = "sectionDrawing"
        Me.ImageBox.Size = New System.Drawing.Size(BinaryResources.GetInt(428), BinaryResources.GetInt(3144))
        Me.ImageBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ImageBox.TabIndex = 1
        Me.ImageBox.TabStop = False
        '
        'ChartGroup
        '
        Me.ChartGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ChartGroup.Controls.Add(Me.ChartBox)
        Me.ChartGroup.Dock = System.Windows.Forms.DockStyle.Right
        Me.ChartGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.ChartGroup.Location = New System.Drawing.Point(BinaryResources.GetInt(453), 16)
        Me.ChartGroup.Name = "seccionGroupBox"
        Me.ChartGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(1538), BinaryResources.GetInt(425))
        Me.ChartGroup.TabIndex = BinaryResources.GetInt(396)
        Me.ChartGroup.TabStop = False
        Me.ChartGroup.Text = "Section of the bent"
        '
        'ChartBox
        '
        Me.ChartBox.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(169), BinaryResources.GetInt(169), BinaryResources.GetInt(444))
        Me.ChartBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChartBox.InitialImage = Nothing
        Me.ChartBox.Location = New System.Drawing.Point(3, 16)
        Me.ChartBox.Name = "crossSectionDrawing"
        Me.ChartBox.Size = New System.Drawing.Size(BinaryResources.GetInt(1536), BinaryResources.GetInt(3144))
        Me.ChartBox.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.ChartBox.TabIndex = 1
        Me.ChartBox.TabStop = False
        '
        'OptionsGroup
        '
        Me.OptionsGroup.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.OptionsGroup.Controls.Add(Me.AutoSizeCheckBox)
        Me.OptionsGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OptionsGroup.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.OptionsGroup.Location = New System.Drawing.Point(3, BinaryResources.GetInt(2108))
        Me.OptionsGroup.Name = "opcionesSinPropagacionGroupBox"
        Me.OptionsGroup.Size = New System.Drawing.Size(BinaryResources.GetInt(793), BinaryResources.GetInt(174))
        Me.OptionsGroup.TabIndex = BinaryResources.GetInt(364)
        Me.OptionsGroup.TabStop = False
        Me.OptionsGroup.Text = "Options without propagation"
        '
        'AutoSizeCheckBox
        '
        Me.AutoSizeCheckBox.AutoSize = True
        Me.AutoSizeCheckBox.Location = New System.Drawing.Point(BinaryResources.GetInt(23), BinaryResources.GetInt(42))
        Me.AutoSizeCheckBox.Name = "notPropagate"
        Me.AutoSizeCheckBox.Size = New System.Drawing.Size(BinaryResources.GetInt(908), BinaryResources.GetInt(28))
        Me.AutoSizeCheckBox.TabIndex = 0
        Me.AutoSizeCheckBox.Text = "Do not propagate to the rest of the strag of piles"
        Me.AutoSizeCheckBox.UseVisualStyleBackColor = True
        '
        'Form_pierEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(BinaryResources.GetFloat(4), BinaryResources.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(BinaryResources.GetInt(3293), BinaryResources.GetInt(3296))
        Me.Controls.Add(Me.MainGroup)
        Me.Controls.Add(Me.ButtonGroup)
        Me.Name = "Form_pierEdit"
        Me.ShowIcon = False
        Me.Text = "Pier Properties"
        Me.ButtonGroup.ResumeLayout(False)
        Me.MainGroup.ResumeLayout(False)
        Me.SectionsGroup.ResumeLayout(False)
        Me.TabGroup.ResumeLayout(False)
        Me.PierTabs.ResumeLayout(False)
        Me.SectionsTab.ResumeLayout(False)
        Me.GridButtonGroup.ResumeLayout(False)
        CType(Me.SectionsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ActionsGroup.ResumeLayout(False)
        Me.PropertiesGroup.ResumeLayout(False)
        Me.SliderGroup.ResumeLayout(False)
        Me.SliderGroup.PerformLayout()
        CType(Me.PierTrackBar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ImageGroup.ResumeLayout(False)
        CType(Me.ImageBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChartGroup.ResumeLayout(False)
        CType(Me.ChartBox, System.ComponentModel.ISupportInitialize).EndInit()
        Me.OptionsGroup.ResumeLayout(False)
        Me.OptionsGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonGroup As GroupBox
    Friend WithEvents CancelButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents MainGroup As GroupBox
    Friend WithEvents TabGroup As GroupBox
    Friend WithEvents PierTabs As System.Windows.Forms.TabControl
    Friend WithEvents SectionsTab As TabPage
    Friend WithEvents GridButtonGroup As GroupBox
    Friend WithEvents RemoveRowButton As System.Windows.Forms.Button
    Friend WithEvents AddRowButton As System.Windows.Forms.Button
    Friend WithEvents SectionsGrid As DataGridView
    Friend WithEvents LiColumn As DataGridViewTextBoxColumn
    Friend WithEvents LfColumn As DataGridViewTextBoxColumn
    Friend WithEvents RemarkColumn As DataGridViewComboBoxColumn
    Friend WithEvents SectionColumn As DataGridViewComboBoxColumn
    Friend WithEvents EditSectionsButton As System.Windows.Forms.Button
    Friend WithEvents SectionsGroup As GroupBox
    Friend WithEvents ActionsGroup As GroupBox
    Friend WithEvents PropertiesGroup As GroupBox
    Friend WithEvents SliderGroup As GroupBox
    Friend WithEvents PierTrackBar As TrackBar
    Friend WithEvents ImageGroup As GroupBox
    Friend WithEvents ImageBox As PictureBox
    Friend WithEvents ChartGroup As GroupBox
    Friend WithEvents ChartBox As PictureBox
    Friend WithEvents OptionsGroup As GroupBox
    Friend WithEvents AutoSizeCheckBox As CheckBox
End Class
