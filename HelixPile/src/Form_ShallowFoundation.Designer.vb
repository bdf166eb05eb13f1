<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_ShallowFoundation
    Inherits System.Windows.Forms.Form

    'Форма переопределяет dispose для очистки списка компонентов.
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

    'Является обязательной для конструктора форм Windows Forms
    Private components As System.ComponentModel.IContainer

    'Примечание: следующая процедура является обязательной для конструктора форм Windows Forms
    'Для ее изменения используйте конструктор форм Windows Form.  
    'Не изменяйте ее в редакторе исходного кода.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupBox_Bottom = New System.Windows.Forms.GroupBox()
        Me.Button_Cancel = New System.Windows.Forms.Button()
        Me.Button_OK = New System.Windows.Forms.Button()
        Me.GroupBox_Dimensions = New System.Windows.Forms.GroupBox()
        Me.GroupBox_Base = New System.Windows.Forms.GroupBox()
        Me.Label_Depth = New System.Windows.Forms.Label()
        Me.TXT_GW = New System.Windows.Forms.TextBox()
        Me.Label_Height = New System.Windows.Forms.Label()
        Me.TXT_v = New System.Windows.Forms.TextBox()
        Me.Label_GroundWater = New System.Windows.Forms.Label()
        Me.TXT_e = New System.Windows.Forms.TextBox()
        Me.GroupBox_Foundation = New System.Windows.Forms.GroupBox()
        Me.Label_Bottom = New System.Windows.Forms.Label()
        Me.TXT_ho = New System.Windows.Forms.TextBox()
        Me.Label_Elevation = New System.Windows.Forms.Label()
        Me.TXT_By = New System.Windows.Forms.TextBox()
        Me.Label_UGV = New System.Windows.Forms.Label()
        Me.TXT_Bx = New System.Windows.Forms.TextBox()
        Me.GroupBox_Soil = New System.Windows.Forms.GroupBox()
        Me.GroupBox_SoilButtons = New System.Windows.Forms.GroupBox()
        Me.Button_RemoveLayer = New System.Windows.Forms.Button()
        Me.Button_AddLayer = New System.Windows.Forms.Button()
        Me.GroupBox_Grid = New System.Windows.Forms.GroupBox()
        Me.DGV_Layers = New System.Windows.Forms.DataGridView()
        Me.Column_SoilType = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Designation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Thickness = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Column_Properties = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupBox_Main = New System.Windows.Forms.GroupBox()
        Me.GroupBox_Bottom.SuspendLayout()
        Me.GroupBox_Dimensions.SuspendLayout()
        Me.GroupBox_Base.SuspendLayout()
        Me.GroupBox_Foundation.SuspendLayout()
        Me.GroupBox_Soil.SuspendLayout()
        Me.GroupBox_SoilButtons.SuspendLayout()
        Me.GroupBox_Grid.SuspendLayout()
        CType(Me.DGV_Layers, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox_Main.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox_Bottom
        '
        Me.GroupBox_Bottom.Controls.Add(Me.Button_Cancel)
        Me.GroupBox_Bottom.Controls.Add(Me.Button_OK)
        Me.GroupBox_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox_Bottom.Location = New System.Drawing.Point(0, 2158)
        Me.GroupBox_Bottom.Name = "GroupBox_Bottom"
        Me.GroupBox_Bottom.Size = New System.Drawing.Size(3297, 261)
        Me.GroupBox_Bottom.TabIndex = 1
        Me.GroupBox_Bottom.TabStop = False
        '
        'Button_Cancel
        '
        Me.Button_Cancel.Location = New System.Drawing.Point(890, 66)
        Me.Button_Cancel.Name = "Button_Cancel"
        Me.Button_Cancel.Size = New System.Drawing.Size(379, 69)
        Me.Button_Cancel.TabIndex = 1
        Me.Button_Cancel.Text = "Отмена"
        Me.Button_Cancel.UseVisualStyleBackColor = True
        '
        'Button_OK
        '
        Me.Button_OK.Location = New System.Drawing.Point(1596, 66)
        Me.Button_OK.Name = "Button_OK"
        Me.Button_OK.Size = New System.Drawing.Size(379, 69)
        Me.Button_OK.TabIndex = 0
        Me.Button_OK.Text = "ОК"
        Me.Button_OK.UseVisualStyleBackColor = True
        '
        'GroupBox_Dimensions
        '
        Me.GroupBox_Dimensions.Controls.Add(Me.GroupBox_Base)
        Me.GroupBox_Dimensions.Controls.Add(Me.GroupBox_Foundation)
        Me.GroupBox_Dimensions.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox_Dimensions.Location = New System.Drawing.Point(3, 16)
        Me.GroupBox_Dimensions.Name = "GroupBox_Dimensions"
        Me.GroupBox_Dimensions.Size = New System.Drawing.Size(867, 433)
        Me.GroupBox_Dimensions.TabIndex = 0
        Me.GroupBox_Dimensions.TabStop = False
        Me.GroupBox_Dimensions.Text = "Размеры"
        '
        'GroupBox_Base
        '
        Me.GroupBox_Base.Controls.Add(Me.Label_Depth)
        Me.GroupBox_Base.Controls.Add(Me.TXT_GW)
        Me.GroupBox_Base.Controls.Add(Me.Label_Height)
        Me.GroupBox_Base.Controls.Add(Me.TXT_v)
        Me.GroupBox_Base.Controls.Add(Me.Label_GroundWater)
        Me.GroupBox_Base.Controls.Add(Me.TXT_e)
        Me.GroupBox_Base.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_Base.Location = New System.Drawing.Point(1525, 16)
        Me.GroupBox_Base.Name = "GroupBox_Base"
        Me.GroupBox_Base.Size = New System.Drawing.Size(811, 1102)
        Me.GroupBox_Base.TabIndex = 18
        Me.GroupBox_Base.TabStop = False
        Me.GroupBox_Base.Text = "Подошва"
        '
        'Label_Depth
        '
        Me.Label_Depth.AutoSize = True
        Me.Label_Depth.Location = New System.Drawing.Point(70, 43)
        Me.Label_Depth.Name = "Label_Depth"
        Me.Label_Depth.Size = New System.Drawing.Size(174, 24)
        Me.Label_Depth.TabIndex = 0
        Me.Label_Depth.Text = "Глубина от поверхности:"
        '
        'TXT_GW
        '
        Me.TXT_GW.Location = New System.Drawing.Point(448, 458)
        Me.TXT_GW.Name = "TXT_GW"
        Me.TXT_GW.Size = New System.Drawing.Size(45, 42)
        Me.TXT_GW.TabIndex = 5
        '
        'Label_Height
        '
        Me.Label_Height.AutoSize = True
        Me.Label_Height.Location = New System.Drawing.Point(70, 296)
        Me.Label_Height.Name = "Label_Height"
        Me.Label_Height.Size = New System.Drawing.Size(66, 24)
        Me.Label_Height.TabIndex = 1
        Me.Label_Height.Text = "Высота:"
        '
        'TXT_v
        '
        Me.TXT_v.Location = New System.Drawing.Point(448, 293)
        Me.TXT_v.Name = "TXT_v"
        Me.TXT_v.Size = New System.Drawing.Size(45, 42)
        Me.TXT_v.TabIndex = 4
        '
        'Label_GroundWater
        '
        Me.Label_GroundWater.AutoSize = True
        Me.Label_GroundWater.Location = New System.Drawing.Point(68, 350)
        Me.Label_GroundWater.Name = "Label_GroundWater"
        Me.Label_GroundWater.Size = New System.Drawing.Size(333, 24)
        Me.Label_GroundWater.TabIndex = 2
        Me.Label_GroundWater.Text = "Расстояние до уровня грунтовых вод:"
        '
        'TXT_e
        '
        Me.TXT_e.Location = New System.Drawing.Point(448, 74)
        Me.TXT_e.Name = "TXT_e"
        Me.TXT_e.Size = New System.Drawing.Size(45, 42)
        Me.TXT_e.TabIndex = 3
        '
        'GroupBox_Foundation
        '
        Me.GroupBox_Foundation.Controls.Add(Me.Label_Bottom)
        Me.GroupBox_Foundation.Controls.Add(Me.TXT_ho)
        Me.GroupBox_Foundation.Controls.Add(Me.Label_Elevation)
        Me.GroupBox_Foundation.Controls.Add(Me.TXT_By)
        Me.GroupBox_Foundation.Controls.Add(Me.Label_UGV)
        Me.GroupBox_Foundation.Controls.Add(Me.TXT_Bx)
        Me.GroupBox_Foundation.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox_Foundation.Location = New System.Drawing.Point(3, 16)
        Me.GroupBox_Foundation.Name = "GroupBox_Foundation"
        Me.GroupBox_Foundation.Size = New System.Drawing.Size(41, 1102)
        Me.GroupBox_Foundation.TabIndex = 17
        Me.GroupBox_Foundation.TabStop = False
        Me.GroupBox_Foundation.Text = "Фундамент"
        '
        'Label_Bottom
        '
        Me.Label_Bottom.AutoSize = True
        Me.Label_Bottom.Location = New System.Drawing.Point(70, 43)
        Me.Label_Bottom.Name = "Label_Bottom"
        Me.Label_Bottom.Size = New System.Drawing.Size(172, 24)
        Me.Label_Bottom.TabIndex = 0
        Me.Label_Bottom.Text = "Расстояние до низа:"
        '
        'TXT_ho
        '
        Me.TXT_ho.Location = New System.Drawing.Point(396, 458)
        Me.TXT_ho.Name = "TXT_ho"
        Me.TXT_ho.Size = New System.Drawing.Size(45, 42)
        Me.TXT_ho.TabIndex = 5
        '
        'Label_Elevation
        '
        Me.Label_Elevation.AutoSize = True
        Me.Label_Elevation.Location = New System.Drawing.Point(70, 296)
        Me.Label_Elevation.Name = "Label_Elevation"
        Me.Label_Elevation.Size = New System.Drawing.Size(172, 24)
        Me.Label_Elevation.TabIndex = 1
        Me.Label_Elevation.Text = "Отметка подошвы :"
        '
        'TXT_By
        '
        Me.TXT_By.Location = New System.Drawing.Point(396, 293)
        Me.TXT_By.Name = "TXT_By"
        Me.TXT_By.Size = New System.Drawing.Size(45, 42)
        Me.TXT_By.TabIndex = 4
        '
        'Label_UGV
        '
        Me.Label_UGV.AutoSize = True
        Me.Label_UGV.Location = New System.Drawing.Point(68, 350)
        Me.Label_UGV.Name = "Label_UGV"
        Me.Label_UGV.Size = New System.Drawing.Size(259, 24)
        Me.Label_UGV.TabIndex = 2
        Me.Label_UGV.Text = "Расстояние до уровня УГВ :"
        '
        'TXT_Bx
        '
        Me.TXT_Bx.Location = New System.Drawing.Point(396, 74)
        Me.TXT_Bx.Name = "TXT_Bx"
        Me.TXT_Bx.Size = New System.Drawing.Size(45, 42)
        Me.TXT_Bx.TabIndex = 3
        '
        'GroupBox_Soil
        '
        Me.GroupBox_Soil.Controls.Add(Me.GroupBox_SoilButtons)
        Me.GroupBox_Soil.Controls.Add(Me.GroupBox_Grid)
        Me.GroupBox_Soil.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_Soil.Location = New System.Drawing.Point(3, 447)
        Me.GroupBox_Soil.Name = "GroupBox_Soil"
        Me.GroupBox_Soil.Size = New System.Drawing.Size(867, 320)
        Me.GroupBox_Soil.TabIndex = 1
        Me.GroupBox_Soil.TabStop = False
        Me.GroupBox_Soil.Text = "Свойства слоев грунта"
        '
        'GroupBox_SoilButtons
        '
        Me.GroupBox_SoilButtons.Controls.Add(Me.Button_RemoveLayer)
        Me.GroupBox_SoilButtons.Controls.Add(Me.Button_AddLayer)
        Me.GroupBox_SoilButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox_SoilButtons.Location = New System.Drawing.Point(3, 1361)
        Me.GroupBox_SoilButtons.Name = "GroupBox_SoilButtons"
        Me.GroupBox_SoilButtons.Size = New System.Drawing.Size(868, 174)
        Me.GroupBox_SoilButtons.TabIndex = 1
        Me.GroupBox_SoilButtons.TabStop = False
        '
        'Button_RemoveLayer
        '
        Me.Button_RemoveLayer.Enabled = False
        Me.Button_RemoveLayer.Location = New System.Drawing.Point(398, 16)
        Me.Button_RemoveLayer.Name = "Button_RemoveLayer"
        Me.Button_RemoveLayer.Size = New System.Drawing.Size(310, 69)
        Me.Button_RemoveLayer.TabIndex = 5
        Me.Button_RemoveLayer.Text = "Редактировать"
        Me.Button_RemoveLayer.UseVisualStyleBackColor = True
        '
        'Button_AddLayer
        '
        Me.Button_AddLayer.Enabled = False
        Me.Button_AddLayer.Location = New System.Drawing.Point(461, 16)
        Me.Button_AddLayer.Name = "Button_AddLayer"
        Me.Button_AddLayer.Size = New System.Drawing.Size(310, 69)
        Me.Button_AddLayer.TabIndex = 4
        Me.Button_AddLayer.Text = "Добавить слой"
        Me.Button_AddLayer.UseVisualStyleBackColor = True
        '
        'GroupBox_Grid
        '
        Me.GroupBox_Grid.Controls.Add(Me.DGV_Layers)
        Me.GroupBox_Grid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_Grid.Location = New System.Drawing.Point(3, 16)
        Me.GroupBox_Grid.Name = "GroupBox_Grid"
        Me.GroupBox_Grid.Size = New System.Drawing.Size(868, 407)
        Me.GroupBox_Grid.TabIndex = 0
        Me.GroupBox_Grid.TabStop = False
        '
        'DGV_Layers
        '
        Me.DGV_Layers.AllowUserToAddRows = False
        Me.DGV_Layers.AllowUserToDeleteRows = False
        Me.DGV_Layers.AllowUserToResizeColumns = False
        Me.DGV_Layers.AllowUserToResizeRows = False
        Me.DGV_Layers.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV_Layers.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Layers.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Column_SoilType, Me.Column_Designation, Me.Column_Thickness, Me.Column_Properties})
        Me.DGV_Layers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Layers.Location = New System.Drawing.Point(3, 16)
        Me.DGV_Layers.Name = "DGV_Layers"
        Me.DGV_Layers.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Layers.Size = New System.Drawing.Size(2117, 870)
        Me.DGV_Layers.TabIndex = 3
        '
        'Column_SoilType
        '
        Me.Column_SoilType.HeaderText = "Тип грунта"
        Me.Column_SoilType.Name = "Column_SoilType"
        '
        'Column_Designation
        '
        Me.Column_Designation.HeaderText = "Обозначение"
        Me.Column_Designation.Name = "Column_Designation"
        '
        'Column_Thickness
        '
        Me.Column_Thickness.HeaderText = "Мощность"
        Me.Column_Thickness.Name = "Column_Thickness"
        '
        'Column_Properties
        '
        Me.Column_Properties.HeaderText = "Характеристики"
        Me.Column_Properties.Name = "Column_Properties"
        '
        'GroupBox_Main
        '
        Me.GroupBox_Main.Controls.Add(Me.GroupBox_Soil)
        Me.GroupBox_Main.Controls.Add(Me.GroupBox_Dimensions)
        Me.GroupBox_Main.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox_Main.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox_Main.Name = "GroupBox_Main"
        Me.GroupBox_Main.Size = New System.Drawing.Size(3297, 2158)
        Me.GroupBox_Main.TabIndex = 2
        Me.GroupBox_Main.TabStop = False
        '
        'Form_ShallowFoundation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(3297, 879)
        Me.Controls.Add(Me.GroupBox_Main)
        Me.Controls.Add(Me.GroupBox_Bottom)
        Me.Name = "Form_ShallowFoundation"
        Me.Text = "Форма задания мелкозаглубленного фундамента"
        Me.GroupBox_Bottom.ResumeLayout(False)
        Me.GroupBox_Dimensions.ResumeLayout(False)
        Me.GroupBox_Base.ResumeLayout(False)
        Me.GroupBox_Base.PerformLayout()
        Me.GroupBox_Foundation.ResumeLayout(False)
        Me.GroupBox_Foundation.PerformLayout()
        Me.GroupBox_Soil.ResumeLayout(False)
        Me.GroupBox_SoilButtons.ResumeLayout(False)
        Me.GroupBox_Grid.ResumeLayout(False)
        CType(Me.DGV_Layers, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox_Main.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GroupBox_Bottom As GroupBox
    Friend WithEvents Button_Cancel As Button
    Friend WithEvents Button_OK As Button
    Friend WithEvents GroupBox_Dimensions As GroupBox
    Friend WithEvents TXT_ho As TextBox
    Friend WithEvents TXT_By As TextBox
    Friend WithEvents TXT_Bx As TextBox
    Friend WithEvents Label_UGV As Label
    Friend WithEvents Label_Elevation As Label
    Friend WithEvents Label_Bottom As Label
    Friend WithEvents GroupBox_Soil As GroupBox
    Friend WithEvents GroupBox_Main As GroupBox
    Friend WithEvents GroupBox_Base As GroupBox
    Friend WithEvents Label_Depth As Label
    Friend WithEvents TXT_GW As TextBox
    Friend WithEvents Label_Height As Label
    Friend WithEvents TXT_v As TextBox
    Friend WithEvents Label_GroundWater As Label
    Friend WithEvents TXT_e As TextBox
    Friend WithEvents GroupBox_Foundation As GroupBox
    Friend WithEvents GroupBox_SoilButtons As GroupBox
    Friend WithEvents GroupBox_Grid As GroupBox
    Friend WithEvents DGV_Layers As DataGridView
    Friend WithEvents Button_RemoveLayer As Button
    Friend WithEvents Button_AddLayer As Button
    Friend WithEvents Column_SoilType As DataGridViewTextBoxColumn
    Friend WithEvents Column_Designation As DataGridViewTextBoxColumn
    Friend WithEvents Column_Thickness As DataGridViewTextBoxColumn
    Friend WithEvents Column_Properties As DataGridViewTextBoxColumn
End Class
