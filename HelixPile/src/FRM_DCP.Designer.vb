<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_DCP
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
        Me.GroupDetails = New System.Windows.Forms.GroupBox()
        Me.LabelUnit = New Elegant.Ui.Label()
        Me.LabelEfficiency = New Elegant.Ui.Label()
        Me.TxtEfficiency = New Elegant.Ui.TextBox()
        Me.LabelDate = New Elegant.Ui.Label()
        Me.DateValue = New System.Windows.Forms.DateTimePicker()
        Me.LabelTopElevation = New Elegant.Ui.Label()
        Me.TxtOperator = New Elegant.Ui.TextBox()
        Me.LabelOperator = New Elegant.Ui.Label()
        Me.TxtCompany = New Elegant.Ui.TextBox()
        Me.LabelCompany = New Elegant.Ui.Label()
        Me.LabelTopElevationUnit = New Elegant.Ui.Label()
        Me.TxtTopElevation = New Elegant.Ui.TextBox()
        Me.TxtName = New Elegant.Ui.TextBox()
        Me.LabelName = New Elegant.Ui.Label()
        Me.GroupLayers = New System.Windows.Forms.GroupBox()
        Me.ListLayers = New System.Windows.Forms.ListBox()
        Me.BtnAddLayer = New Elegant.Ui.Button()
        Me.BtnRemoveLayer = New Elegant.Ui.Button()
        Me.BtnImport = New Elegant.Ui.Button()
        Me.PanelButtons = New System.Windows.Forms.Panel()
        Me.BtnOk = New Elegant.Ui.Button()
        Me.PanelSpacer = New System.Windows.Forms.Panel()
        Me.BtnCancel = New Elegant.Ui.Button()
        Me.GroupPoints = New System.Windows.Forms.GroupBox()
        Me.GridPoints = New System.Windows.Forms.DataGridView()
        Me.ColumnElevation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnEfficiency = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PanelGridButtons = New System.Windows.Forms.Panel()
        Me.BtnInsertPoint = New Elegant.Ui.Button()
        Me.BtnDeletePoint = New Elegant.Ui.Button()
        Me.ErrorIndicator = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DialogImport = New System.Windows.Forms.OpenFileDialog()
        Me.ComboType = New System.Windows.Forms.ComboBox()
        Me.GroupDetails.SuspendLayout()
        Me.GroupLayers.SuspendLayout()
        Me.PanelButtons.SuspendLayout()
        Me.GroupPoints.SuspendLayout()
        CType(Me.GridPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelGridButtons.SuspendLayout()
        CType(Me.ErrorIndicator, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupDetails
        '
        Me.GroupDetails.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.GroupDetails.Controls.Add(Me.ComboType)
        Me.GroupDetails.Controls.Add(Me.LabelUnit)
        Me.GroupDetails.Controls.Add(Me.LabelEfficiency)
        Me.GroupDetails.Controls.Add(Me.TxtEfficiency)
        Me.GroupDetails.Controls.Add(Me.LabelDate)
        Me.GroupDetails.Controls.Add(Me.DateValue)
        Me.GroupDetails.Controls.Add(Me.LabelTopElevation)
        Me.GroupDetails.Controls.Add(Me.TxtOperator)
        Me.GroupDetails.Controls.Add(Me.LabelOperator)
        Me.GroupDetails.Controls.Add(Me.TxtCompany)
        Me.GroupDetails.Controls.Add(Me.LabelCompany)
        Me.GroupDetails.Controls.Add(Me.LabelTopElevationUnit)
        Me.GroupDetails.Controls.Add(Me.TxtTopElevation)
        Me.GroupDetails.Controls.Add(Me.TxtName)
        Me.GroupDetails.Controls.Add(Me.LabelName)
        Me.GroupDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupDetails.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.GroupDetails.Location = New System.Drawing.Point(309, 0)
        Me.GroupDetails.Name = "GroupDetails"
        Me.GroupDetails.Size = New System.Drawing.Size(833, 309)
        Me.GroupDetails.TabIndex = 78
        Me.GroupDetails.TabStop = False
        Me.GroupDetails.Text = "خصوصیات"
        '
        'LabelUnit
        '
        Me.LabelUnit.Location = New System.Drawing.Point(3145, 461)
        Me.LabelUnit.Name = "LabelUnit"
        Me.LabelUnit.Size = New System.Drawing.Size(42, 24)
        Me.LabelUnit.TabIndex = 42
        Me.LabelUnit.Text = "Neff:"
        '
        'LabelEfficiency
        '
        Me.LabelEfficiency.Location = New System.Drawing.Point(1597, 1088)
        Me.LabelEfficiency.Name = "LabelEfficiency"
        Me.LabelEfficiency.Size = New System.Drawing.Size(359, 28)
        Me.LabelEfficiency.TabIndex = 66
        Me.LabelEfficiency.Text = "انتخاب نوع کشتی:"
        Me.LabelEfficiency.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtEfficiency
        '
        Me.TxtEfficiency.BackColor = System.Drawing.SystemColors.Window
        Me.TxtEfficiency.Id = "txtNeff"
        Me.TxtEfficiency.Location = New System.Drawing.Point(3297, 786)
        Me.TxtEfficiency.Name = "TxtEfficiency"
        Me.TxtEfficiency.Size = New System.Drawing.Size(342, 67)
        Me.TxtEfficiency.TabIndex = 14
        Me.TxtEfficiency.Text = "0.6"
        Me.TxtEfficiency.TextEditorWidth = 293
        '
        'LabelDate
        '
        Me.LabelDate.Location = New System.Drawing.Point(873, 312)
        Me.LabelDate.Name = "LabelDate"
        Me.LabelDate.Size = New System.Drawing.Size(334, 28)
        Me.LabelDate.TabIndex = 28
        Me.LabelDate.Text = "Laboratory Date:"
        Me.LabelDate.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'DateValue
        '
        Me.DateValue.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.DateValue.Location = New System.Drawing.Point(1602, 312)
        Me.DateValue.Name = "DateValue"
        Me.DateValue.Size = New System.Drawing.Size(442, 42)
        Me.DateValue.TabIndex = 27
        '
        'LabelTopElevation
        '
        Me.LabelTopElevation.Location = New System.Drawing.Point(1602, 172)
        Me.LabelTopElevation.Name = "LabelTopElevation"
        Me.LabelTopElevation.Size = New System.Drawing.Size(334, 28)
        Me.LabelTopElevation.TabIndex = 26
        Me.LabelTopElevation.Text = "Laboratory Operator:"
        Me.LabelTopElevation.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtOperator
        '
        Me.TxtOperator.BackColor = System.Drawing.SystemColors.Window
        Me.TxtOperator.Id = "txtOperator"
        Me.TxtOperator.Location = New System.Drawing.Point(414, 37)
        Me.TxtOperator.Name = "TxtOperator"
        Me.TxtOperator.Size = New System.Drawing.Size(287, 67)
        Me.TxtOperator.TabIndex = 25
        Me.TxtOperator.Text = "نام جاری"
        Me.TxtOperator.TextEditorWidth = 415
        '
        'LabelOperator
        '
        Me.LabelOperator.Location = New System.Drawing.Point(23, 172)
        Me.LabelOperator.Name = "LabelOperator"
        Me.LabelOperator.Size = New System.Drawing.Size(334, 28)
        Me.LabelOperator.TabIndex = 24
        Me.LabelOperator.Text = "Sampling Company:"
        Me.LabelOperator.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtCompany
        '
        Me.TxtCompany.BackColor = System.Drawing.SystemColors.Window
        Me.TxtCompany.Id = "txtSamplingCompany"
        Me.TxtCompany.Location = New System.Drawing.Point(297, 37)
        Me.TxtCompany.Name = "TxtCompany"
        Me.TxtCompany.Size = New System.Drawing.Size(445, 67)
        Me.TxtCompany.TabIndex = 22
        Me.TxtCompany.Text = "شرکت"
        Me.TxtCompany.TextEditorWidth = 430
        '
        'LabelCompany
        '
        Me.LabelCompany.Location = New System.Drawing.Point(23, 67)
        Me.LabelCompany.Name = "LabelCompany"
        Me.LabelCompany.Size = New System.Drawing.Size(334, 28)
        Me.LabelCompany.TabIndex = 21
        Me.LabelCompany.Text = "نام بوشش"
        Me.LabelCompany.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelTopElevationUnit
        '
        Me.LabelTopElevationUnit.Location = New System.Drawing.Point(900, 332)
        Me.LabelTopElevationUnit.Name = "LabelTopElevationUnit"
        Me.LabelTopElevationUnit.Size = New System.Drawing.Size(42, 24)
        Me.LabelTopElevationUnit.TabIndex = 19
        Me.LabelTopElevationUnit.Text = "[m]"
        '
        'TxtTopElevation
        '
        Me.TxtTopElevation.BackColor = System.Drawing.SystemColors.Window
        Me.TxtTopElevation.Id = "txtZ"
        Me.TxtTopElevation.Location = New System.Drawing.Point(297, 64)
        Me.TxtTopElevation.Name = "TxtTopElevation"
        Me.TxtTopElevation.Size = New System.Drawing.Size(262, 67)
        Me.TxtTopElevation.TabIndex = 4
        Me.TxtTopElevation.Text = "15"
        Me.TxtTopElevation.TextEditorWidth = 258
        '
        'TxtName
        '
        Me.TxtName.BackColor = System.Drawing.SystemColors.Window
        Me.TxtName.Id = "txtName"
        Me.TxtName.Location = New System.Drawing.Point(297, 27)
        Me.TxtName.Name = "TxtName"
        Me.TxtName.Size = New System.Drawing.Size(2138, 67)
        Me.TxtName.TabIndex = 1
        Me.TxtName.TextEditorWidth = 834
        '
        'LabelName
        '
        Me.LabelName.Location = New System.Drawing.Point(260, 27)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(77, 24)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "نام لایه:"
        Me.LabelName.TextAlignment = System.Drawing.ContentAlignment.TopRight
        '
        'GroupLayers
        '
        Me.GroupLayers.Controls.Add(Me.ListLayers)
        Me.GroupLayers.Controls.Add(Me.BtnAddLayer)
        Me.GroupLayers.Controls.Add(Me.BtnRemoveLayer)
        Me.GroupLayers.Controls.Add(Me.BtnImport)
        Me.GroupLayers.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupLayers.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.GroupLayers.Location = New System.Drawing.Point(0, 0)
        Me.GroupLayers.Name = "GroupLayers"
        Me.GroupLayers.Size = New System.Drawing.Size(309, 3297)
        Me.GroupLayers.TabIndex = 77
        Me.GroupLayers.TabStop = False
        Me.GroupLayers.Text = "مراکز حفاری"
        '
        'ListLayers
        '
        Me.ListLayers.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.ListLayers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListLayers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListLayers.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.ListLayers.Location = New System.Drawing.Point(3, 27)
        Me.ListLayers.Name = "ListLayers"
        Me.ListLayers.Size = New System.Drawing.Size(35, 831)
        Me.ListLayers.TabIndex = 21
        '
        'BtnAddLayer
        '
        Me.BtnAddLayer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnAddLayer.Id = "rbtnRemove"
        Me.BtnAddLayer.Location = New System.Drawing.Point(3, 1559)
        Me.BtnAddLayer.Name = "BtnAddLayer"
        Me.BtnAddLayer.Size = New System.Drawing.Size(35, 80)
        Me.BtnAddLayer.TabIndex = 22
        Me.BtnAddLayer.Text = "-"
        '
        'BtnRemoveLayer
        '
        Me.BtnRemoveLayer.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnRemoveLayer.Id = "rbtnDelBoring"
        Me.BtnRemoveLayer.Location = New System.Drawing.Point(3, 2114)
        Me.BtnRemoveLayer.Name = "BtnRemoveLayer"
        Me.BtnRemoveLayer.Size = New System.Drawing.Size(35, 80)
        Me.BtnRemoveLayer.TabIndex = 23
        Me.BtnRemoveLayer.Text = "X"
        Me.BtnRemoveLayer.WordWrap = True
        '
        'BtnImport
        '
        Me.BtnImport.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnImport.Id = "rbtnImport"
        Me.BtnImport.Location = New System.Drawing.Point(3, 414)
        Me.BtnImport.Name = "BtnImport"
        Me.BtnImport.Size = New System.Drawing.Size(35, 80)
        Me.BtnImport.TabIndex = 24
        Me.BtnImport.Text = "+"
        Me.BtnImport.WordWrap = True
        '
        'PanelButtons
        '
        Me.PanelButtons.Controls.Add(Me.BtnOk)
        Me.PanelButtons.Controls.Add(Me.PanelSpacer)
        Me.PanelButtons.Controls.Add(Me.BtnCancel)
        Me.PanelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelButtons.Location = New System.Drawing.Point(0, 3297)
        Me.PanelButtons.Name = "PanelButtons"
        Me.PanelButtons.Size = New System.Drawing.Size(1362, 72)
        Me.PanelButtons.TabIndex = 79
        '
        'BtnOk
        '
        Me.BtnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnOk.Id = "rbtnOK"
        Me.BtnOk.Location = New System.Drawing.Point(3292, 0)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(379, 72)
        Me.BtnOk.TabIndex = 43
        Me.BtnOk.Text = "ثبت"
        Me.BtnOk.WordWrap = True
        '
        'PanelSpacer
        '
        Me.PanelSpacer.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelSpacer.Location = New System.Drawing.Point(1581, 0)
        Me.PanelSpacer.Name = "PanelSpacer"
        Me.PanelSpacer.Size = New System.Drawing.Size(14, 72)
        Me.PanelSpacer.TabIndex = 78
        '
        'BtnCancel
        '
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnCancel.Id = "rbtnCancel"
        Me.BtnCancel.Location = New System.Drawing.Point(4952, 0)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(379, 72)
        Me.BtnCancel.TabIndex = 77
        Me.BtnCancel.Text = "انصراف"
        Me.BtnCancel.WordWrap = True
        '
        'GroupPoints
        '
        Me.GroupPoints.Controls.Add(Me.GridPoints)
        Me.GroupPoints.Controls.Add(Me.PanelGridButtons)
        Me.GroupPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupPoints.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer), CType(CType(67, Byte), Integer))
        Me.GroupPoints.Location = New System.Drawing.Point(309, 309)
        Me.GroupPoints.Name = "GroupPoints"
        Me.GroupPoints.Size = New System.Drawing.Size(833, 1555)
        Me.GroupPoints.TabIndex = 80
        Me.GroupPoints.TabStop = False
        Me.GroupPoints.Text = "جدول"
        '
        'GridPoints
        '
        Me.GridPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridPoints.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnElevation, Me.ColumnEfficiency})
        Me.GridPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPoints.Location = New System.Drawing.Point(3, 27)
        Me.GridPoints.Name = "GridPoints"
        Me.GridPoints.Size = New System.Drawing.Size(2137, 1534)
        Me.GridPoints.TabIndex = 42
        '
        'ColumnElevation
        '
        Me.ColumnElevation.HeaderText = "Elev [m]"
        Me.ColumnElevation.Name = "DCP_Z"
        Me.ColumnElevation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnElevation.Width = 295
        '
        'ColumnEfficiency
        '
        Me.ColumnEfficiency.HeaderText = "Blows"
        Me.ColumnEfficiency.Name = "DCP_OL"
        Me.ColumnEfficiency.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColumnEfficiency.Width = 54
        '
        'PanelGridButtons
        '
        Me.PanelGridButtons.Controls.Add(Me.BtnInsertPoint)
        Me.PanelGridButtons.Controls.Add(Me.BtnDeletePoint)
        Me.PanelGridButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelGridButtons.Location = New System.Drawing.Point(3, 467)
        Me.PanelGridButtons.Name = "PanelGridButtons"
        Me.PanelGridButtons.Size = New System.Drawing.Size(2137, 259)
        Me.PanelGridButtons.TabIndex = 67
        '
        'BtnInsertPoint
        '
        Me.BtnInsertPoint.Id = "rbtnInsert"
        Me.BtnInsertPoint.Location = New System.Drawing.Point(19, 4)
        Me.BtnInsertPoint.Name = "BtnInsertPoint"
        Me.BtnInsertPoint.Size = New System.Drawing.Size(892, 80)
        Me.BtnInsertPoint.TabIndex = 28
        Me.BtnInsertPoint.Text = "درج"
        Me.BtnInsertPoint.WordWrap = True
        '
        'BtnDeletePoint
        '
        Me.BtnDeletePoint.Id = "rbtnDelLayer"
        Me.BtnDeletePoint.Location = New System.Drawing.Point(371, 4)
        Me.BtnDeletePoint.Name = "BtnDeletePoint"
        Me.BtnDeletePoint.Size = New System.Drawing.Size(892, 80)
        Me.BtnDeletePoint.TabIndex = 66
        Me.BtnDeletePoint.Text = "حذف"
        Me.BtnDeletePoint.WordWrap = True
        '
        'ErrorIndicator
        '
        Me.ErrorIndicator.ContainerControl = Me
        '
        'DialogImport
        '
        Me.DialogImport.FileName = "OpenFileDialog1"
        '
        'ComboType
        '
        Me.ComboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboType.FormattingEnabled = True
        Me.ComboType.Items.AddRange(New Object() {"Denison", "Shelby"})
        Me.ComboType.Location = New System.Drawing.Point(458, 362)
        Me.ComboType.Name = "ComboType"
        Me.ComboType.Size = New System.Drawing.Size(299, 67)
        Me.ComboType.TabIndex = 67
        '
        'FRM_DCP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(239, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1362, 812)
        Me.Controls.Add(Me.GroupPoints)
        Me.Controls.Add(Me.GroupDetails)
        Me.Controls.Add(Me.GroupLayers)
        Me.Controls.Add(Me.PanelButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.Name = "FRM_DCP"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "آزمایشگاه"
        Me.GroupDetails.ResumeLayout(False)
        Me.GroupDetails.PerformLayout()
        Me.GroupLayers.ResumeLayout(False)
        Me.PanelButtons.ResumeLayout(False)
        Me.GroupPoints.ResumeLayout(False)
        CType(Me.GridPoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelGridButtons.ResumeLayout(False)
        CType(Me.ErrorIndicator, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupDetails As System.Windows.Forms.GroupBox
    Friend WithEvents LabelUnit As Elegant.Ui.Label
    Friend WithEvents LabelEfficiency As Elegant.Ui.Label
    Friend WithEvents TxtEfficiency As Elegant.Ui.TextBox
    Friend WithEvents LabelDate As Elegant.Ui.Label
    Friend WithEvents DateValue As System.Windows.Forms.DateTimePicker
    Friend WithEvents LabelTopElevation As Elegant.Ui.Label
    Friend WithEvents TxtOperator As Elegant.Ui.TextBox
    Friend WithEvents LabelOperator As Elegant.Ui.Label
    Friend WithEvents TxtCompany As Elegant.Ui.TextBox
    Friend WithEvents LabelCompany As Elegant.Ui.Label
    Friend WithEvents LabelTopElevationUnit As Elegant.Ui.Label
    Friend WithEvents TxtTopElevation As Elegant.Ui.TextBox
    Friend WithEvents TxtName As Elegant.Ui.TextBox
    Friend WithEvents LabelName As Elegant.Ui.Label
    Friend WithEvents GroupLayers As System.Windows.Forms.GroupBox
    Friend WithEvents ListLayers As System.Windows.Forms.ListBox
    Friend WithEvents BtnAddLayer As Elegant.Ui.Button
    Friend WithEvents BtnRemoveLayer As Elegant.Ui.Button
    Friend WithEvents BtnImport As Elegant.Ui.Button
    Friend WithEvents PanelButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnOk As Elegant.Ui.Button
    Friend WithEvents PanelSpacer As System.Windows.Forms.Panel
    Friend WithEvents BtnCancel As Elegant.Ui.Button
    Friend WithEvents GroupPoints As System.Windows.Forms.GroupBox
    Friend WithEvents GridPoints As System.Windows.Forms.DataGridView
    Friend WithEvents ColumnElevation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnEfficiency As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PanelGridButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnInsertPoint As Elegant.Ui.Button
    Friend WithEvents BtnDeletePoint As Elegant.Ui.Button
    Friend WithEvents ErrorIndicator As System.Windows.Forms.ErrorProvider
    Friend WithEvents DialogImport As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ComboType As System.Windows.Forms.ComboBox
End Class
