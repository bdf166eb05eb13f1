<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class TrapSetupForm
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
        Me.PNL_Top = New System.Windows.Forms.Panel()
        Me.LBL_Stage = New System.Windows.Forms.Label()
        Me.CBX_Stage = New System.Windows.Forms.ComboBox()
        Me.BTN_Add = New System.Windows.Forms.Button()
        Me.BTN_Delete = New System.Windows.Forms.Button()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.COL_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_IsActive = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_Li = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Lf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Qxs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Qxf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Qys = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Qyf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Qzs = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Qzf = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PNL_Bottom = New System.Windows.Forms.Panel()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.PNL_Top.SuspendLayout()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PNL_Bottom.SuspendLayout()
        Me.SuspendLayout()
        '
        'PNL_Top
        '
        Me.PNL_Top.Controls.Add(Me.LBL_Stage)
        Me.PNL_Top.Controls.Add(Me.CBX_Stage)
        Me.PNL_Top.Controls.Add(Me.BTN_Add)
        Me.PNL_Top.Controls.Add(Me.BTN_Delete)
        Me.PNL_Top.Dock = System.Windows.Forms.DockStyle.Top
        Me.PNL_Top.Location = New System.Drawing.Point(0, 0)
        Me.PNL_Top.Name = "PNL_Top"
        Me.PNL_Top.Size = New System.Drawing.Size(760, 36)
        Me.PNL_Top.TabIndex = 0
        '
        'LBL_Stage
        '
        Me.LBL_Stage.AutoSize = True
        Me.LBL_Stage.Location = New System.Drawing.Point(8, 11)
        Me.LBL_Stage.Name = "LBL_Stage"
        Me.LBL_Stage.Size = New System.Drawing.Size(38, 13)
        Me.LBL_Stage.TabIndex = 0
        Me.LBL_Stage.Text = "Stage"
        '
        'CBX_Stage
        '
        Me.CBX_Stage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Stage.Location = New System.Drawing.Point(56, 7)
        Me.CBX_Stage.Name = "CBX_Stage"
        Me.CBX_Stage.Size = New System.Drawing.Size(120, 21)
        Me.CBX_Stage.TabIndex = 1
        '
        'BTN_Add
        '
        Me.BTN_Add.Location = New System.Drawing.Point(190, 6)
        Me.BTN_Add.Name = "BTN_Add"
        Me.BTN_Add.Size = New System.Drawing.Size(80, 23)
        Me.BTN_Add.TabIndex = 2
        Me.BTN_Add.Text = "Add"
        '
        'BTN_Delete
        '
        Me.BTN_Delete.Location = New System.Drawing.Point(276, 6)
        Me.BTN_Delete.Name = "BTN_Delete"
        Me.BTN_Delete.Size = New System.Drawing.Size(80, 23)
        Me.BTN_Delete.TabIndex = 3
        Me.BTN_Delete.Text = "Delete"
        '
        'DGR
        '
        Me.DGR.AllowUserToAddRows = False
        Me.DGR.AllowUserToDeleteRows = False
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_Name, Me.COL_IsActive, Me.COL_Li, Me.COL_Lf, Me.COL_Qxs, Me.COL_Qxf, Me.COL_Qys, Me.COL_Qyf, Me.COL_Qzs, Me.COL_Qzf})
        Me.DGR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGR.Location = New System.Drawing.Point(0, 36)
        Me.DGR.Name = "DGR"
        Me.DGR.RowHeadersWidth = 45
        Me.DGR.Size = New System.Drawing.Size(760, 300)
        Me.DGR.TabIndex = 1
        '
        'COL_Name
        '
        Me.COL_Name.HeaderText = "Name"
        Me.COL_Name.Name = "COL_Name"
        '
        'COL_IsActive
        '
        Me.COL_IsActive.HeaderText = "Active"
        Me.COL_IsActive.Name = "COL_IsActive"
        Me.COL_IsActive.Width = 50
        '
        'COL_Li
        '
        Me.COL_Li.HeaderText = "Li"
        Me.COL_Li.Name = "COL_Li"
        Me.COL_Li.Width = 70
        '
        'COL_Lf
        '
        Me.COL_Lf.HeaderText = "Lf"
        Me.COL_Lf.Name = "COL_Lf"
        Me.COL_Lf.Width = 70
        '
        'COL_Qxs
        '
        Me.COL_Qxs.HeaderText = "Qx start"
        Me.COL_Qxs.Name = "COL_Qxs"
        Me.COL_Qxs.Width = 70
        '
        'COL_Qxf
        '
        Me.COL_Qxf.HeaderText = "Qx end"
        Me.COL_Qxf.Name = "COL_Qxf"
        Me.COL_Qxf.Width = 70
        '
        'COL_Qys
        '
        Me.COL_Qys.HeaderText = "Qy start"
        Me.COL_Qys.Name = "COL_Qys"
        Me.COL_Qys.Width = 70
        '
        'COL_Qyf
        '
        Me.COL_Qyf.HeaderText = "Qy end"
        Me.COL_Qyf.Name = "COL_Qyf"
        Me.COL_Qyf.Width = 70
        '
        'COL_Qzs
        '
        Me.COL_Qzs.HeaderText = "Qz start"
        Me.COL_Qzs.Name = "COL_Qzs"
        Me.COL_Qzs.Width = 70
        '
        'COL_Qzf
        '
        Me.COL_Qzf.HeaderText = "Qz end"
        Me.COL_Qzf.Name = "COL_Qzf"
        Me.COL_Qzf.Width = 70
        '
        'PNL_Bottom
        '
        Me.PNL_Bottom.Controls.Add(Me.BTNOk)
        Me.PNL_Bottom.Controls.Add(Me.BTNCancel)
        Me.PNL_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PNL_Bottom.Location = New System.Drawing.Point(0, 336)
        Me.PNL_Bottom.Name = "PNL_Bottom"
        Me.PNL_Bottom.Size = New System.Drawing.Size(760, 40)
        Me.PNL_Bottom.TabIndex = 2
        '
        'BTNOk
        '
        Me.BTNOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTNOk.Location = New System.Drawing.Point(584, 8)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(80, 25)
        Me.BTNOk.TabIndex = 0
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BTNCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTNCancel.Location = New System.Drawing.Point(670, 8)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(80, 25)
        Me.BTNCancel.TabIndex = 1
        Me.BTNCancel.Text = "Cancel"
        '
        'TrapSetupForm
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(760, 376)
        Me.Controls.Add(Me.DGR)
        Me.Controls.Add(Me.PNL_Bottom)
        Me.Controls.Add(Me.PNL_Top)
        Me.Name = "TrapSetupForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Trapezoidal Loads"
        Me.PNL_Top.ResumeLayout(False)
        Me.PNL_Top.PerformLayout()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PNL_Bottom.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents PNL_Top As System.Windows.Forms.Panel
    Friend WithEvents LBL_Stage As System.Windows.Forms.Label
    Friend WithEvents CBX_Stage As System.Windows.Forms.ComboBox
    Friend WithEvents BTN_Add As System.Windows.Forms.Button
    Friend WithEvents BTN_Delete As System.Windows.Forms.Button
    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents COL_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_IsActive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_Li As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Lf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Qxs As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Qxf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Qys As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Qyf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Qzs As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Qzf As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PNL_Bottom As System.Windows.Forms.Panel
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
End Class
