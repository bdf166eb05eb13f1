<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_TorqueProfiles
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_TorqueProfiles))
        Me.GridGroup = New System.Windows.Forms.GroupBox()
        Me.ProfileGrid = New System.Windows.Forms.DataGridView()
        Me.FirstValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SecondValueColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NameGroup = New System.Windows.Forms.GroupBox()
        Me.NameLabel = New Elegant.Ui.Label()
        Me.NameTextBox = New Elegant.Ui.TextBox()
        Me.HintLabel = New Elegant.Ui.Label()
        Me.ListGroup = New System.Windows.Forms.GroupBox()
        Me.ProfileList = New System.Windows.Forms.ListBox()
        Me.AddButton = New Elegant.Ui.Button()
        Me.DeleteButton = New Elegant.Ui.Button()
        Me.BottomPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SpacerPanel = New System.Windows.Forms.Panel()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.LayerPanel = New System.Windows.Forms.Panel()
        Me.DeleteAllButton = New Elegant.Ui.Button()
        Me.InsertButton = New Elegant.Ui.Button()
        Me.DeleteLayerButton = New Elegant.Ui.Button()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GridGroup.SuspendLayout()
        CType(Me.ProfileGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NameGroup.SuspendLayout()
        Me.ListGroup.SuspendLayout()
        Me.BottomPanel.SuspendLayout()
        Me.LayerPanel.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GridGroup
        '
        Me.GridGroup.Controls.Add(Me.ProfileGrid)
        Me.GridGroup.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(189, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.GridGroup.Location = New System.Drawing.Point(309, 33)
        Me.GridGroup.Name = "GridGroup"
        Me.GridGroup.Size = New System.Drawing.Size(5253, 1350)
        Me.GridGroup.TabIndex = 37
        Me.GridGroup.TabStop = False
        Me.GridGroup.Text = "Torque Factor table"
        '
        'ProfileGrid
        '
        Me.ProfileGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ProfileGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.FirstValueColumn, Me.SecondValueColumn})
        Me.ProfileGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProfileGrid.Location = New System.Drawing.Point(2, 27)
        Me.ProfileGrid.Name = "ProfileGrid"
        Me.ProfileGrid.Size = New System.Drawing.Size(4539, 318)
        Me.ProfileGrid.TabIndex = 42
        '
        'FirstValueColumn
        '
        Me.FirstValueColumn.HeaderText = "Position"
        Me.FirstValueColumn.Name = "FirstValueColumn"
        Me.FirstValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.FirstValueColumn.Width = 295
        '
        'SecondValueColumn
        '
        Me.SecondValueColumn.HeaderText = "Torque Factor"
        Me.SecondValueColumn.Name = "SecondValueColumn"
        Me.SecondValueColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'NameGroup
        '
        Me.NameGroup.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.NameGroup.Controls.Add(Me.NameLabel)
        Me.NameGroup.Controls.Add(Me.NameTextBox)
        Me.NameGroup.Controls.Add(Me.HintLabel)
        Me.NameGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(189, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.NameGroup.Location = New System.Drawing.Point(309, 1)
        Me.NameGroup.Name = "NameGroup"
        Me.NameGroup.Size = New System.Drawing.Size(5253, 33)
        Me.NameGroup.TabIndex = 257
        Me.NameGroup.TabStop = False
        Me.NameGroup.Text = "General properties"
        '
        'NameLabel
        '
        Me.NameLabel.AutoSize = False
        Me.NameLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.NameLabel.Id = "5a435b96-1c53-46d2-935f-b60e86b19d15"
        Me.NameLabel.Location = New System.Drawing.Point(2, 301)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(4539, 172)
        Me.NameLabel.TabIndex = 24
        Me.NameLabel.Text = resources.GetString("NameLabel.Text")
        Me.NameLabel.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NameTextBox
        '
        Me.NameTextBox.BackColor = System.Drawing.SystemColors.Window
        Me.NameTextBox.Id = "752238b0-f0df-4f57-860d-b034056d418e"
        Me.NameTextBox.Location = New System.Drawing.Point(297, 27)
        Me.NameTextBox.Name = "NameTextBox"
        Me.NameTextBox.Size = New System.Drawing.Size(2138, 67)
        Me.NameTextBox.TabIndex = 0
        Me.NameTextBox.TextEditorWidth = 834
        '
        'HintLabel
        '
        Me.HintLabel.Id = "c853cd40-a6d7-40c5-8d5c-02ff0e7edde3"
        Me.HintLabel.Location = New System.Drawing.Point(260, 27)
        Me.HintLabel.Name = "HintLabel"
        Me.HintLabel.Size = New System.Drawing.Size(77, 24)
        Me.HintLabel.TabIndex = 1
        Me.HintLabel.Text = "Profile name:"
        Me.HintLabel.TextAlignment = System.Drawing.ContentAlignment.TopRight
        '
        'ListGroup
        '
        Me.ListGroup.Controls.Add(Me.ProfileList)
        Me.ListGroup.Controls.Add(Me.AddButton)
        Me.ListGroup.Controls.Add(Me.DeleteButton)
        Me.ListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListGroup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(189, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ListGroup.Location = New System.Drawing.Point(1, 1)
        Me.ListGroup.Name = "ListGroup"
        Me.ListGroup.Size = New System.Drawing.Size(309, 1575)
        Me.ListGroup.TabIndex = 82
        Me.ListGroup.TabStop = False
        Me.ListGroup.Text = "Profiles"
        '
        'ProfileList
        '
        Me.ProfileList.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.ProfileList.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ProfileList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProfileList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(67, Byte), Integer), CType(CType(189, Byte), Integer), CType(CType(194, Byte), Integer))
        Me.ProfileList.Location = New System.Drawing.Point(2, 27)
        Me.ProfileList.Name = "ProfileList"
        Me.ProfileList.Size = New System.Drawing.Size(35, 1545)
        Me.ProfileList.TabIndex = 21
        '
        'AddButton
        '
        Me.AddButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.AddButton.Id = "2ce42f60-91a7-4ee6-beb9-83fb6571a23f"
        Me.AddButton.Location = New System.Drawing.Point(2, 1552)
        Me.AddButton.Name = "AddButton"
        Me.AddButton.Size = New System.Drawing.Size(35, 80)
        Me.AddButton.TabIndex = 22
        Me.AddButton.Text = "+"
        '
        'DeleteButton
        '
        Me.DeleteButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.DeleteButton.Id = "55c971c1-5075-49ce-8380-ca53784f7d36"
        Me.DeleteButton.Location = New System.Drawing.Point(2, 1584)
        Me.DeleteButton.Name = "DeleteButton"
        Me.DeleteButton.Size = New System.Drawing.Size(35, 80)
        Me.DeleteButton.TabIndex = 23
        Me.DeleteButton.Text = "-"
        Me.DeleteButton.WordWrap = True
        '
        'BottomPanel
        '
        Me.BottomPanel.Controls.Add(Me.OkButton)
        Me.BottomPanel.Controls.Add(Me.SpacerPanel)
        Me.BottomPanel.Controls.Add(Me.CancelButton)
        Me.BottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomPanel.Location = New System.Drawing.Point(1, 1575)
        Me.BottomPanel.Name = "BottomPanel"
        Me.BottomPanel.Size = New System.Drawing.Size(2069, 72)
        Me.BottomPanel.TabIndex = 256
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "5edb59dd-3ca2-48c4-bffb-f8e63df6ecb3"
        Me.OkButton.Location = New System.Drawing.Point(2250, 1)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 72)
        Me.OkButton.TabIndex = 43
        Me.OkButton.Text = "OK"
        Me.OkButton.WordWrap = True
        '
        'SpacerPanel
        '
        Me.SpacerPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SpacerPanel.Location = New System.Drawing.Point(385, 1)
        Me.SpacerPanel.Name = "SpacerPanel"
        Me.SpacerPanel.Size = New System.Drawing.Size(14, 72)
        Me.SpacerPanel.TabIndex = 78
        '
        'CancelButton
        '
        Me.CancelButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.CancelButton.Id = "3369b5dd-22cf-4474-b972-da246ce229e9"
        Me.CancelButton.Location = New System.Drawing.Point(3827, 1)
        Me.CancelButton.Name = "CancelButton"
        Me.CancelButton.Size = New System.Drawing.Size(379, 72)
        Me.CancelButton.TabIndex = 77
        Me.CancelButton.Text = "Cancel"
        Me.CancelButton.WordWrap = True
        '
        'LayerPanel
        '
        Me.LayerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.LayerPanel.Controls.Add(Me.DeleteAllButton)
        Me.LayerPanel.Controls.Add(Me.InsertButton)
        Me.LayerPanel.Controls.Add(Me.DeleteLayerButton)
        Me.LayerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LayerPanel.Location = New System.Drawing.Point(309, 2099)
        Me.LayerPanel.Name = "LayerPanel"
        Me.LayerPanel.Size = New System.Drawing.Size(5253, 259)
        Me.LayerPanel.TabIndex = 39
        '
        'DeleteAllButton
        '
        Me.DeleteAllButton.Id = "0869f558-726d-4faf-aa9b-2a952a8e0ce7"
        Me.DeleteAllButton.Location = New System.Drawing.Point(315, 2)
        Me.DeleteAllButton.Name = "DeleteAllButton"
        Me.DeleteAllButton.Size = New System.Drawing.Size(892, 80)
        Me.DeleteAllButton.TabIndex = 42
        Me.DeleteAllButton.Text = "Delete all points from cm 0 to end"
        Me.DeleteAllButton.WordWrap = True
        '
        'InsertButton
        '
        Me.InsertButton.Id = "62b68415-1be9-4230-8e1e-6f62c0e95c40"
        Me.InsertButton.Location = New System.Drawing.Point(19, 15)
        Me.InsertButton.Name = "InsertButton"
        Me.InsertButton.Size = New System.Drawing.Size(892, 80)
        Me.InsertButton.TabIndex = 28
        Me.InsertButton.Text = "Insert point"
        Me.InsertButton.WordWrap = True
        '
        'DeleteLayerButton
        '
        Me.DeleteLayerButton.Id = "0a37afab-7326-4cb2-9d51-9d56701d653f"
        Me.DeleteLayerButton.Location = New System.Drawing.Point(371, 15)
        Me.DeleteLayerButton.Name = "DeleteLayerButton"
        Me.DeleteLayerButton.Size = New System.Drawing.Size(892, 80)
        Me.DeleteLayerButton.TabIndex = 66
        Me.DeleteLayerButton.Text = "Delete point"
        Me.DeleteLayerButton.WordWrap = True
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'FRM_TorqueProfiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(48, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2069, 2077)
        Me.Controls.Add(Me.GridGroup)
        Me.Controls.Add(Me.NameGroup)
        Me.Controls.Add(Me.LayerPanel)
        Me.Controls.Add(Me.ListGroup)
        Me.Controls.Add(Me.BottomPanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_TorqueProfiles"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Torque friction profiles"
        Me.GridGroup.ResumeLayout(False)
        CType(Me.ProfileGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NameGroup.ResumeLayout(False)
        Me.NameGroup.PerformLayout()
        Me.ListGroup.ResumeLayout(False)
        Me.BottomPanel.ResumeLayout(False)
        Me.LayerPanel.ResumeLayout(False)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GridGroup As Windows.Forms.GroupBox
    Friend WithEvents ProfileGrid As Windows.Forms.DataGridView
    Friend WithEvents NameGroup As Windows.Forms.GroupBox
    Friend WithEvents NameLabel As Elegant.Ui.Label
    Friend WithEvents NameTextBox As Elegant.Ui.TextBox
    Friend WithEvents HintLabel As Elegant.Ui.Label
    Friend WithEvents ListGroup As Windows.Forms.GroupBox
    Friend WithEvents ProfileList As Windows.Forms.ListBox
    Friend WithEvents AddButton As Elegant.Ui.Button
    Friend WithEvents DeleteButton As Elegant.Ui.Button
    Friend WithEvents BottomPanel As Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SpacerPanel As Windows.Forms.Panel
    Friend WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents LayerPanel As Windows.Forms.Panel
    Friend WithEvents DeleteAllButton As Elegant.Ui.Button
    Friend WithEvents InsertButton As Elegant.Ui.Button
    Friend WithEvents DeleteLayerButton As Elegant.Ui.Button
    Friend WithEvents FirstValueColumn As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SecondValueColumn As Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ValidationErrors As Windows.Forms.ErrorProvider
End Class
