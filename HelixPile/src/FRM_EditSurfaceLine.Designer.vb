<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EditSurfaceLine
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
        Me.components = New System.ComponentModel.Container
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner
        Me.PointsGroup = New System.Windows.Forms.GroupBox
        Me.PointsGrid = New System.Windows.Forms.DataGridView
        Me.PointXColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.PointYColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.InsertButton = New Elegant.Ui.Button
        Me.BottomPanel = New Elegant.Ui.Panel
        Me.OkButton = New Elegant.Ui.Button
        Me.ButtonSpacerPanel = New Elegant.Ui.Panel
        Me.CancelButton = New Elegant.Ui.Button
        Me.StageGroup = New System.Windows.Forms.GroupBox
        Me.FirstValueBox = New System.Windows.Forms.TextBox
        Me.FirstOptionRadio = New System.Windows.Forms.RadioButton
        Me.SecondOptionRadio = New System.Windows.Forms.RadioButton
        Me.SecondValueBox = New System.Windows.Forms.TextBox
        Me.ThirdOptionRadio = New System.Windows.Forms.RadioButton
        Me.OcrGroup = New System.Windows.Forms.GroupBox
        Me.ItemComboBox = New System.Windows.Forms.ComboBox
        Me.ItemLabel = New System.Windows.Forms.Label
        Me.ParametersGroup = New System.Windows.Forms.GroupBox
        Me.ParametersGrid = New System.Windows.Forms.DataGridView
        Me.ParamColumnOne = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ParamColumnTwo = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ParamColumnThree = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.MoveGroup = New System.Windows.Forms.GroupBox
        Me.MoveDownValueBox = New Elegant.Ui.TextBox
        Me.MoveDownButton = New Elegant.Ui.Button
        Me.MoveUpValueBox = New Elegant.Ui.TextBox
        Me.MoveUpButton = New Elegant.Ui.Button
        Me.OcrTextBox = New Elegant.Ui.TextBox
        Me.OcrLabel = New System.Windows.Forms.Label
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PointsGroup.SuspendLayout()
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.BottomPanel.SuspendLayout()
        Me.StageGroup.SuspendLayout()
        Me.OcrGroup.SuspendLayout()
        Me.ParametersGroup.SuspendLayout()
        CType(Me.ParametersGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MoveGroup.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'PointsGroup
        '
        Me.PointsGroup.Controls.Add(Me.PointsGrid)
        Me.PointsGroup.Controls.Add(Me.InsertButton)
        Me.PointsGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.PointsGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.PointsGroup.Location = New System.Drawing.Point(0, 0)
        Me.PointsGroup.Name = StringResources.Decode("", 61277)
        Me.PointsGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(811), NumericConstants.GetInt(1601))
        Me.PointsGroup.TabIndex = 1
        Me.PointsGroup.TabStop = False
        Me.PointsGroup.Text = StringResources.Decode("", 60046)
        '
        'PointsGrid
        '
        Me.PointsGrid.BackgroundColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.PointsGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PointsGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.PointXColumn, Me.PointYColumn})
        Me.PointsGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PointsGrid.Location = New System.Drawing.Point(3, NumericConstants.GetInt(27))
        Me.PointsGrid.Name = StringResources.Decode("", 58014)
        Me.PointsGrid.RowHeadersWidth = NumericConstants.GetInt(290)
        Me.PointsGrid.Size = New System.Drawing.Size(NumericConstants.GetInt(453), NumericConstants.GetInt(1377))
        Me.PointsGrid.TabIndex = 0
        '
        'PointXColumn
        '
        Me.PointXColumn.HeaderText = StringResources.Decode("", 57452)
        Me.PointXColumn.MinimumWidth = NumericConstants.GetInt(76)
        Me.PointXColumn.Name = StringResources.Decode("", 59687)
        Me.PointXColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PointXColumn.Width = NumericConstants.GetInt(290)
        '
        'PointYColumn
        '
        Me.PointYColumn.HeaderText = StringResources.Decode("", 62627)
        Me.PointYColumn.MinimumWidth = NumericConstants.GetInt(76)
        Me.PointYColumn.Name = StringResources.Decode("", 63011)
        Me.PointYColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.PointYColumn.Width = NumericConstants.GetInt(290)
        '
        'InsertButton
        '
        Me.InsertButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.InsertButton.Id = StringResources.Decode("", 62313)
        Me.InsertButton.Location = New System.Drawing.Point(3, NumericConstants.GetInt(872))
        Me.InsertButton.Name = StringResources.Decode("", 58214)
        Me.InsertButton.Size = New System.Drawing.Size(NumericConstants.GetInt(453), NumericConstants.GetInt(69))
        Me.InsertButton.TabIndex = 2
        Me.InsertButton.Text = StringResources.Decode("", 58103)
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.OkButton)
        Me.BottomPanel.Controls.Add(Me.ButtonSpacerPanel)
        Me.BottomPanel.Controls.Add(Me.CancelButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Id = StringResources.Decode("", 62092)
        Me.BottomPanel.Location = New System.Drawing.Point(0, NumericConstants.GetInt(2138))
        Me.BottomPanel.Name = StringResources.Decode("", 61843)
        Me.BottomPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(2254), NumericConstants.GetInt(68))
        Me.BottomPanel.TabIndex = 2
        Me.BottomPanel.Text = StringResources.Decode("", 61843)
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = StringResources.Decode("", 57710)
        Me.OkButton.Location = New System.Drawing.Point(NumericConstants.GetInt(2277), 0)
        Me.OkButton.Name = StringResources.Decode("", 63371)
        Me.OkButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(68))
        Me.OkButton.TabIndex = NumericConstants.GetInt(257)
        Me.OkButton.Text = StringResources.Decode("", 63428)
        '
        'ButtonSpacerPanel
        '
        Me.ButtonSpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonSpacerPanel.Id = "panel_left"
        Me.ButtonSpacerPanel.Location = New System.Drawing.Point(NumericConstants.GetInt(1574), 0)
        Me.ButtonSpacerPanel.Name = StringResources.Decode("", 57915)
        Me.ButtonSpacerPanel.Size = New System.Drawing.Size(NumericConstants.GetInt(69), NumericConstants.GetInt(68))
        Me.ButtonSpacerPanel.TabIndex = NumericConstants.GetInt(39)
        Me.ButtonSpacerPanel.Text = StringResources.Decode("", 57915)
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = StringResources.Decode("", 60842)
        Me.CancelButton.Location = New System.Drawing.Point(NumericConstants.GetInt(2294), 0)
        Me.CancelButton.Name = StringResources.Decode("", 60554)
        Me.CancelButton.Size = New System.Drawing.Size(NumericConstants.GetInt(379), NumericConstants.GetInt(68))
        Me.CancelButton.TabIndex = NumericConstants.GetInt(37)
        Me.CancelButton.Text = StringResources.Decode("", 58690)
        '
        'StageGroup
        '
        Me.StageGroup.Controls.Add(Me.FirstValueBox)
        Me.StageGroup.Controls.Add(Me.FirstOptionRadio)
        Me.StageGroup.Controls.Add(Me.SecondOptionRadio)
        Me.StageGroup.Controls.Add(Me.SecondValueBox)
        Me.StageGroup.Controls.Add(Me.ThirdOptionRadio)
        Me.StageGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.StageGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.StageGroup.Location = New System.Drawing.Point(0, NumericConstants.GetInt(2272))
        Me.StageGroup.Name = StringResources.Decode("", 62671)
        Me.StageGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2254), NumericConstants.GetInt(342))
        Me.StageGroup.TabIndex = NumericConstants.GetInt(262)
        Me.StageGroup.TabStop = False
        Me.StageGroup.Text = StringResources.Decode("", 61501)
        Me.StageGroup.Visible = False
        '
        'FirstValueBox
        '
        Me.FirstValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(389), NumericConstants.GetInt(80))
        Me.FirstValueBox.Name = StringResources.Decode("", 57913)
        Me.FirstValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.FirstValueBox.TabIndex = 2
        Me.FirstValueBox.Text = StringResources.Decode("", 62166)
        '
        'FirstOptionRadio
        '
        Me.FirstOptionRadio.Checked = True
        Me.FirstOptionRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(66))
        Me.FirstOptionRadio.Name = StringResources.Decode("", 57696)
        Me.FirstOptionRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(364), NumericConstants.GetInt(14))
        Me.FirstOptionRadio.TabIndex = 4
        Me.FirstOptionRadio.TabStop = True
        Me.FirstOptionRadio.Text = StringResources.Decode("", 62075)
        '
        'SecondOptionRadio
        '
        Me.SecondOptionRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(389), NumericConstants.GetInt(14))
        Me.SecondOptionRadio.Name = StringResources.Decode("", 60597)
        Me.SecondOptionRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(1068), NumericConstants.GetInt(14))
        Me.SecondOptionRadio.TabIndex = 0
        Me.SecondOptionRadio.Text = StringResources.Decode("", 58932)
        '
        'SecondValueBox
        '
        Me.SecondValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(343), NumericConstants.GetInt(80))
        Me.SecondValueBox.Name = StringResources.Decode("", 58404)
        Me.SecondValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(174), NumericConstants.GetInt(42))
        Me.SecondValueBox.TabIndex = 3
        '
        'ThirdOptionRadio
        '
        Me.ThirdOptionRadio.Location = New System.Drawing.Point(NumericConstants.GetInt(17), NumericConstants.GetInt(81))
        Me.ThirdOptionRadio.Name = StringResources.Decode("", 58382)
        Me.ThirdOptionRadio.Size = New System.Drawing.Size(NumericConstants.GetInt(450), NumericConstants.GetInt(14))
        Me.ThirdOptionRadio.TabIndex = 1
        Me.ThirdOptionRadio.Text = "Different Property"
        '
        'OcrGroup
        '
        Me.OcrGroup.Controls.Add(Me.OcrLabel)
        Me.OcrGroup.Controls.Add(Me.OcrTextBox)
        Me.OcrGroup.Controls.Add(Me.ItemComboBox)
        Me.OcrGroup.Controls.Add(Me.ItemLabel)
        Me.OcrGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.OcrGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.OcrGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(811), 0)
        Me.OcrGroup.Name = StringResources.Decode("", 62730)
        Me.OcrGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(372), NumericConstants.GetInt(305))
        Me.OcrGroup.TabIndex = NumericConstants.GetInt(54)
        Me.OcrGroup.TabStop = False
        Me.OcrGroup.Text = StringResources.Decode("", 61660)
        Me.OcrGroup.Visible = False
        '
        'ItemComboBox
        '
        Me.ItemComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ItemComboBox.FormattingEnabled = True
        Me.ItemComboBox.Location = New System.Drawing.Point(3, NumericConstants.GetInt(75))
        Me.ItemComboBox.Name = StringResources.Decode("", 63315)
        Me.ItemComboBox.Size = New System.Drawing.Size(NumericConstants.GetInt(2275), NumericConstants.GetInt(67))
        Me.ItemComboBox.TabIndex = 1
        '
        'ItemLabel
        '
        Me.ItemLabel.AutoSize = True
        Me.ItemLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ItemLabel.Location = New System.Drawing.Point(3, NumericConstants.GetInt(27))
        Me.ItemLabel.Name = StringResources.Decode("", 63025)
        Me.ItemLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(305), NumericConstants.GetInt(24))
        Me.ItemLabel.TabIndex = 0
        Me.ItemLabel.Text = StringResources.Decode("", 63069)
        '
        'ParametersGroup
        '
        Me.ParametersGroup.Controls.Add(Me.ParametersGrid)
        Me.ParametersGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParametersGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.ParametersGroup.Location = New System.Drawing.Point(NumericConstants.GetInt(811), NumericConstants.GetInt(305))
        Me.ParametersGroup.Name = StringResources.Decode("", 62782)
        Me.ParametersGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(372), NumericConstants.GetInt(326))
        Me.ParametersGroup.TabIndex = NumericConstants.GetInt(263)
        Me.ParametersGroup.TabStop = False
        Me.ParametersGroup.Text = StringResources.Decode("", 57679)
        '
        'ParametersGrid
        '
        Me.ParametersGrid.AllowUserToAddRows = False
        Me.ParametersGrid.AllowUserToDeleteRows = False
        Me.ParametersGrid.BackgroundColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(315), NumericConstants.GetInt(320), NumericConstants.GetInt(873))
        Me.ParametersGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ParametersGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ParamColumnOne, Me.ParamColumnTwo, Me.ParamColumnThree})
        Me.ParametersGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ParametersGrid.Location = New System.Drawing.Point(3, NumericConstants.GetInt(27))
        Me.ParametersGrid.Name = StringResources.Decode("", 63224)
        Me.ParametersGrid.RowHeadersWidth = NumericConstants.GetInt(290)
        Me.ParametersGrid.Size = New System.Drawing.Size(NumericConstants.GetInt(2275), NumericConstants.GetInt(62))
        Me.ParametersGrid.TabIndex = 0
        '
        'ParamColumnOne
        '
        Me.ParamColumnOne.HeaderText = StringResources.Decode("", 62053)
        Me.ParamColumnOne.Name = StringResources.Decode("", 62645)
        Me.ParamColumnOne.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ParamColumnTwo
        '
        Me.ParamColumnTwo.HeaderText = StringResources.Decode("", 62126)
        Me.ParamColumnTwo.Name = StringResources.Decode("", 57385)
        Me.ParamColumnTwo.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ParamColumnThree
        '
        Me.ParamColumnThree.HeaderText = StringResources.Decode("", 59388)
        Me.ParamColumnThree.Name = StringResources.Decode("", 60932)
        Me.ParamColumnThree.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'MoveGroup
        '
        Me.MoveGroup.Controls.Add(Me.MoveDownValueBox)
        Me.MoveGroup.Controls.Add(Me.MoveDownButton)
        Me.MoveGroup.Controls.Add(Me.MoveUpValueBox)
        Me.MoveGroup.Controls.Add(Me.MoveUpButton)
        Me.MoveGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.MoveGroup.ForeColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(67), NumericConstants.GetInt(321), NumericConstants.GetInt(322))
        Me.MoveGroup.Location = New System.Drawing.Point(0, NumericConstants.GetInt(1601))
        Me.MoveGroup.Name = StringResources.Decode("", 58500)
        Me.MoveGroup.Size = New System.Drawing.Size(NumericConstants.GetInt(2254), NumericConstants.GetInt(54))
        Me.MoveGroup.TabIndex = NumericConstants.GetInt(306)
        Me.MoveGroup.TabStop = False
        Me.MoveGroup.Text = StringResources.Decode("", 62531)
        '
        'MoveDownValueBox
        '
        Me.MoveDownValueBox.Id = "txt_ocr"
        Me.MoveDownValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(1594), NumericConstants.GetInt(42))
        Me.MoveDownValueBox.Name = StringResources.Decode("", 62388)
        Me.MoveDownValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(363), NumericConstants.GetInt(67))
        Me.MoveDownValueBox.TabIndex = 3
        Me.MoveDownValueBox.Text = StringResources.Decode("", 61777)
        '
        'MoveDownButton
        '
        Me.MoveDownButton.Id = StringResources.Decode("", 63218)
        Me.MoveDownButton.Location = New System.Drawing.Point(NumericConstants.GetInt(64), NumericConstants.GetInt(25))
        Me.MoveDownButton.Name = StringResources.Decode("", 63308)
        Me.MoveDownButton.Size = New System.Drawing.Size(NumericConstants.GetInt(374), NumericConstants.GetInt(78))
        Me.MoveDownButton.TabIndex = 2
        Me.MoveDownButton.Text = StringResources.Decode("", 58184)
        '
        'MoveUpValueBox
        '
        Me.MoveUpValueBox.Id = "txt_moveup"
        Me.MoveUpValueBox.Location = New System.Drawing.Point(NumericConstants.GetInt(309), NumericConstants.GetInt(42))
        Me.MoveUpValueBox.Name = StringResources.Decode("", 61947)
        Me.MoveUpValueBox.Size = New System.Drawing.Size(NumericConstants.GetInt(363), NumericConstants.GetInt(67))
        Me.MoveUpValueBox.TabIndex = 1
        Me.MoveUpValueBox.Text = StringResources.Decode("", 61777)
        '
        'MoveUpButton
        '
        Me.MoveUpButton.Id = "btn_down"
        Me.MoveUpButton.Location = New System.Drawing.Point(NumericConstants.GetInt(20), NumericConstants.GetInt(25))
        Me.MoveUpButton.Name = StringResources.Decode("", 62711)
        Me.MoveUpButton.Size = New System.Drawing.Size(NumericConstants.GetInt(374), NumericConstants.GetInt(78))
        Me.MoveUpButton.TabIndex = 0
        Me.MoveUpButton.Text = StringResources.Decode("", 59975)
        '
        'OcrTextBox
        '
        Me.OcrTextBox.Id = "ocr"
        Me.OcrTextBox.Location = New System.Drawing.Point(NumericConstants.GetInt(36), NumericConstants.GetInt(296))
        Me.OcrTextBox.Name = StringResources.Decode("", 63442)
        Me.OcrTextBox.Size = New System.Drawing.Size(NumericConstants.GetInt(363), NumericConstants.GetInt(67))
        Me.OcrTextBox.TabIndex = 4
        Me.OcrTextBox.Text = StringResources.Decode("", 61777)
        '
        'OcrLabel
        '
        Me.OcrLabel.Location = New System.Drawing.Point(NumericConstants.GetInt(256), NumericConstants.GetInt(290))
        Me.OcrLabel.Name = StringResources.Decode("", 63375)
        Me.OcrLabel.Size = New System.Drawing.Size(NumericConstants.GetInt(333), NumericConstants.GetInt(28))
        Me.OcrLabel.TabIndex = 5
        Me.OcrLabel.Text = StringResources.Decode("", 62657)
        Me.OcrLabel.TextAlign = CType(NumericConstants.GetInt(291), System.Drawing.ContentAlignment)
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'FRM_EditSurfaceLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(NumericConstants.GetFloat(4), NumericConstants.GetFloat(11))
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(NumericConstants.GetInt(318), NumericConstants.GetInt(319), NumericConstants.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(NumericConstants.GetInt(2254), NumericConstants.GetInt(2151))
        Me.Controls.Add(Me.ParametersGroup)
        Me.Controls.Add(Me.OcrGroup)
        Me.Controls.Add(Me.PointsGroup)
        Me.Controls.Add(Me.MoveGroup)
        Me.Controls.Add(Me.StageGroup)
        Me.Controls.Add(Me.BottomPanel)
        Me.MinimizeBox = False
        Me.Name = StringResources.Decode("", 59736)
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = StringResources.Decode("", 58107)
        Me.PointsGroup.ResumeLayout(False)
        CType(Me.PointsGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BottomPanel.ResumeLayout(False)
        Me.StageGroup.ResumeLayout(False)
        Me.StageGroup.PerformLayout()
        Me.OcrGroup.ResumeLayout(False)
        Me.OcrGroup.PerformLayout()
        Me.ParametersGroup.ResumeLayout(False)
        CType(Me.ParametersGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MoveGroup.ResumeLayout(False)
        Me.MoveGroup.PerformLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend WithEvents BottomPanel As Elegant.Ui.Panel
    Friend WithEvents PointsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PointsGrid As System.Windows.Forms.DataGridView
    Friend WithEvents InsertButton As Elegant.Ui.Button
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents StageGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FirstValueBox As System.Windows.Forms.TextBox
    Friend WithEvents FirstOptionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SecondOptionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents SecondValueBox As System.Windows.Forms.TextBox
    Friend WithEvents ThirdOptionRadio As System.Windows.Forms.RadioButton
    Friend WithEvents PointXColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PointYColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OcrGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ItemLabel As System.Windows.Forms.Label
    Friend WithEvents ItemComboBox As System.Windows.Forms.ComboBox
    Friend WithEvents ButtonSpacerPanel As Elegant.Ui.Panel
    Friend WithEvents ParametersGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ParametersGrid As System.Windows.Forms.DataGridView
    Friend WithEvents ParamColumnOne As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamColumnTwo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ParamColumnThree As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents MoveGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MoveUpValueBox As Elegant.Ui.TextBox
    Friend WithEvents MoveUpButton As Elegant.Ui.Button
    Friend WithEvents MoveDownValueBox As Elegant.Ui.TextBox
    Friend WithEvents MoveDownButton As Elegant.Ui.Button
    Friend WithEvents OcrLabel As System.Windows.Forms.Label
    Friend WithEvents OcrTextBox As Elegant.Ui.TextBox
    Friend WithEvents ValidationErrors As System.Windows.Forms.ErrorProvider
End Class
