<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FRM_LoadTest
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
        components = New System.ComponentModel.Container()
        PanelButtons = New System.Windows.Forms.Panel()
        BtnOk = New Elegant.Ui.Button()
        PanelSeparator = New System.Windows.Forms.Panel()
        BtnCancel = New Elegant.Ui.Button()
        PanelActions = New System.Windows.Forms.Panel()
        BtnReverseP = New Elegant.Ui.Button()
        BtnReverseY = New Elegant.Ui.Button()
        BtnMoveTo0 = New Elegant.Ui.Button()
        BtnDeleteAll = New Elegant.Ui.Button()
        BtnDeleteLayer = New Elegant.Ui.Button()
        BtnInsert = New Elegant.Ui.Button()
        GroupBoxLoadTests = New System.Windows.Forms.GroupBox()
        ListLoadTests = New System.Windows.Forms.ListBox()
        BtnAdd = New Elegant.Ui.Button()
        BtnDelete = New Elegant.Ui.Button()
        BtnImport = New Elegant.Ui.Button()
        GroupBoxDetails = New System.Windows.Forms.GroupBox()
        CheckTension = New System.Windows.Forms.CheckBox()
        LabelTestType = New Elegant.Ui.Label()
        ComboTestType = New System.Windows.Forms.ComboBox()
        LabelDate = New Elegant.Ui.Label()
        PickerDate = New System.Windows.Forms.DateTimePicker()
        LabelOperator = New Elegant.Ui.Label()
        TextOperator = New Elegant.Ui.TextBox()
        LabelCompany = New Elegant.Ui.Label()
        TextCompany = New Elegant.Ui.TextBox()
        TextName = New Elegant.Ui.TextBox()
        LabelName = New Elegant.Ui.Label()
        GroupBoxPoints = New System.Windows.Forms.GroupBox()
        GridPoints = New System.Windows.Forms.DataGridView()
        ColumnP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        ColumnY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        ErrorValidation = New System.Windows.Forms.ErrorProvider(components)
        DialogOpenFile = New System.Windows.Forms.OpenFileDialog()
        BtnRemoveDuplicates = New Elegant.Ui.Button()
        PanelButtons.SuspendLayout()
        PanelActions.SuspendLayout()
        GroupBoxLoadTests.SuspendLayout()
        GroupBoxDetails.SuspendLayout()
        GroupBoxPoints.SuspendLayout()
        CType(GridPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(ErrorValidation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelButtons
        '
        PanelButtons.Controls.Add(BtnOk)
        PanelButtons.Controls.Add(PanelSeparator)
        PanelButtons.Controls.Add(BtnCancel)
        PanelButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        PanelButtons.Location = New System.Drawing.Point(0, 2249)
        PanelButtons.Name = "PanelButtons"
        PanelButtons.Size = New System.Drawing.Size(3148, 72)
        PanelButtons.TabIndex = 79
        '
        'BtnOk
        '
        BtnOk.Dock = System.Windows.Forms.DockStyle.Right
        BtnOk.Id = "6E5F4B0148A2D03797C25E8D"
        BtnOk.Location = New System.Drawing.Point(3135, 0)
        BtnOk.Name = "BtnOk"
        BtnOk.Size = New System.Drawing.Size(379, 72)
        BtnOk.TabIndex = 43
        BtnOk.Text = "OK"
        BtnOk.WordWrap = True
        '
        'PanelSeparator
        '
        PanelSeparator.Dock = System.Windows.Forms.DockStyle.Right
        PanelSeparator.Location = New System.Drawing.Point(1588, 0)
        PanelSeparator.Name = "PanelSeparator"
        PanelSeparator.Size = New System.Drawing.Size(14, 72)
        PanelSeparator.TabIndex = 78
        '
        'BtnCancel
        '
        BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        BtnCancel.Id = "8EB0CB774F3018D1AFDB6385"
        BtnCancel.Location = New System.Drawing.Point(2643, 0)
        BtnCancel.Name = "BtnCancel"
        BtnCancel.Size = New System.Drawing.Size(379, 72)
        BtnCancel.TabIndex = 77
        BtnCancel.Text = "Cancel"
        BtnCancel.WordWrap = True
        '
        'PanelActions
        '
        PanelActions.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(192, Byte), Integer))
        PanelActions.Controls.Add(BtnRemoveDuplicates)
        PanelActions.Controls.Add(BtnReverseP)
        PanelActions.Controls.Add(BtnReverseY)
        PanelActions.Controls.Add(BtnMoveTo0)
        PanelActions.Controls.Add(BtnDeleteAll)
        PanelActions.Controls.Add(BtnDeleteLayer)
        PanelActions.Controls.Add(BtnInsert)
        PanelActions.Dock = System.Windows.Forms.DockStyle.Bottom
        PanelActions.Location = New System.Drawing.Point(309, 1378)
        PanelActions.Name = "PanelActions"
        PanelActions.Size = New System.Drawing.Size(3515, 44)
        PanelActions.TabIndex = 77
        '
        'BtnReverseP
        '
        BtnReverseP.Dock = System.Windows.Forms.DockStyle.Left
        BtnReverseP.Id = "2E8B1F020A4223400E47FB0B"
        BtnReverseP.Location = New System.Drawing.Point(2109, 0)
        BtnReverseP.Name = "BtnReverseP"
        BtnReverseP.Size = New System.Drawing.Size(350, 44)
        BtnReverseP.TabIndex = 69
        BtnReverseP.Text = "Reverse P"
        BtnReverseP.WordWrap = True
        '
        'BtnReverseY
        '
        BtnReverseY.Dock = System.Windows.Forms.DockStyle.Left
        BtnReverseY.Id = "1F2ECA22C85C0EC10757FC77"
        BtnReverseY.Location = New System.Drawing.Point(1540, 0)
        BtnReverseY.Name = "BtnReverseY"
        BtnReverseY.Size = New System.Drawing.Size(350, 44)
        BtnReverseY.TabIndex = 68
        BtnReverseY.Text = "Reverse E"
        BtnReverseY.WordWrap = True
        '
        'BtnMoveTo0
        '
        BtnMoveTo0.Dock = System.Windows.Forms.DockStyle.Left
        BtnMoveTo0.Id = "11AD92439CC27E5D4949ADE9"
        BtnMoveTo0.Location = New System.Drawing.Point(1360, 0)
        BtnMoveTo0.Name = "BtnMoveTo0"
        BtnMoveTo0.Size = New System.Drawing.Size(350, 44)
        BtnMoveTo0.TabIndex = 67
        BtnMoveTo0.Text = "Shift to 0"
        BtnMoveTo0.WordWrap = True
        '
        'BtnDeleteAll
        '
        BtnDeleteAll.Dock = System.Windows.Forms.DockStyle.Left
        BtnDeleteAll.Id = "2CAC2CCCE716BBC67CF26AE3"
        BtnDeleteAll.Location = New System.Drawing.Point(309, 0)
        BtnDeleteAll.Name = "BtnDeleteAll"
        BtnDeleteAll.Size = New System.Drawing.Size(363, 44)
        BtnDeleteAll.TabIndex = 42
        BtnDeleteAll.Text = "Delete all"
        BtnDeleteAll.WordWrap = True
        '
        'BtnDeleteLayer
        '
        BtnDeleteLayer.Dock = System.Windows.Forms.DockStyle.Left
        BtnDeleteLayer.Id = "6418BA59CA03808D66EEFC5C"
        BtnDeleteLayer.Location = New System.Drawing.Point(301, 0)
        BtnDeleteLayer.Name = "BtnDeleteLayer"
        BtnDeleteLayer.Size = New System.Drawing.Size(288, 44)
        BtnDeleteLayer.TabIndex = 66
        BtnDeleteLayer.Text = "Delete"
        BtnDeleteLayer.WordWrap = True
        '
        'BtnInsert
        '
        BtnInsert.Dock = System.Windows.Forms.DockStyle.Left
        BtnInsert.Id = "08D5B8B56BCC4E453CDDD0F4"
        BtnInsert.Location = New System.Drawing.Point(0, 0)
        BtnInsert.Name = "BtnInsert"
        BtnInsert.Size = New System.Drawing.Size(301, 44)
        BtnInsert.TabIndex = 28
        BtnInsert.Text = "Import from file"
        BtnInsert.WordWrap = True
        '
        'GroupBoxLoadTests
        '
        GroupBoxLoadTests.Controls.Add(ListLoadTests)
        GroupBoxLoadTests.Controls.Add(BtnAdd)
        GroupBoxLoadTests.Controls.Add(BtnDelete)
        GroupBoxLoadTests.Controls.Add(BtnImport)
        GroupBoxLoadTests.Dock = System.Windows.Forms.DockStyle.Left
        GroupBoxLoadTests.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(164, Byte), Integer))
        GroupBoxLoadTests.Location = New System.Drawing.Point(0, 0)
        GroupBoxLoadTests.Name = "GroupBoxLoadTests"
        GroupBoxLoadTests.Size = New System.Drawing.Size(309, 2249)
        GroupBoxLoadTests.TabIndex = 78
        GroupBoxLoadTests.TabStop = False
        GroupBoxLoadTests.Text = "Boring LOGs"
        '
        'ListLoadTests
        '
        ListLoadTests.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(73, Byte), Integer))
        ListLoadTests.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        ListLoadTests.Dock = System.Windows.Forms.DockStyle.Fill
        ListLoadTests.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(164, Byte), Integer))
        ListLoadTests.Location = New System.Drawing.Point(3, 27)
        ListLoadTests.Name = "ListLoadTests"
        ListLoadTests.Size = New System.Drawing.Size(35, 414)
        ListLoadTests.TabIndex = 21
        '
        'BtnAdd
        '
        BtnAdd.Dock = System.Windows.Forms.DockStyle.Bottom
        BtnAdd.Id = "039E3C51CED792D2E449F77E"
        BtnAdd.Location = New System.Drawing.Point(3, 2158)
        BtnAdd.Name = "BtnAdd"
        BtnAdd.Size = New System.Drawing.Size(35, 80)
        BtnAdd.TabIndex = 22
        BtnAdd.Text = "+"
        '
        'BtnDelete
        '
        BtnDelete.Dock = System.Windows.Forms.DockStyle.Bottom
        BtnDelete.Id = "1B244E4A3F583A0D2BAC34C9"
        BtnDelete.Location = New System.Drawing.Point(3, 3143)
        BtnDelete.Name = "BtnDelete"
        BtnDelete.Size = New System.Drawing.Size(35, 80)
        BtnDelete.TabIndex = 23
        BtnDelete.Text = "-"
        BtnDelete.WordWrap = True
        '
        'BtnImport
        '
        BtnImport.Dock = System.Windows.Forms.DockStyle.Bottom
        BtnImport.Id = "36B797047896088565D5938B"
        BtnImport.Location = New System.Drawing.Point(3, 2083)
        BtnImport.Name = "BtnImport"
        BtnImport.Size = New System.Drawing.Size(35, 80)
        BtnImport.TabIndex = 24
        BtnImport.Text = "files"
        BtnImport.WordWrap = True
        '
        'GroupBoxDetails
        '
        GroupBoxDetails.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(192, Byte), Integer))
        GroupBoxDetails.Controls.Add(CheckTension)
        GroupBoxDetails.Controls.Add(LabelTestType)
        GroupBoxDetails.Controls.Add(ComboTestType)
        GroupBoxDetails.Controls.Add(LabelDate)
        GroupBoxDetails.Controls.Add(PickerDate)
        GroupBoxDetails.Controls.Add(LabelOperator)
        GroupBoxDetails.Controls.Add(TextOperator)
        GroupBoxDetails.Controls.Add(LabelCompany)
        GroupBoxDetails.Controls.Add(TextCompany)
        GroupBoxDetails.Controls.Add(TextName)
        GroupBoxDetails.Controls.Add(LabelName)
        GroupBoxDetails.Dock = System.Windows.Forms.DockStyle.Top
        GroupBoxDetails.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(164, Byte), Integer))
        GroupBoxDetails.Location = New System.Drawing.Point(309, 0)
        GroupBoxDetails.Name = "GroupBoxDetails"
        GroupBoxDetails.Size = New System.Drawing.Size(3515, 289)
        GroupBoxDetails.TabIndex = 80
        GroupBoxDetails.TabStop = False
        GroupBoxDetails.Text = "Boring Log properties"
        '
        'CheckTension
        '
        CheckTension.AutoSize = True
        CheckTension.Location = New System.Drawing.Point(458, 448)
        CheckTension.Name = "CheckTension"
        CheckTension.Size = New System.Drawing.Size(360, 28)
        CheckTension.TabIndex = 42
        CheckTension.Text = "is Tension test"
        CheckTension.UseVisualStyleBackColor = True
        '
        'LabelTestType
        '
        LabelTestType.Location = New System.Drawing.Point(23, 292)
        LabelTestType.Name = "LabelTestType"
        LabelTestType.Size = New System.Drawing.Size(334, 28)
        LabelTestType.TabIndex = 66
        LabelTestType.Text = "Load Test Type"
        LabelTestType.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'ComboTestType
        '
        ComboTestType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        ComboTestType.FormattingEnabled = True
        ComboTestType.Items.AddRange(New Object() {"not defined", "SPT", "FPT", "Pressuremeter"})
        ComboTestType.Location = New System.Drawing.Point(297, 334)
        ComboTestType.Name = "ComboTestType"
        ComboTestType.Size = New System.Drawing.Size(1520, 67)
        ComboTestType.TabIndex = 14
        '
        'LabelDate
        '
        LabelDate.Location = New System.Drawing.Point(73, 312)
        LabelDate.Name = "LabelDate"
        LabelDate.Size = New System.Drawing.Size(334, 28)
        LabelDate.TabIndex = 28
        LabelDate.Text = "Date"
        LabelDate.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'PickerDate
        '
        PickerDate.Format = System.Windows.Forms.DateTimePickerFormat.Short
        PickerDate.Location = New System.Drawing.Point(1602, 312)
        PickerDate.Name = "PickerDate"
        PickerDate.Size = New System.Drawing.Size(442, 42)
        PickerDate.TabIndex = 27
        '
        'LabelOperator
        '
        LabelOperator.Location = New System.Drawing.Point(1602, 172)
        LabelOperator.Name = "LabelOperator"
        LabelOperator.Size = New System.Drawing.Size(334, 28)
        LabelOperator.TabIndex = 26
        LabelOperator.Text = "Operator"
        LabelOperator.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextOperator
        '
        TextOperator.BackColor = System.Drawing.SystemColors.Window
        TextOperator.Id = "32BC9AFD"
        TextOperator.Location = New System.Drawing.Point(414, 37)
        TextOperator.Name = "TextOperator"
        TextOperator.Size = New System.Drawing.Size(287, 67)
        TextOperator.TabIndex = 25
        TextOperator.Text = "Stress Point"
        TextOperator.TextEditorWidth = 415
        '
        'LabelCompany
        '
        LabelCompany.Location = New System.Drawing.Point(23, 172)
        LabelCompany.Name = "LabelCompany"
        LabelCompany.Size = New System.Drawing.Size(334, 28)
        LabelCompany.TabIndex = 24
        LabelCompany.Text = "Company"
        LabelCompany.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'TextCompany
        '
        TextCompany.BackColor = System.Drawing.SystemColors.Window
        TextCompany.Id = "7189F411"
        TextCompany.Location = New System.Drawing.Point(297, 37)
        TextCompany.Name = "TextCompany"
        TextCompany.Size = New System.Drawing.Size(445, 67)
        TextCompany.TabIndex = 22
        TextCompany.Text = "Stress Point"
        TextCompany.TextEditorWidth = 430
        '
        'TextName
        '
        TextName.BackColor = System.Drawing.SystemColors.Window
        TextName.Id = "320AD294"
        TextName.Location = New System.Drawing.Point(297, 27)
        TextName.Name = "TextName"
        TextName.Size = New System.Drawing.Size(2138, 67)
        TextName.TabIndex = 1
        TextName.TextEditorWidth = 834
        '
        'LabelName
        '
        LabelName.Location = New System.Drawing.Point(260, 27)
        LabelName.Name = "LabelName"
        LabelName.Size = New System.Drawing.Size(77, 24)
        LabelName.TabIndex = 0
        LabelName.Text = "Name"
        LabelName.TextAlignment = System.Drawing.ContentAlignment.TopRight
        '
        'GroupBoxPoints
        '
        GroupBoxPoints.Controls.Add(GridPoints)
        GroupBoxPoints.Dock = System.Windows.Forms.DockStyle.Fill
        GroupBoxPoints.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(164, Byte), Integer))
        GroupBoxPoints.Location = New System.Drawing.Point(309, 289)
        GroupBoxPoints.Name = "GroupBoxPoints"
        GroupBoxPoints.Size = New System.Drawing.Size(3515, 2090)
        GroupBoxPoints.TabIndex = 81
        GroupBoxPoints.TabStop = False
        GroupBoxPoints.Text = "Data (P;y)"
        '
        'GridPoints
        '
        GridPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        GridPoints.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {ColumnP, ColumnY})
        GridPoints.Dock = System.Windows.Forms.DockStyle.Fill
        GridPoints.Location = New System.Drawing.Point(3, 27)
        GridPoints.Name = "GridPoints"
        GridPoints.Size = New System.Drawing.Size(815, 1080)
        GridPoints.TabIndex = 42
        '
        'ColumnP
        '
        ColumnP.HeaderText = "Depth"
        ColumnP.Name = "ColumnP"
        ColumnP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        ColumnP.Width = 295
        '
        'ColumnY
        '
        ColumnY.HeaderText = "Value"
        ColumnY.Name = "ColumnY"
        ColumnY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ErrorValidation
        '
        ErrorValidation.ContainerControl = Me
        '
        'DialogOpenFile
        '
        DialogOpenFile.FileName = "OpenFileDialog1"
        '
        'BtnRemoveDuplicates
        '
        BtnRemoveDuplicates.Dock = System.Windows.Forms.DockStyle.Left
        BtnRemoveDuplicates.Id = "37F07CC96CC0B07212D888B7"
        BtnRemoveDuplicates.Location = New System.Drawing.Point(2084, 0)
        BtnRemoveDuplicates.Name = "BtnRemoveDuplicates"
        BtnRemoveDuplicates.Size = New System.Drawing.Size(34, 44)
        BtnRemoveDuplicates.TabIndex = 70
        BtnRemoveDuplicates.Text = "Consecutive"
        BtnRemoveDuplicates.WordWrap = True
        '
        'FRM_LoadTest
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(191, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(3148, 409)
        Me.Controls.Add(GroupBoxPoints)
        Me.Controls.Add(GroupBoxDetails)
        Me.Controls.Add(PanelActions)
        Me.Controls.Add(GroupBoxLoadTests)
        Me.Controls.Add(PanelButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.Name = "FRM_LoadTest"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Load tests"
        PanelButtons.ResumeLayout(False)
        PanelActions.ResumeLayout(False)
        GroupBoxLoadTests.ResumeLayout(False)
        GroupBoxDetails.ResumeLayout(False)
        GroupBoxDetails.PerformLayout()
        GroupBoxPoints.ResumeLayout(False)
        CType(GridPoints, System.ComponentModel.ISupportInitialize).EndInit()
        CType(ErrorValidation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PanelButtons As Panel
    Friend WithEvents BtnOk As Elegant.Ui.Button
    Friend WithEvents PanelSeparator As Panel
    Friend WithEvents BtnCancel As Elegant.Ui.Button
    Friend WithEvents PanelActions As Panel
    Friend WithEvents BtnInsert As Elegant.Ui.Button
    Friend WithEvents BtnDeleteLayer As Elegant.Ui.Button
    Friend WithEvents GroupBoxLoadTests As GroupBox
    Friend WithEvents ListLoadTests As ListBox
    Friend WithEvents BtnAdd As Elegant.Ui.Button
    Friend WithEvents BtnDelete As Elegant.Ui.Button
    Friend WithEvents BtnImport As Elegant.Ui.Button
    Friend WithEvents GroupBoxDetails As GroupBox
    Friend WithEvents LabelDate As Elegant.Ui.Label
    Friend WithEvents PickerDate As DateTimePicker
    Friend WithEvents LabelOperator As Elegant.Ui.Label
    Friend WithEvents TextOperator As Elegant.Ui.TextBox
    Friend WithEvents LabelCompany As Elegant.Ui.Label
    Friend WithEvents TextCompany As Elegant.Ui.TextBox
    Friend WithEvents TextName As Elegant.Ui.TextBox
    Friend WithEvents LabelName As Elegant.Ui.Label
    Friend WithEvents GroupBoxPoints As GroupBox
    Friend WithEvents GridPoints As DataGridView
    Friend WithEvents ColumnP As DataGridViewTextBoxColumn
    Friend WithEvents ColumnY As DataGridViewTextBoxColumn
    Friend WithEvents ErrorValidation As ErrorProvider
    Friend WithEvents DialogOpenFile As OpenFileDialog
    Friend WithEvents BtnDeleteAll As Elegant.Ui.Button
    Friend WithEvents BtnMoveTo0 As Elegant.Ui.Button
    Friend WithEvents BtnReverseP As Elegant.Ui.Button
    Friend WithEvents BtnReverseY As Elegant.Ui.Button
    Friend WithEvents LabelTestType As Elegant.Ui.Label
    Friend WithEvents ComboTestType As ComboBox
    Friend WithEvents CheckTension As CheckBox
    Friend WithEvents BtnRemoveDuplicates As Elegant.Ui.Button
End Class
