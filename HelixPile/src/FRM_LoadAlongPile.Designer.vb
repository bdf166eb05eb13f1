<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LoadAlongPile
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
        Me.PanelBottom = New System.Windows.Forms.Panel()
        Me.LblFlagCaption = New System.Windows.Forms.Label()
        Me.CmbPileWeight = New System.Windows.Forms.ComboBox()
        Me.ChkCopyToAllSections = New System.Windows.Forms.CheckBox()
        Me.BtnOk = New System.Windows.Forms.Button()
        Me.PanelSpacer = New Elegant.Ui.Panel()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.GroupLoadList = New System.Windows.Forms.GroupBox()
        Me.ListLoads = New System.Windows.Forms.ListBox()
        Me.BtnNewLoad = New Elegant.Ui.Button()
        Me.BtnDeleteLoad = New Elegant.Ui.Button()
        Me.GroupLoadDetails = New System.Windows.Forms.GroupBox()
        Me.GroupOptions = New System.Windows.Forms.GroupBox()
        Me.GroupLoadGrid = New System.Windows.Forms.GroupBox()
        Me.GridStages = New System.Windows.Forms.DataGridView()
        Me.ColActive = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColFz = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColFx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColFy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMx = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColMy = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.GroupForces = New System.Windows.Forms.GroupBox()
        Me.LblMyUnit = New System.Windows.Forms.Label()
        Me.LblMyCaption = New System.Windows.Forms.Label()
        Me.TxtFy = New System.Windows.Forms.TextBox()
        Me.LblMxCaption2 = New System.Windows.Forms.Label()
        Me.LblMxUnit = New System.Windows.Forms.Label()
        Me.TxtMy = New System.Windows.Forms.TextBox()
        Me.LblFxCaption2 = New System.Windows.Forms.Label()
        Me.LblMxCaption = New System.Windows.Forms.Label()
        Me.LblFzUnitTop = New System.Windows.Forms.Label()
        Me.LblUnitFx = New System.Windows.Forms.Label()
        Me.TxtMx = New System.Windows.Forms.TextBox()
        Me.TxtFx = New System.Windows.Forms.TextBox()
        Me.LblFxCaption = New System.Windows.Forms.Label()
        Me.LblFzCaption = New System.Windows.Forms.Label()
        Me.TxtFz = New System.Windows.Forms.TextBox()
        Me.ChkIsActive = New System.Windows.Forms.CheckBox()
        Me.ChkApplySameAllStages = New System.Windows.Forms.CheckBox()
        Me.GroupType = New System.Windows.Forms.GroupBox()
        Me.BtnEditHistory = New System.Windows.Forms.Button()
        Me.LblDynamicCaption = New System.Windows.Forms.Label()
        Me.CmbMultiplier = New System.Windows.Forms.ComboBox()
        Me.ChkDynamic = New System.Windows.Forms.CheckBox()
        Me.CmbType = New System.Windows.Forms.ComboBox()
        Me.GroupName = New System.Windows.Forms.GroupBox()
        Me.PanelCoords = New System.Windows.Forms.Panel()
        Me.LblCoordUnitA = New System.Windows.Forms.Label()
        Me.LblCoordUnitB = New System.Windows.Forms.Label()
        Me.TxtCoordX = New System.Windows.Forms.TextBox()
        Me.LblCoordCaption = New System.Windows.Forms.Label()
        Me.LblCoordTitle = New System.Windows.Forms.Label()
        Me.TxtCoordZ = New System.Windows.Forms.TextBox()
        Me.TxtName = New System.Windows.Forms.TextBox()
        Me.ErrorProv = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PanelBottom.SuspendLayout()
        Me.GroupLoadList.SuspendLayout()
        Me.GroupLoadDetails.SuspendLayout()
        Me.GroupOptions.SuspendLayout()
        Me.GroupLoadGrid.SuspendLayout()
        CType(Me.GridStages, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupForces.SuspendLayout()
        Me.GroupType.SuspendLayout()
        Me.GroupName.SuspendLayout()
        Me.PanelCoords.SuspendLayout()
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PanelBottom
        '
        Me.PanelBottom.Controls.Add(Me.LblFlagCaption)
        Me.PanelBottom.Controls.Add(Me.CmbPileWeight)
        Me.PanelBottom.Controls.Add(Me.ChkCopyToAllSections)
        Me.PanelBottom.Controls.Add(Me.BtnOk)
        Me.PanelBottom.Controls.Add(Me.PanelSpacer)
        Me.PanelBottom.Controls.Add(Me.BtnCancel)
        Me.PanelBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelBottom.Location = New System.Drawing.Point(0, 3830)
        Me.PanelBottom.Name = "PanelBottom"
        Me.PanelBottom.Size = New System.Drawing.Size(5159, 77)
        Me.PanelBottom.TabIndex = 2
        '
        'LblFlagCaption
        '
        Me.LblFlagCaption.Location = New System.Drawing.Point(382, 18)
        Me.LblFlagCaption.Name = "LblFlagCaption"
        Me.LblFlagCaption.Size = New System.Drawing.Size(830, 16)
        Me.LblFlagCaption.TabIndex = 298
        Me.LblFlagCaption.Text = "Coordinate system of UI Values"
        Me.LblFlagCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CmbPileWeight
        '
        Me.CmbPileWeight.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbPileWeight.FormattingEnabled = True
        Me.CmbPileWeight.Items.AddRange(New Object() {"Global", "Plate", "Local"})
        Me.CmbPileWeight.Location = New System.Drawing.Point(1546, 5)
        Me.CmbPileWeight.Name = "CmbPileWeight"
        Me.CmbPileWeight.Size = New System.Drawing.Size(1531, 67)
        Me.CmbPileWeight.TabIndex = 390
        '
        'ChkCopyToAllSections
        '
        Me.ChkCopyToAllSections.Location = New System.Drawing.Point(19, 5)
        Me.ChkCopyToAllSections.Name = "ChkCopyToAllSections"
        Me.ChkCopyToAllSections.Size = New System.Drawing.Size(1519, 68)
        Me.ChkCopyToAllSections.TabIndex = 293
        Me.ChkCopyToAllSections.Text = "Include Pile Weight"
        '
        'BtnOk
        '
        Me.BtnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.BtnOk.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnOk.Location = New System.Drawing.Point(4593, 0)
        Me.BtnOk.Name = "BtnOk"
        Me.BtnOk.Size = New System.Drawing.Size(379, 77)
        Me.BtnOk.TabIndex = 260
        Me.BtnOk.Text = "Ok"
        Me.BtnOk.UseVisualStyleBackColor = False
        '
        'PanelSpacer
        '
        Me.PanelSpacer.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelSpacer.Location = New System.Drawing.Point(2811, 0)
        Me.PanelSpacer.Name = "PanelSpacer"
        Me.PanelSpacer.Size = New System.Drawing.Size(66, 77)
        Me.PanelSpacer.TabIndex = 259
        Me.PanelSpacer.Text = "PanelSpacer"
        '
        'BtnCancel
        '
        Me.BtnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnCancel.Location = New System.Drawing.Point(2096, 0)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(379, 77)
        Me.BtnCancel.TabIndex = 173
        Me.BtnCancel.Text = "Cancel"
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'GroupLoadList
        '
        Me.GroupLoadList.Controls.Add(Me.ListLoads)
        Me.GroupLoadList.Controls.Add(Me.BtnNewLoad)
        Me.GroupLoadList.Controls.Add(Me.BtnDeleteLoad)
        Me.GroupLoadList.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupLoadList.Location = New System.Drawing.Point(0, 0)
        Me.GroupLoadList.Name = "GroupLoadList"
        Me.GroupLoadList.Size = New System.Drawing.Size(895, 3830)
        Me.GroupLoadList.TabIndex = 3
        Me.GroupLoadList.TabStop = False
        Me.GroupLoadList.Text = "Load List"
        '
        'ListLoads
        '
        Me.ListLoads.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListLoads.FormattingEnabled = True
        Me.ListLoads.Location = New System.Drawing.Point(3, 16)
        Me.ListLoads.Name = "ListLoads"
        Me.ListLoads.Size = New System.Drawing.Size(1582, 1586)
        Me.ListLoads.TabIndex = 69
        '
        'BtnNewLoad
        '
        Me.BtnNewLoad.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnNewLoad.Id = Nothing
        Me.BtnNewLoad.Location = New System.Drawing.Point(3, 2101)
        Me.BtnNewLoad.Name = "BtnNewLoad"
        Me.BtnNewLoad.Size = New System.Drawing.Size(1582, 258)
        Me.BtnNewLoad.TabIndex = 67
        Me.BtnNewLoad.Text = "New Load"
        Me.BtnNewLoad.WordWrap = True
        '
        'BtnDeleteLoad
        '
        Me.BtnDeleteLoad.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnDeleteLoad.Id = Nothing
        Me.BtnDeleteLoad.Location = New System.Drawing.Point(3, 840)
        Me.BtnDeleteLoad.Name = "BtnDeleteLoad"
        Me.BtnDeleteLoad.Size = New System.Drawing.Size(1582, 258)
        Me.BtnDeleteLoad.TabIndex = 68
        Me.BtnDeleteLoad.Text = "Delete Load"
        Me.BtnDeleteLoad.WordWrap = True
        '
        'GroupLoadDetails
        '
        Me.GroupLoadDetails.Controls.Add(Me.GroupOptions)
        Me.GroupLoadDetails.Controls.Add(Me.GroupType)
        Me.GroupLoadDetails.Controls.Add(Me.GroupName)
        Me.GroupLoadDetails.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupLoadDetails.Enabled = False
        Me.GroupLoadDetails.Location = New System.Drawing.Point(895, 0)
        Me.GroupLoadDetails.Name = "GroupLoadDetails"
        Me.GroupLoadDetails.Size = New System.Drawing.Size(3311, 3830)
        Me.GroupLoadDetails.TabIndex = 4
        Me.GroupLoadDetails.TabStop = False
        Me.GroupLoadDetails.Text = "Load Properties"
        '
        'GroupOptions
        '
        Me.GroupOptions.Controls.Add(Me.GroupLoadGrid)
        Me.GroupOptions.Controls.Add(Me.GroupForces)
        Me.GroupOptions.Controls.Add(Me.ChkIsActive)
        Me.GroupOptions.Controls.Add(Me.ChkApplySameAllStages)
        Me.GroupOptions.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupOptions.Location = New System.Drawing.Point(3, 875)
        Me.GroupOptions.Name = "GroupOptions"
        Me.GroupOptions.Size = New System.Drawing.Size(4610, 1539)
        Me.GroupOptions.TabIndex = 261
        Me.GroupOptions.TabStop = False
        Me.GroupOptions.Text = "Edit Data"
        '
        'GroupLoadGrid
        '
        Me.GroupLoadGrid.Controls.Add(Me.GridStages)
        Me.GroupLoadGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupLoadGrid.Location = New System.Drawing.Point(3, 375)
        Me.GroupLoadGrid.Name = "GroupLoadGrid"
        Me.GroupLoadGrid.Size = New System.Drawing.Size(5160, 311)
        Me.GroupLoadGrid.TabIndex = 261
        Me.GroupLoadGrid.TabStop = False
        Me.GroupLoadGrid.Text = "Static Loads(In Operational Stage)"
        Me.GroupLoadGrid.Visible = False
        '
        'GridStages
        '
        Me.GridStages.AllowUserToAddRows = False
        Me.GridStages.AllowUserToDeleteRows = False
        Me.GridStages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridStages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColActive, Me.ColFz, Me.ColFx, Me.ColFy, Me.ColMx, Me.ColMy})
        Me.GridStages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridStages.Location = New System.Drawing.Point(3, 16)
        Me.GridStages.Name = "GridStages"
        Me.GridStages.RowHeadersWidth = 45
        Me.GridStages.Size = New System.Drawing.Size(2153, 882)
        Me.GridStages.TabIndex = 0
        '
        'ColActive
        '
        Me.ColActive.FalseValue = "False"
        Me.ColActive.HeaderText = "Is Active"
        Me.ColActive.IndeterminateValue = "False"
        Me.ColActive.Name = "ColActive"
        Me.ColActive.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColActive.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.ColActive.TrueValue = "True"
        Me.ColActive.Width = 290
        '
        'ColFz
        '
        Me.ColFz.HeaderText = "F2(Lateral , N)"
        Me.ColFz.Name = "ColFz"
        Me.ColFz.Width = 364
        '
        'ColFx
        '
        Me.ColFx.HeaderText = "F1 (Torsion , N.m)"
        Me.ColFx.Name = "ColFx"
        Me.ColFx.Width = 290
        '
        'ColFy
        '
        Me.ColFy.HeaderText = "F3 (Vertical , N)"
        Me.ColFy.Name = "ColFy"
        Me.ColFy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColFy.Width = 290
        '
        'ColMx
        '
        Me.ColMx.HeaderText = "M1 (Bending , N.m)"
        Me.ColMx.Name = "ColMx"
        '
        'ColMy
        '
        Me.ColMy.HeaderText = "M2 (Bending , N.m)"
        Me.ColMy.Name = "ColMy"
        Me.ColMy.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'GroupForces
        '
        Me.GroupForces.Controls.Add(Me.LblMyUnit)
        Me.GroupForces.Controls.Add(Me.LblMyCaption)
        Me.GroupForces.Controls.Add(Me.TxtFy)
        Me.GroupForces.Controls.Add(Me.LblMxCaption2)
        Me.GroupForces.Controls.Add(Me.LblMxUnit)
        Me.GroupForces.Controls.Add(Me.TxtMy)
        Me.GroupForces.Controls.Add(Me.LblFxCaption2)
        Me.GroupForces.Controls.Add(Me.LblMxCaption)
        Me.GroupForces.Controls.Add(Me.LblFzUnitTop)
        Me.GroupForces.Controls.Add(Me.LblUnitFx)
        Me.GroupForces.Controls.Add(Me.TxtMx)
        Me.GroupForces.Controls.Add(Me.TxtFx)
        Me.GroupForces.Controls.Add(Me.LblFxCaption)
        Me.GroupForces.Controls.Add(Me.LblFzCaption)
        Me.GroupForces.Controls.Add(Me.TxtFz)
        Me.GroupForces.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupForces.ForeColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(11, Byte), Integer))
        Me.GroupForces.Location = New System.Drawing.Point(3, 54)
        Me.GroupForces.Name = "GroupForces"
        Me.GroupForces.Size = New System.Drawing.Size(5160, 312)
        Me.GroupForces.TabIndex = 173
        Me.GroupForces.TabStop = False
        Me.GroupForces.Text = "Load Values"
        '
        'LblMyUnit
        '
        Me.LblMyUnit.Location = New System.Drawing.Point(2101, 80)
        Me.LblMyUnit.Name = "LblMyUnit"
        Me.LblMyUnit.Size = New System.Drawing.Size(331, 16)
        Me.LblMyUnit.TabIndex = 24
        Me.LblMyUnit.Text = "M2                       y  "
        Me.LblMyUnit.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblMyCaption
        '
        Me.LblMyCaption.Location = New System.Drawing.Point(3303, 79)
        Me.LblMyCaption.Name = "LblMyCaption"
        Me.LblMyCaption.Size = New System.Drawing.Size(77, 16)
        Me.LblMyCaption.TabIndex = 25
        Me.LblMyCaption.Text = "  =  "
        Me.LblMyCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtFy
        '
        Me.TxtFy.Location = New System.Drawing.Point(2649, 79)
        Me.TxtFy.Name = "TxtFy"
        Me.TxtFy.Size = New System.Drawing.Size(291, 42)
        Me.TxtFy.TabIndex = 23
        '
        'LblMxCaption2
        '
        Me.LblMxCaption2.Location = New System.Drawing.Point(1361, 80)
        Me.LblMxCaption2.Name = "LblMxCaption2"
        Me.LblMxCaption2.Size = New System.Drawing.Size(342, 16)
        Me.LblMxCaption2.TabIndex = 21
        Me.LblMxCaption2.Text = "M1                         x  "
        Me.LblMxCaption2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblMxUnit
        '
        Me.LblMxUnit.Location = New System.Drawing.Point(1560, 79)
        Me.LblMxUnit.Name = "LblMxUnit"
        Me.LblMxUnit.Size = New System.Drawing.Size(77, 16)
        Me.LblMxUnit.TabIndex = 22
        Me.LblMxUnit.Text = "  =  "
        Me.LblMxUnit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtMy
        '
        Me.TxtMy.Location = New System.Drawing.Point(2097, 79)
        Me.TxtMy.Name = "TxtMy"
        Me.TxtMy.Size = New System.Drawing.Size(291, 42)
        Me.TxtMy.TabIndex = 20
        '
        'LblFxCaption2
        '
        Me.LblFxCaption2.Location = New System.Drawing.Point(1361, 24)
        Me.LblFxCaption2.Name = "LblFxCaption2"
        Me.LblFxCaption2.Size = New System.Drawing.Size(342, 16)
        Me.LblFxCaption2.TabIndex = 18
        Me.LblFxCaption2.Text = "Fz2                          z"
        Me.LblFxCaption2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblMxCaption
        '
        Me.LblMxCaption.Location = New System.Drawing.Point(2101, 24)
        Me.LblMxCaption.Name = "LblMxCaption"
        Me.LblMxCaption.Size = New System.Drawing.Size(331, 16)
        Me.LblMxCaption.TabIndex = 1
        Me.LblMxCaption.Text = "F2                        z  "
        Me.LblMxCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblFzUnitTop
        '
        Me.LblFzUnitTop.Location = New System.Drawing.Point(1560, 23)
        Me.LblFzUnitTop.Name = "LblFzUnitTop"
        Me.LblFzUnitTop.Size = New System.Drawing.Size(77, 16)
        Me.LblFzUnitTop.TabIndex = 19
        Me.LblFzUnitTop.Text = "  =  "
        Me.LblFzUnitTop.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblUnitFx
        '
        Me.LblUnitFx.Location = New System.Drawing.Point(3303, 23)
        Me.LblUnitFx.Name = "LblUnitFx"
        Me.LblUnitFx.Size = New System.Drawing.Size(77, 16)
        Me.LblUnitFx.TabIndex = 4
        Me.LblUnitFx.Text = "  =  "
        Me.LblUnitFx.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtMx
        '
        Me.TxtMx.Location = New System.Drawing.Point(2097, 23)
        Me.TxtMx.Name = "TxtMx"
        Me.TxtMx.Size = New System.Drawing.Size(291, 42)
        Me.TxtMx.TabIndex = 17
        '
        'TxtFx
        '
        Me.TxtFx.Location = New System.Drawing.Point(2649, 23)
        Me.TxtFx.Name = "TxtFx"
        Me.TxtFx.Size = New System.Drawing.Size(291, 42)
        Me.TxtFx.TabIndex = 0
        '
        'LblFxCaption
        '
        Me.LblFxCaption.Location = New System.Drawing.Point(6, 25)
        Me.LblFxCaption.Name = "LblFxCaption"
        Me.LblFxCaption.Size = New System.Drawing.Size(830, 16)
        Me.LblFxCaption.TabIndex = 3
        Me.LblFxCaption.Text = "Fx1                        "
        Me.LblFxCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblFzCaption
        '
        Me.LblFzCaption.Location = New System.Drawing.Point(430, 23)
        Me.LblFzCaption.Name = "LblFzCaption"
        Me.LblFzCaption.Size = New System.Drawing.Size(77, 16)
        Me.LblFzCaption.TabIndex = 5
        Me.LblFzCaption.Text = "  =  "
        Me.LblFzCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TxtFz
        '
        Me.TxtFz.Location = New System.Drawing.Point(374, 23)
        Me.TxtFz.Name = "TxtFz"
        Me.TxtFz.Size = New System.Drawing.Size(291, 42)
        Me.TxtFz.TabIndex = 2
        '
        'ChkIsActive
        '
        Me.ChkIsActive.AutoSize = True
        Me.ChkIsActive.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkIsActive.Location = New System.Drawing.Point(3, 78)
        Me.ChkIsActive.Name = "ChkIsActive"
        Me.ChkIsActive.Size = New System.Drawing.Size(5160, 28)
        Me.ChkIsActive.TabIndex = 18
        Me.ChkIsActive.Text = "Is Active"
        Me.ChkIsActive.UseVisualStyleBackColor = True
        '
        'ChkApplySameAllStages
        '
        Me.ChkApplySameAllStages.AutoSize = True
        Me.ChkApplySameAllStages.Dock = System.Windows.Forms.DockStyle.Top
        Me.ChkApplySameAllStages.Location = New System.Drawing.Point(3, 16)
        Me.ChkApplySameAllStages.Name = "ChkApplySameAllStages"
        Me.ChkApplySameAllStages.Size = New System.Drawing.Size(5160, 28)
        Me.ChkApplySameAllStages.TabIndex = 6
        Me.ChkApplySameAllStages.Text = "Apply Same As Stage  " & Global.Microsoft.VisualBasic.ChrW(8220) & "Environmantal Loads(In 1 No'lu service Stage)" & Global.Microsoft.VisualBasic.ChrW(8221) & ""
        Me.ChkApplySameAllStages.UseVisualStyleBackColor = True
        '
        'GroupType
        '
        Me.GroupType.Controls.Add(Me.BtnEditHistory)
        Me.GroupType.Controls.Add(Me.LblDynamicCaption)
        Me.GroupType.Controls.Add(Me.CmbMultiplier)
        Me.GroupType.Controls.Add(Me.ChkDynamic)
        Me.GroupType.Controls.Add(Me.CmbType)
        Me.GroupType.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupType.Location = New System.Drawing.Point(3, 1089)
        Me.GroupType.Name = "GroupType"
        Me.GroupType.Size = New System.Drawing.Size(4610, 405)
        Me.GroupType.TabIndex = 173
        Me.GroupType.TabStop = False
        Me.GroupType.Text = "Basic Definitions"
        '
        'BtnEditHistory
        '
        Me.BtnEditHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.BtnEditHistory.Location = New System.Drawing.Point(838, 173)
        Me.BtnEditHistory.Name = "BtnEditHistory"
        Me.BtnEditHistory.Size = New System.Drawing.Size(39, 67)
        Me.BtnEditHistory.TabIndex = 173
        Me.BtnEditHistory.Text = "...."
        Me.BtnEditHistory.UseVisualStyleBackColor = False
        Me.BtnEditHistory.Visible = False
        '
        'LblDynamicCaption
        '
        Me.LblDynamicCaption.Location = New System.Drawing.Point(1105, 174)
        Me.LblDynamicCaption.Name = "LblDynamicCaption"
        Me.LblDynamicCaption.Size = New System.Drawing.Size(829, 28)
        Me.LblDynamicCaption.TabIndex = 6
        Me.LblDynamicCaption.Text = "Multiplier for excitation"
        Me.LblDynamicCaption.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LblDynamicCaption.Visible = False
        '
        'CmbMultiplier
        '
        Me.CmbMultiplier.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbMultiplier.FormattingEnabled = True
        Me.CmbMultiplier.Location = New System.Drawing.Point(1544, 173)
        Me.CmbMultiplier.Name = "CmbMultiplier"
        Me.CmbMultiplier.Size = New System.Drawing.Size(829, 67)
        Me.CmbMultiplier.TabIndex = 2
        Me.CmbMultiplier.Visible = False
        '
        'ChkDynamic
        '
        Me.ChkDynamic.AutoSize = True
        Me.ChkDynamic.Location = New System.Drawing.Point(37, 174)
        Me.ChkDynamic.Name = "ChkDynamic"
        Me.ChkDynamic.Size = New System.Drawing.Size(1082, 28)
        Me.ChkDynamic.TabIndex = 0
        Me.ChkDynamic.Text = "Is dynamic excitation"
        Me.ChkDynamic.UseVisualStyleBackColor = True
        '
        'CmbType
        '
        Me.CmbType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CmbType.FormattingEnabled = True
        Me.CmbType.Location = New System.Drawing.Point(37, 25)
        Me.CmbType.Name = "CmbType"
        Me.CmbType.Size = New System.Drawing.Size(1531, 67)
        Me.CmbType.TabIndex = 0
        '
        'GroupName
        '
        Me.GroupName.Controls.Add(Me.PanelCoords)
        Me.GroupName.Controls.Add(Me.TxtName)
        Me.GroupName.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(65, Byte), Integer), CType(CType(11, Byte), Integer))
        Me.GroupName.Location = New System.Drawing.Point(3, 16)
        Me.GroupName.Name = "GroupName"
        Me.GroupName.Size = New System.Drawing.Size(4610, 396)
        Me.GroupName.TabIndex = 260
        Me.GroupName.TabStop = False
        Me.GroupName.Text = "Load Name"
        '
        'PanelCoords
        '
        Me.PanelCoords.Controls.Add(Me.LblCoordUnitA)
        Me.PanelCoords.Controls.Add(Me.LblCoordUnitB)
        Me.PanelCoords.Controls.Add(Me.TxtCoordX)
        Me.PanelCoords.Controls.Add(Me.LblCoordCaption)
        Me.PanelCoords.Controls.Add(Me.LblCoordTitle)
        Me.PanelCoords.Controls.Add(Me.TxtCoordZ)
        Me.PanelCoords.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PanelCoords.Location = New System.Drawing.Point(3, 259)
        Me.PanelCoords.Name = "PanelCoords"
        Me.PanelCoords.Size = New System.Drawing.Size(5160, 76)
        Me.PanelCoords.TabIndex = 0
        Me.PanelCoords.Visible = False
        '
        'LblCoordUnitA
        '
        Me.LblCoordUnitA.Location = New System.Drawing.Point(3295, 18)
        Me.LblCoordUnitA.Name = "LblCoordUnitA"
        Me.LblCoordUnitA.Size = New System.Drawing.Size(77, 16)
        Me.LblCoordUnitA.TabIndex = 23
        Me.LblCoordUnitA.Text = "  =  "
        Me.LblCoordUnitA.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCoordUnitB
        '
        Me.LblCoordUnitB.Location = New System.Drawing.Point(1525, 18)
        Me.LblCoordUnitB.Name = "LblCoordUnitB"
        Me.LblCoordUnitB.Size = New System.Drawing.Size(174, 16)
        Me.LblCoordUnitB.TabIndex = 22
        Me.LblCoordUnitB.Text = "X"
        Me.LblCoordUnitB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtCoordX
        '
        Me.TxtCoordX.Location = New System.Drawing.Point(2097, 5)
        Me.TxtCoordX.Name = "TxtCoordX"
        Me.TxtCoordX.Size = New System.Drawing.Size(291, 42)
        Me.TxtCoordX.TabIndex = 21
        '
        'LblCoordCaption
        '
        Me.LblCoordCaption.Location = New System.Drawing.Point(1519, 5)
        Me.LblCoordCaption.Name = "LblCoordCaption"
        Me.LblCoordCaption.Size = New System.Drawing.Size(77, 16)
        Me.LblCoordCaption.TabIndex = 20
        Me.LblCoordCaption.Text = "  =  "
        Me.LblCoordCaption.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LblCoordTitle
        '
        Me.LblCoordTitle.Location = New System.Drawing.Point(39, 5)
        Me.LblCoordTitle.Name = "LblCoordTitle"
        Me.LblCoordTitle.Size = New System.Drawing.Size(301, 16)
        Me.LblCoordTitle.TabIndex = 5
        Me.LblCoordTitle.Text = "Z"
        Me.LblCoordTitle.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TxtCoordZ
        '
        Me.TxtCoordZ.Location = New System.Drawing.Point(374, 3)
        Me.TxtCoordZ.Name = "TxtCoordZ"
        Me.TxtCoordZ.Size = New System.Drawing.Size(291, 42)
        Me.TxtCoordZ.TabIndex = 4
        '
        'TxtName
        '
        Me.TxtName.Location = New System.Drawing.Point(6, 66)
        Me.TxtName.Name = "TxtName"
        Me.TxtName.Size = New System.Drawing.Size(444, 42)
        Me.TxtName.TabIndex = 0
        '
        'ErrorProv
        '
        Me.ErrorProv.ContainerControl = Me
        '
        'FRM_LoadAlongPile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 27.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(5159, 2273)
        Me.Controls.Add(Me.GroupLoadDetails)
        Me.Controls.Add(Me.GroupLoadList)
        Me.Controls.Add(Me.PanelBottom)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LoadAlongPile"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Width Information"
        Me.PanelBottom.ResumeLayout(False)
        Me.GroupLoadList.ResumeLayout(False)
        Me.GroupLoadDetails.ResumeLayout(False)
        Me.GroupOptions.ResumeLayout(False)
        Me.GroupOptions.PerformLayout()
        Me.GroupLoadGrid.ResumeLayout(False)
        CType(Me.GridStages, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupForces.ResumeLayout(False)
        Me.GroupForces.PerformLayout()
        Me.GroupType.ResumeLayout(False)
        Me.GroupType.PerformLayout()
        Me.GroupName.ResumeLayout(False)
        Me.GroupName.PerformLayout()
        Me.PanelCoords.ResumeLayout(False)
        Me.PanelCoords.PerformLayout()
        CType(Me.ErrorProv, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PanelBottom As System.Windows.Forms.Panel
    Friend WithEvents BtnOk As System.Windows.Forms.Button
    Friend WithEvents PanelSpacer As Elegant.Ui.Panel
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents GroupLoadList As System.Windows.Forms.GroupBox
    Friend WithEvents GroupLoadDetails As System.Windows.Forms.GroupBox
    Friend WithEvents BtnNewLoad As Elegant.Ui.Button
    Friend WithEvents BtnDeleteLoad As Elegant.Ui.Button
    Friend WithEvents ListLoads As System.Windows.Forms.ListBox
    Friend WithEvents GroupName As System.Windows.Forms.GroupBox
    Friend WithEvents TxtName As System.Windows.Forms.TextBox
    Friend WithEvents GroupType As System.Windows.Forms.GroupBox
    Friend WithEvents CmbType As System.Windows.Forms.ComboBox
    Friend WithEvents GroupOptions As System.Windows.Forms.GroupBox
    Friend WithEvents GroupForces As System.Windows.Forms.GroupBox
    Friend WithEvents LblFzCaption As System.Windows.Forms.Label
    Friend WithEvents TxtFx As System.Windows.Forms.TextBox
    Friend WithEvents TxtFz As System.Windows.Forms.TextBox
    Friend WithEvents LblUnitFx As System.Windows.Forms.Label
    Friend WithEvents LblFxCaption As System.Windows.Forms.Label
    Friend WithEvents LblMxCaption As System.Windows.Forms.Label
    Friend WithEvents ChkApplySameAllStages As System.Windows.Forms.CheckBox
    Friend WithEvents ChkIsActive As System.Windows.Forms.CheckBox
    Friend WithEvents GroupLoadGrid As System.Windows.Forms.GroupBox
    Friend WithEvents GridStages As System.Windows.Forms.DataGridView
    Friend WithEvents ErrorProv As System.Windows.Forms.ErrorProvider
    Friend WithEvents ChkCopyToAllSections As System.Windows.Forms.CheckBox
    Friend WithEvents LblFxCaption2 As System.Windows.Forms.Label
    Friend WithEvents LblFzUnitTop As System.Windows.Forms.Label
    Friend WithEvents TxtMx As System.Windows.Forms.TextBox
    Friend WithEvents LblFlagCaption As System.Windows.Forms.Label
    Friend WithEvents CmbPileWeight As System.Windows.Forms.ComboBox
    Friend WithEvents PanelCoords As System.Windows.Forms.Panel
    Friend WithEvents LblCoordTitle As System.Windows.Forms.Label
    Friend WithEvents TxtCoordZ As System.Windows.Forms.TextBox
    Friend WithEvents LblCoordUnitA As System.Windows.Forms.Label
    Friend WithEvents LblCoordUnitB As System.Windows.Forms.Label
    Friend WithEvents TxtCoordX As System.Windows.Forms.TextBox
    Friend WithEvents LblCoordCaption As System.Windows.Forms.Label
    Friend WithEvents ColActive As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColFz As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColFx As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColFy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColMx As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColMy As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LblMyUnit As System.Windows.Forms.Label
    Friend WithEvents LblMyCaption As System.Windows.Forms.Label
    Friend WithEvents TxtFy As System.Windows.Forms.TextBox
    Friend WithEvents LblMxCaption2 As System.Windows.Forms.Label
    Friend WithEvents LblMxUnit As System.Windows.Forms.Label
    Friend WithEvents TxtMy As System.Windows.Forms.TextBox
    Friend WithEvents LblDynamicCaption As System.Windows.Forms.Label
    Friend WithEvents CmbMultiplier As System.Windows.Forms.ComboBox
    Friend WithEvents ChkDynamic As System.Windows.Forms.CheckBox
    Friend WithEvents BtnEditHistory As System.Windows.Forms.Button
End Class
