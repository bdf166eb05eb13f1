<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_LoadGroup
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
        Me.PNL_Bottom = New System.Windows.Forms.Panel()
        Me.LBL_PileWeight = New System.Windows.Forms.Label()
        Me.CBX_PileWeight = New System.Windows.Forms.ComboBox()
        Me.CHK_ApplyAllSections = New System.Windows.Forms.CheckBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.GRP_LoadList = New System.Windows.Forms.GroupBox()
        Me.LST = New System.Windows.Forms.ListBox()
        Me.RBTN_New1 = New Elegant.Ui.Button()
        Me.RBTN_Delete1 = New Elegant.Ui.Button()
        Me.GRP_LoadData = New System.Windows.Forms.GroupBox()
        Me.GRP_LoadVariation = New System.Windows.Forms.GroupBox()
        Me.GRP_LoadPerStage = New System.Windows.Forms.GroupBox()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.COL_IsActive = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_Fz = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Fx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Fy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Mxx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Myy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GRP_LoadAllStages = New System.Windows.Forms.GroupBox()
        Me.LBL_Fy = New System.Windows.Forms.Label()
        Me.LBL_FyUnit = New System.Windows.Forms.Label()
        Me.TXT_Fyy = New System.Windows.Forms.TextBox()
        Me.LBL_My = New System.Windows.Forms.Label()
        Me.LBL_MyUnit = New System.Windows.Forms.Label()
        Me.TXT_My = New System.Windows.Forms.TextBox()
        Me.LBL_Mx = New System.Windows.Forms.Label()
        Me.LBL_Fx = New System.Windows.Forms.Label()
        Me.LBL_MxUnit = New System.Windows.Forms.Label()
        Me.LBL_FxUnit = New System.Windows.Forms.Label()
        Me.TXT_Mx = New System.Windows.Forms.TextBox()
        Me.TXT_Fx = New System.Windows.Forms.TextBox()
        Me.LBL_Fz = New System.Windows.Forms.Label()
        Me.LBL_FzUnit = New System.Windows.Forms.Label()
        Me.TXT_FZ = New System.Windows.Forms.TextBox()
        Me.CHK_IsActive = New System.Windows.Forms.CheckBox()
        Me.CHK_ApplySameAllStages = New System.Windows.Forms.CheckBox()
        Me.GRP_LoadProfile = New System.Windows.Forms.GroupBox()
        Me.BTN_editTimeHistory = New System.Windows.Forms.Button()
        Me.LBL_Multipliers = New System.Windows.Forms.Label()
        Me.CBX_dynamicMultipliers = New System.Windows.Forms.ComboBox()
        Me.CHBX_isdynamic = New System.Windows.Forms.CheckBox()
        Me.CBX_Type = New System.Windows.Forms.ComboBox()
        Me.GRP_LoadLabel = New System.Windows.Forms.GroupBox()
        Me.PNL_Location = New System.Windows.Forms.Panel()
        Me.LBL_YUnit = New System.Windows.Forms.Label()
        Me.LBL_Y = New System.Windows.Forms.Label()
        Me.TXT_Y = New System.Windows.Forms.TextBox()
        Me.LBL_XUnit = New System.Windows.Forms.Label()
        Me.LBL_X = New System.Windows.Forms.Label()
        Me.TXT_X = New System.Windows.Forms.TextBox()
        Me.TXT_name = New System.Windows.Forms.TextBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PNL_Bottom.SuspendLayout
        Me.GRP_LoadList.SuspendLayout
        Me.GRP_LoadData.SuspendLayout
        Me.GRP_LoadVariation.SuspendLayout
        Me.GRP_LoadPerStage.SuspendLayout
        CType(Me.DGR,System.ComponentModel.ISupportInitialize).BeginInit
        Me.GRP_LoadAllStages.SuspendLayout
        Me.GRP_LoadProfile.SuspendLayout
        Me.GRP_LoadLabel.SuspendLayout
        Me.PNL_Location.SuspendLayout
        CType(Me.ErrorProvider1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'PNL_Bottom
        '
        Me.PNL_Bottom.Controls.Add(Me.LBL_PileWeight)
        Me.PNL_Bottom.Controls.Add(Me.CBX_PileWeight)
        Me.PNL_Bottom.Controls.Add(Me.CHK_ApplyAllSections)
        Me.PNL_Bottom.Controls.Add(Me.BTNOk)
        Me.PNL_Bottom.Controls.Add(Me.Panel1)
        Me.PNL_Bottom.Controls.Add(Me.BTNCancel)
        Me.PNL_Bottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PNL_Bottom.Location = New System.Drawing.Point(0, 3830)
        Me.PNL_Bottom.Name = "PNL_Bottom"
        Me.PNL_Bottom.Size = New System.Drawing.Size(5159, 77)
        Me.PNL_Bottom.TabIndex = 2
        '
        'LBL_PileWeight
        '
        Me.LBL_PileWeight.Location = New System.Drawing.Point(382, 18)
        Me.LBL_PileWeight.Name = "LBL_PileWeight"
        Me.LBL_PileWeight.Size = New System.Drawing.Size(830, 27)
        Me.LBL_PileWeight.TabIndex = 298
        Me.LBL_PileWeight.Text = "Pile Weight"
        Me.LBL_PileWeight.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBX_PileWeight
        '
        Me.CBX_PileWeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_PileWeight.FormattingEnabled = true
        Me.CBX_PileWeight.Items.AddRange(New Object() {"Use Reaction", "Subtract Once", "Subtract ALL"})
        Me.CBX_PileWeight.Location = New System.Drawing.Point(1546, 5)
        Me.CBX_PileWeight.Name = "CBX_PileWeight"
        Me.CBX_PileWeight.Size = New System.Drawing.Size(1531, 67)
        Me.CBX_PileWeight.TabIndex = 390
        '
        'CHK_ApplyAllSections
        '
        Me.CHK_ApplyAllSections.Location = New System.Drawing.Point(19, 5)
        Me.CHK_ApplyAllSections.Name = "CHK_ApplyAllSections"
        Me.CHK_ApplyAllSections.Size = New System.Drawing.Size(1519, 68)
        Me.CHK_ApplyAllSections.TabIndex = 293
        Me.CHK_ApplyAllSections.Text = "Apply to All Stages"
        '
        'BTNOk
        '
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.BTNOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.BTNOk.Location = New System.Drawing.Point(4593, 0)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(379, 77)
        Me.BTNOk.TabIndex = 260
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = false
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(2811, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(66, 77)
        Me.Panel1.TabIndex = 259
        Me.Panel1.Text = "Panel1"
        '
        'BTNCancel
        '
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.BTNCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BTNCancel.Location = New System.Drawing.Point(2096, 0)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(379, 77)
        Me.BTNCancel.TabIndex = 173
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.UseVisualStyleBackColor = false
        '
        'GRP_LoadList
        '
        Me.GRP_LoadList.Controls.Add(Me.LST)
        Me.GRP_LoadList.Controls.Add(Me.RBTN_New1)
        Me.GRP_LoadList.Controls.Add(Me.RBTN_Delete1)
        Me.GRP_LoadList.Dock = System.Windows.Forms.DockStyle.Left
        Me.GRP_LoadList.Location = New System.Drawing.Point(0, 0)
        Me.GRP_LoadList.Name = "GRP_LoadList"
        Me.GRP_LoadList.Size = New System.Drawing.Size(895, 3830)
        Me.GRP_LoadList.TabIndex = 3
        Me.GRP_LoadList.TabStop = false
        Me.GRP_LoadList.Text = "LOAD List"
        '
        'LST
        '
        Me.LST.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LST.FormattingEnabled = true
        Me.LST.Location = New System.Drawing.Point(3, 27)
        Me.LST.Name = "LST"
        Me.LST.Size = New System.Drawing.Size(1582, 1586)
        Me.LST.TabIndex = 69
        '
        'RBTN_New1
        '
        Me.RBTN_New1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RBTN_New1.Id = "78372e25-ea10-4609-aa7b-60794f33162a"
        Me.RBTN_New1.Location = New System.Drawing.Point(3, 2101)
        Me.RBTN_New1.Name = "RBTN_New1"
        Me.RBTN_New1.Size = New System.Drawing.Size(1582, 258)
        Me.RBTN_New1.TabIndex = 67
        Me.RBTN_New1.Text = "New Dynamic Load"
        Me.RBTN_New1.WordWrap = true
        '
        'RBTN_Delete1
        '
        Me.RBTN_Delete1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RBTN_Delete1.Id = "fd502f6b-244b-4844-a5fe-44360772986a"
        Me.RBTN_Delete1.Location = New System.Drawing.Point(3, 840)
        Me.RBTN_Delete1.Name = "RBTN_Delete1"
        Me.RBTN_Delete1.Size = New System.Drawing.Size(1582, 258)
        Me.RBTN_Delete1.TabIndex = 68
        Me.RBTN_Delete1.Text = "Delete New Load"
        Me.RBTN_Delete1.WordWrap = true
        '
        'GRP_LoadData
        '
        Me.GRP_LoadData.Controls.Add(Me.GRP_LoadVariation)
        Me.GRP_LoadData.Controls.Add(Me.GRP_LoadProfile)
        Me.GRP_LoadData.Controls.Add(Me.GRP_LoadLabel)
        Me.GRP_LoadData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRP_LoadData.Enabled = false
        Me.GRP_LoadData.Location = New System.Drawing.Point(895, 0)
        Me.GRP_LoadData.Name = "GRP_LoadData"
        Me.GRP_LoadData.Size = New System.Drawing.Size(3311, 3830)
        Me.GRP_LoadData.TabIndex = 4
        Me.GRP_LoadData.TabStop = false
        Me.GRP_LoadData.Text = "LOAD Data"
        '
        'GRP_LoadVariation
        '
        Me.GRP_LoadVariation.Controls.Add(Me.GRP_LoadPerStage)
        Me.GRP_LoadVariation.Controls.Add(Me.GRP_LoadAllStages)
        Me.GRP_LoadVariation.Controls.Add(Me.CHK_IsActive)
        Me.GRP_LoadVariation.Controls.Add(Me.CHK_ApplySameAllStages)
        Me.GRP_LoadVariation.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRP_LoadVariation.Location = New System.Drawing.Point(3, 875)
        Me.GRP_LoadVariation.Name = "GRP_LoadVariation"
        Me.GRP_LoadVariation.Size = New System.Drawing.Size(4610, 1539)
        Me.GRP_LoadVariation.TabIndex = 261
        Me.GRP_LoadVariation.TabStop = false
        Me.GRP_LoadVariation.Text = "Load Variation"
        '
        'GRP_LoadPerStage
        '
        Me.GRP_LoadPerStage.Controls.Add(Me.DGR)
        Me.GRP_LoadPerStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRP_LoadPerStage.Location = New System.Drawing.Point(3, 375)
        Me.GRP_LoadPerStage.Name = "GRP_LoadPerStage"
        Me.GRP_LoadPerStage.Size = New System.Drawing.Size(5160, 311)
        Me.GRP_LoadPerStage.TabIndex = 261
        Me.GRP_LoadPerStage.TabStop = false
        Me.GRP_LoadPerStage.Text = "Load Per Stage"
        Me.GRP_LoadPerStage.Visible = false
        '
        'DGR
        '
        Me.DGR.AllowUserToAddRows = false
        Me.DGR.AllowUserToDeleteRows = false
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_IsActive, Me.COL_Fz, Me.COL_Fx, Me.COL_Fy, Me.COL_Mxx, Me.COL_Myy})
        Me.DGR.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGR.Location = New System.Drawing.Point(3, 27)
        Me.DGR.Name = "DGR"
        Me.DGR.RowHeadersWidth = 45
        Me.DGR.Size = New System.Drawing.Size(2153, 882)
        Me.DGR.TabIndex = 0
        '
        'COL_IsActive
        '
        Me.COL_IsActive.FalseValue = "True"
        Me.COL_IsActive.HeaderText = "Is Active"
        Me.COL_IsActive.IndeterminateValue = "False"
        Me.COL_IsActive.Name = "COL_IsActive"
        Me.COL_IsActive.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_IsActive.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.COL_IsActive.TrueValue = "False"
        Me.COL_IsActive.Width = 290
        '
        'COL_Fz
        '
        Me.COL_Fz.HeaderText = "Fz"
        Me.COL_Fz.Name = "COL_Fz"
        Me.COL_Fz.Width = 364
        '
        'COL_Fx
        '
        Me.COL_Fx.HeaderText = "Fx"
        Me.COL_Fx.Name = "COL_Fx"
        Me.COL_Fx.Width = 290
        '
        'COL_Fy
        '
        Me.COL_Fy.HeaderText = "Fy"
        Me.COL_Fy.Name = "COL_Fy"
        Me.COL_Fy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Fy.Width = 290
        '
        'COL_Mxx
        '
        Me.COL_Mxx.HeaderText = "Mxx"
        Me.COL_Mxx.Name = "COL_Mxx"
        '
        'COL_Myy
        '
        Me.COL_Myy.HeaderText = "Myy"
        Me.COL_Myy.Name = "COL_Myy"
        Me.COL_Myy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GRP_LoadAllStages
        '
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_Fy)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_FyUnit)
        Me.GRP_LoadAllStages.Controls.Add(Me.TXT_Fyy)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_My)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_MyUnit)
        Me.GRP_LoadAllStages.Controls.Add(Me.TXT_My)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_Mx)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_Fx)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_MxUnit)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_FxUnit)
        Me.GRP_LoadAllStages.Controls.Add(Me.TXT_Mx)
        Me.GRP_LoadAllStages.Controls.Add(Me.TXT_Fx)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_Fz)
        Me.GRP_LoadAllStages.Controls.Add(Me.LBL_FzUnit)
        Me.GRP_LoadAllStages.Controls.Add(Me.TXT_FZ)
        Me.GRP_LoadAllStages.Dock = System.Windows.Forms.DockStyle.Top
        Me.GRP_LoadAllStages.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.GRP_LoadAllStages.Location = New System.Drawing.Point(3, 54)
        Me.GRP_LoadAllStages.Name = "GRP_LoadAllStages"
        Me.GRP_LoadAllStages.Size = New System.Drawing.Size(5160, 312)
        Me.GRP_LoadAllStages.TabIndex = 173
        Me.GRP_LoadAllStages.TabStop = false
        Me.GRP_LoadAllStages.Text = "Load per All Stages"
        '
        'LBL_Fy
        '
        Me.LBL_Fy.Location = New System.Drawing.Point(2101, 80)
        Me.LBL_Fy.Name = "LBL_Fy"
        Me.LBL_Fy.Size = New System.Drawing.Size(331, 27)
        Me.LBL_Fy.TabIndex = 24
        Me.LBL_Fy.Text = "Myy"
        Me.LBL_Fy.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBL_FyUnit
        '
        Me.LBL_FyUnit.Location = New System.Drawing.Point(3303, 79)
        Me.LBL_FyUnit.Name = "LBL_FyUnit"
        Me.LBL_FyUnit.Size = New System.Drawing.Size(77, 27)
        Me.LBL_FyUnit.TabIndex = 25
        Me.LBL_FyUnit.Text = "KN"
        Me.LBL_FyUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TXT_Fyy
        '
        Me.TXT_Fyy.Location = New System.Drawing.Point(2649, 79)
        Me.TXT_Fyy.Name = "TXT_Fyy"
        Me.TXT_Fyy.Size = New System.Drawing.Size(291, 42)
        Me.TXT_Fyy.TabIndex = 23
        '
        'LBL_My
        '
        Me.LBL_My.Location = New System.Drawing.Point(1361, 80)
        Me.LBL_My.Name = "LBL_My"
        Me.LBL_My.Size = New System.Drawing.Size(342, 27)
        Me.LBL_My.TabIndex = 21
        Me.LBL_My.Text = "Myy"
        Me.LBL_My.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBL_MyUnit
        '
        Me.LBL_MyUnit.Location = New System.Drawing.Point(1560, 79)
        Me.LBL_MyUnit.Name = "LBL_MyUnit"
        Me.LBL_MyUnit.Size = New System.Drawing.Size(77, 27)
        Me.LBL_MyUnit.TabIndex = 22
        Me.LBL_MyUnit.Text = "KN"
        Me.LBL_MyUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TXT_My
        '
        Me.TXT_My.Location = New System.Drawing.Point(2097, 79)
        Me.TXT_My.Name = "TXT_My"
        Me.TXT_My.Size = New System.Drawing.Size(291, 42)
        Me.TXT_My.TabIndex = 20
        '
        'LBL_Mx
        '
        Me.LBL_Mx.Location = New System.Drawing.Point(1361, 24)
        Me.LBL_Mx.Name = "LBL_Mx"
        Me.LBL_Mx.Size = New System.Drawing.Size(342, 27)
        Me.LBL_Mx.TabIndex = 18
        Me.LBL_Mx.Text = "Mxx"
        Me.LBL_Mx.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBL_Fx
        '
        Me.LBL_Fx.Location = New System.Drawing.Point(2101, 24)
        Me.LBL_Fx.Name = "LBL_Fx"
        Me.LBL_Fx.Size = New System.Drawing.Size(331, 27)
        Me.LBL_Fx.TabIndex = 1
        Me.LBL_Fx.Text = "Fy"
        Me.LBL_Fx.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBL_MxUnit
        '
        Me.LBL_MxUnit.Location = New System.Drawing.Point(1560, 23)
        Me.LBL_MxUnit.Name = "LBL_MxUnit"
        Me.LBL_MxUnit.Size = New System.Drawing.Size(77, 27)
        Me.LBL_MxUnit.TabIndex = 19
        Me.LBL_MxUnit.Text = "KN"
        Me.LBL_MxUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LBL_FxUnit
        '
        Me.LBL_FxUnit.Location = New System.Drawing.Point(3303, 23)
        Me.LBL_FxUnit.Name = "LBL_FxUnit"
        Me.LBL_FxUnit.Size = New System.Drawing.Size(77, 27)
        Me.LBL_FxUnit.TabIndex = 4
        Me.LBL_FxUnit.Text = "KN"
        Me.LBL_FxUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TXT_Mx
        '
        Me.TXT_Mx.Location = New System.Drawing.Point(2097, 23)
        Me.TXT_Mx.Name = "TXT_Mx"
        Me.TXT_Mx.Size = New System.Drawing.Size(291, 42)
        Me.TXT_Mx.TabIndex = 6
        '
        'TXT_Fx
        '
        Me.TXT_Fx.Location = New System.Drawing.Point(2649, 23)
        Me.TXT_Fx.Name = "TXT_Fx"
        Me.TXT_Fx.Size = New System.Drawing.Size(291, 42)
        Me.TXT_Fx.TabIndex = 0
        '
        'LBL_Fz
        '
        Me.LBL_Fz.Location = New System.Drawing.Point(17, 25)
        Me.LBL_Fz.Name = "LBL_Fz"
        Me.LBL_Fz.Size = New System.Drawing.Size(830, 27)
        Me.LBL_Fz.TabIndex = 3
        Me.LBL_Fz.Text = "Fx"
        Me.LBL_Fz.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LBL_FzUnit
        '
        Me.LBL_FzUnit.Location = New System.Drawing.Point(430, 23)
        Me.LBL_FzUnit.Name = "LBL_FzUnit"
        Me.LBL_FzUnit.Size = New System.Drawing.Size(77, 27)
        Me.LBL_FzUnit.TabIndex = 5
        Me.LBL_FzUnit.Text = "KN"
        Me.LBL_FzUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TXT_FZ
        '
        Me.TXT_FZ.Location = New System.Drawing.Point(374, 23)
        Me.TXT_FZ.Name = "TXT_FZ"
        Me.TXT_FZ.Size = New System.Drawing.Size(291, 42)
        Me.TXT_FZ.TabIndex = 2
        '
        'CHK_IsActive
        '
        Me.CHK_IsActive.AutoSize = true
        Me.CHK_IsActive.Dock = System.Windows.Forms.DockStyle.Top
        Me.CHK_IsActive.Location = New System.Drawing.Point(3, 78)
        Me.CHK_IsActive.Name = "CHK_IsActive"
        Me.CHK_IsActive.Size = New System.Drawing.Size(5160, 28)
        Me.CHK_IsActive.TabIndex = 18
        Me.CHK_IsActive.Text = "Individual Load per Stage"
        Me.CHK_IsActive.UseVisualStyleBackColor = true
        '
        'CHK_ApplySameAllStages
        '
        Me.CHK_ApplySameAllStages.AutoSize = true
        Me.CHK_ApplySameAllStages.Dock = System.Windows.Forms.DockStyle.Top
        Me.CHK_ApplySameAllStages.Location = New System.Drawing.Point(3, 27)
        Me.CHK_ApplySameAllStages.Name = "CHK_ApplySameAllStages"
        Me.CHK_ApplySameAllStages.Size = New System.Drawing.Size(5160, 28)
        Me.CHK_ApplySameAllStages.TabIndex = 6
        Me.CHK_ApplySameAllStages.Text = "Apply to all Stages"
        Me.CHK_ApplySameAllStages.UseVisualStyleBackColor = true
        '
        'GRP_LoadProfile
        '
        Me.GRP_LoadProfile.Controls.Add(Me.BTN_editTimeHistory)
        Me.GRP_LoadProfile.Controls.Add(Me.LBL_Multipliers)
        Me.GRP_LoadProfile.Controls.Add(Me.CBX_dynamicMultipliers)
        Me.GRP_LoadProfile.Controls.Add(Me.CHBX_isdynamic)
        Me.GRP_LoadProfile.Controls.Add(Me.CBX_Type)
        Me.GRP_LoadProfile.Dock = System.Windows.Forms.DockStyle.Top
        Me.GRP_LoadProfile.Location = New System.Drawing.Point(3, 1089)
        Me.GRP_LoadProfile.Name = "GRP_LoadProfile"
        Me.GRP_LoadProfile.Size = New System.Drawing.Size(4610, 405)
        Me.GRP_LoadProfile.TabIndex = 173
        Me.GRP_LoadProfile.TabStop = false
        Me.GRP_LoadProfile.Text = "Load Profile"
        '
        'BTN_editTimeHistory
        '
        Me.BTN_editTimeHistory.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.BTN_editTimeHistory.Location = New System.Drawing.Point(838, 173)
        Me.BTN_editTimeHistory.Name = "BTN_editTimeHistory"
        Me.BTN_editTimeHistory.Size = New System.Drawing.Size(39, 67)
        Me.BTN_editTimeHistory.TabIndex = 173
        Me.BTN_editTimeHistory.Text = "..."
        Me.BTN_editTimeHistory.UseVisualStyleBackColor = false
        Me.BTN_editTimeHistory.Visible = false
        '
        'LBL_Multipliers
        '
        Me.LBL_Multipliers.Location = New System.Drawing.Point(1105, 174)
        Me.LBL_Multipliers.Name = "LBL_Multipliers"
        Me.LBL_Multipliers.Size = New System.Drawing.Size(829, 28)
        Me.LBL_Multipliers.TabIndex = 6
        Me.LBL_Multipliers.Text = "Excitation Multipliers"
        Me.LBL_Multipliers.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LBL_Multipliers.Visible = false
        '
        'CBX_dynamicMultipliers
        '
        Me.CBX_dynamicMultipliers.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_dynamicMultipliers.FormattingEnabled = true
        Me.CBX_dynamicMultipliers.Location = New System.Drawing.Point(1544, 173)
        Me.CBX_dynamicMultipliers.Name = "CBX_dynamicMultipliers"
        Me.CBX_dynamicMultipliers.Size = New System.Drawing.Size(829, 67)
        Me.CBX_dynamicMultipliers.TabIndex = 2
        Me.CBX_dynamicMultipliers.Visible = false
        '
        'CHBX_isdynamic
        '
        Me.CHBX_isdynamic.AutoSize = true
        Me.CHBX_isdynamic.Location = New System.Drawing.Point(37, 174)
        Me.CHBX_isdynamic.Name = "CHBX_isdynamic"
        Me.CHBX_isdynamic.Size = New System.Drawing.Size(1082, 28)
        Me.CHBX_isdynamic.TabIndex = 0
        Me.CHBX_isdynamic.Text = "Is Dynamic? "
        Me.CHBX_isdynamic.UseVisualStyleBackColor = true
        '
        'CBX_Type
        '
        Me.CBX_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Type.FormattingEnabled = true
        Me.CBX_Type.Location = New System.Drawing.Point(37, 25)
        Me.CBX_Type.Name = "CBX_Type"
        Me.CBX_Type.Size = New System.Drawing.Size(799, 67)
        Me.CBX_Type.TabIndex = 1
        '
        'GRP_LoadLabel
        '
        Me.GRP_LoadLabel.Controls.Add(Me.PNL_Location)
        Me.GRP_LoadLabel.Controls.Add(Me.TXT_name)
        Me.GRP_LoadLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.GRP_LoadLabel.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.GRP_LoadLabel.Location = New System.Drawing.Point(3, 27)
        Me.GRP_LoadLabel.Name = "GRP_LoadLabel"
        Me.GRP_LoadLabel.Size = New System.Drawing.Size(4610, 396)
        Me.GRP_LoadLabel.TabIndex = 260
        Me.GRP_LoadLabel.TabStop = false
        Me.GRP_LoadLabel.Text = "Load Label"
        '
        'PNL_Location
        '
        Me.PNL_Location.Controls.Add(Me.LBL_YUnit)
        Me.PNL_Location.Controls.Add(Me.LBL_Y)
        Me.PNL_Location.Controls.Add(Me.TXT_Y)
        Me.PNL_Location.Controls.Add(Me.LBL_XUnit)
        Me.PNL_Location.Controls.Add(Me.LBL_X)
        Me.PNL_Location.Controls.Add(Me.TXT_X)
        Me.PNL_Location.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PNL_Location.Location = New System.Drawing.Point(3, 259)
        Me.PNL_Location.Name = "PNL_Location"
        Me.PNL_Location.Size = New System.Drawing.Size(5160, 76)
        Me.PNL_Location.TabIndex = 0
        Me.PNL_Location.Visible = false
        '
        'LBL_YUnit
        '
        Me.LBL_YUnit.Location = New System.Drawing.Point(3295, 18)
        Me.LBL_YUnit.Name = "LBL_YUnit"
        Me.LBL_YUnit.Size = New System.Drawing.Size(77, 27)
        Me.LBL_YUnit.TabIndex = 23
        Me.LBL_YUnit.Text = "KN"
        Me.LBL_YUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LBL_Y
        '
        Me.LBL_Y.Location = New System.Drawing.Point(1525, 18)
        Me.LBL_Y.Name = "LBL_Y"
        Me.LBL_Y.Size = New System.Drawing.Size(174, 27)
        Me.LBL_Y.TabIndex = 22
        Me.LBL_Y.Text = "Y [Local] = "
        Me.LBL_Y.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Y
        '
        Me.TXT_Y.Location = New System.Drawing.Point(2097, 5)
        Me.TXT_Y.Name = "TXT_Y"
        Me.TXT_Y.Size = New System.Drawing.Size(291, 42)
        Me.TXT_Y.TabIndex = 21
        '
        'LBL_XUnit
        '
        Me.LBL_XUnit.Location = New System.Drawing.Point(1519, 5)
        Me.LBL_XUnit.Name = "LBL_XUnit"
        Me.LBL_XUnit.Size = New System.Drawing.Size(77, 27)
        Me.LBL_XUnit.TabIndex = 20
        Me.LBL_XUnit.Text = "KN"
        Me.LBL_XUnit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LBL_X
        '
        Me.LBL_X.Location = New System.Drawing.Point(39, 5)
        Me.LBL_X.Name = "LBL_X"
        Me.LBL_X.Size = New System.Drawing.Size(301, 27)
        Me.LBL_X.TabIndex = 5
        Me.LBL_X.Text = "X [Local] = "
        Me.LBL_X.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_X
        '
        Me.TXT_X.Location = New System.Drawing.Point(374, 3)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(291, 42)
        Me.TXT_X.TabIndex = 4
        '
        'TXT_name
        '
        Me.TXT_name.Location = New System.Drawing.Point(17, 66)
        Me.TXT_name.Name = "TXT_name"
        Me.TXT_name.Size = New System.Drawing.Size(444, 42)
        Me.TXT_name.TabIndex = 1
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_LoadGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4!, 11!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(5159, 2273)
        Me.Controls.Add(Me.GRP_LoadData)
        Me.Controls.Add(Me.GRP_LoadList)
        Me.Controls.Add(Me.PNL_Bottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = false
        Me.MinimizeBox = false
        Me.Name = "FRM_LoadGroup"
        Me.ShowIcon = false
        Me.ShowInTaskbar = false
        Me.Text = "Load Properties"
        Me.PNL_Bottom.ResumeLayout(false)
        Me.GRP_LoadList.ResumeLayout(false)
        Me.GRP_LoadData.ResumeLayout(false)
        Me.GRP_LoadVariation.ResumeLayout(false)
        Me.GRP_LoadVariation.PerformLayout
        Me.GRP_LoadPerStage.ResumeLayout(false)
        CType(Me.DGR,System.ComponentModel.ISupportInitialize).EndInit
        Me.GRP_LoadAllStages.ResumeLayout(false)
        Me.GRP_LoadAllStages.PerformLayout
        Me.GRP_LoadProfile.ResumeLayout(false)
        Me.GRP_LoadProfile.PerformLayout
        Me.GRP_LoadLabel.ResumeLayout(false)
        Me.GRP_LoadLabel.PerformLayout
        Me.PNL_Location.ResumeLayout(false)
        Me.PNL_Location.PerformLayout
        CType(Me.ErrorProvider1,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

    Friend WithEvents PNL_Bottom As Panel
    Friend WithEvents BTNOk As Button
    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNCancel As Button
    Friend WithEvents GRP_LoadList As GroupBox
    Friend WithEvents GRP_LoadData As GroupBox
    Friend WithEvents RBTN_New1 As Elegant.Ui.Button
    Friend WithEvents RBTN_Delete1 As Elegant.Ui.Button
    Friend WithEvents LST As ListBox
    Friend WithEvents GRP_LoadLabel As GroupBox
    Friend WithEvents TXT_name As TextBox
    Friend WithEvents GRP_LoadProfile As GroupBox
    Friend WithEvents CBX_Type As ComboBox
    Friend WithEvents GRP_LoadVariation As GroupBox
    Friend WithEvents GRP_LoadAllStages As GroupBox
    Friend WithEvents LBL_FzUnit As Label
    Friend WithEvents TXT_Fx As TextBox
    Friend WithEvents TXT_FZ As TextBox
    Friend WithEvents LBL_FxUnit As Label
    Friend WithEvents LBL_Fz As Label
    Friend WithEvents LBL_Fx As Label
    Friend WithEvents CHK_ApplySameAllStages As CheckBox
    Friend WithEvents CHK_IsActive As CheckBox
    Friend WithEvents GRP_LoadPerStage As GroupBox
    Friend WithEvents DGR As DataGridView
    Friend WithEvents ErrorProvider1 As ErrorProvider
    Friend WithEvents CHK_ApplyAllSections As CheckBox
    Friend WithEvents LBL_Mx As Label
    Friend WithEvents LBL_MxUnit As Label
    Friend WithEvents TXT_Mx As TextBox
    Friend WithEvents LBL_PileWeight As Label
    Friend WithEvents CBX_PileWeight As ComboBox
    Friend WithEvents PNL_Location As Panel
    Friend WithEvents LBL_X As Label
    Friend WithEvents TXT_X As TextBox
    Friend WithEvents LBL_YUnit As Label
    Friend WithEvents LBL_Y As Label
    Friend WithEvents TXT_Y As TextBox
    Friend WithEvents LBL_XUnit As Label
    Friend WithEvents COL_IsActive As DataGridViewCheckBoxColumn
    Friend WithEvents COL_Fz As DataGridViewTextBoxColumn
    Friend WithEvents COL_Fx As DataGridViewTextBoxColumn
    Friend WithEvents COL_Fy As DataGridViewTextBoxColumn
    Friend WithEvents COL_Mxx As DataGridViewTextBoxColumn
    Friend WithEvents COL_Myy As DataGridViewTextBoxColumn
    Friend WithEvents LBL_Fy As Label
    Friend WithEvents LBL_FyUnit As Label
    Friend WithEvents TXT_Fyy As TextBox
    Friend WithEvents LBL_My As Label
    Friend WithEvents LBL_MyUnit As Label
    Friend WithEvents TXT_My As TextBox
    Friend WithEvents LBL_Multipliers As Label
    Friend WithEvents CBX_dynamicMultipliers As ComboBox
    Friend WithEvents CHBX_isdynamic As CheckBox
    Friend WithEvents BTN_editTimeHistory As Button
End Class
