<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_SlabSections
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_SlabSections))
        Me.PnlHeader = New System.Windows.Forms.Panel()
        Me.TxtName = New System.Windows.Forms.TextBox()
        Me.LblName = New System.Windows.Forms.Label()
        Me.PnlFooter = New System.Windows.Forms.Panel()
        Me.BtnOk = New Elegant.Ui.Button()
        Me.BtnCancel = New Elegant.Ui.Button()
        Me.PnlBody = New System.Windows.Forms.Panel()
        Me.GrpSections = New System.Windows.Forms.GroupBox()
        Me.LstSections = New System.Windows.Forms.ListBox()
        Me.BtnNew = New Elegant.Ui.Button()
        Me.BtnDelete = New Elegant.Ui.Button()
        Me.PnlDetails = New System.Windows.Forms.Panel()
        Me.GrpShapes = New System.Windows.Forms.GroupBox()
        Me.LblTopRebarTitle = New System.Windows.Forms.Label()
        Me.CbxTopRebar = New System.Windows.Forms.ComboBox()
        Me.CbxBottomRebar = New System.Windows.Forms.ComboBox()
        Me.LblBottomRebarTitle = New System.Windows.Forms.Label()
        Me.LblTopRebarCaption = New System.Windows.Forms.Label()
        Me.LblBottomRebarCaption = New System.Windows.Forms.Label()
        Me.GrpDimensions = New System.Windows.Forms.GroupBox()
        Me.PnlHeightInput = New System.Windows.Forms.Panel()
        Me.LblHeight = New System.Windows.Forms.Label()
        Me.TxtHeight = New System.Windows.Forms.TextBox()
        Me.LblUnitHeight = New System.Windows.Forms.Label()
        Me.PnlWidthInput = New System.Windows.Forms.Panel()
        Me.BtnPickWidth = New System.Windows.Forms.Button()
        Me.TxtWidth = New System.Windows.Forms.TextBox()
        Me.LblWidth = New System.Windows.Forms.Label()
        Me.LblUnitWidth = New System.Windows.Forms.Label()
        Me.PicSectionDiagram = New System.Windows.Forms.PictureBox()
        Me.GrpMaterials = New System.Windows.Forms.GroupBox()
        Me.LblMaterialsTitle = New System.Windows.Forms.Label()
        Me.CbxRebarGrade = New System.Windows.Forms.ComboBox()
        Me.LblRebarGrade = New System.Windows.Forms.Label()
        Me.CbxConcreteGrade = New System.Windows.Forms.ComboBox()
        Me.CbxRebarMaterial = New System.Windows.Forms.ComboBox()
        Me.LblRebarUnit = New System.Windows.Forms.Label()
        Me.CbxConcreteMaterial = New System.Windows.Forms.ComboBox()
        Me.LblConcreteMaterial = New System.Windows.Forms.Label()
        Me.LblConcreteUnit = New System.Windows.Forms.Label()
        Me.LblGradeTitle = New System.Windows.Forms.Label()
        Me.ValidationErrors = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.PnlHeader.SuspendLayout()
        Me.PnlFooter.SuspendLayout()
        Me.PnlBody.SuspendLayout()
        Me.GrpSections.SuspendLayout()
        Me.PnlDetails.SuspendLayout()
        Me.GrpShapes.SuspendLayout()
        Me.GrpDimensions.SuspendLayout()
        Me.PnlHeightInput.SuspendLayout()
        Me.PnlWidthInput.SuspendLayout()
        CType(Me.PicSectionDiagram, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GrpMaterials.SuspendLayout()
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'PnlHeader
        '
        Me.PnlHeader.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.PnlHeader.Controls.Add(Me.TxtName)
        Me.PnlHeader.Controls.Add(Me.LblName)
        Me.PnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlHeader.Location = New System.Drawing.Point(1105, 0)
        Me.PnlHeader.Name = "Panel8"
        Me.PnlHeader.Size = New System.Drawing.Size(2649, 71)
        Me.PnlHeader.TabIndex = 410
        '
        'TxtName
        '
        Me.TxtName.Location = New System.Drawing.Point(390, 1)
        Me.TxtName.Name = "txt_Name"
        Me.TxtName.Size = New System.Drawing.Size(884, 42)
        Me.TxtName.TabIndex = 18
        '
        'LblName
        '
        Me.LblName.Location = New System.Drawing.Point(27, 3)
        Me.LblName.Name = "Label43"
        Me.LblName.Size = New System.Drawing.Size(37, 27)
        Me.LblName.TabIndex = 19
        Me.LblName.Text = "Label7"
        '
        'PnlFooter
        '
        Me.PnlFooter.Controls.Add(Me.BtnOk)
        Me.PnlFooter.Controls.Add(Me.BtnCancel)
        Me.PnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlFooter.Location = New System.Drawing.Point(0, 1104)
        Me.PnlFooter.Name = "Panel9"
        Me.PnlFooter.Size = New System.Drawing.Size(383, 81)
        Me.PnlFooter.TabIndex = 350
        '
        'BtnOk
        '
        Me.BtnOk.Id = "Ribbon.BTNOk.Id"
        Me.BtnOk.Location = New System.Drawing.Point(2629, 0)
        Me.BtnOk.Name = "BTNOk"
        Me.BtnOk.Size = New System.Drawing.Size(379, 79)
        Me.BtnOk.TabIndex = 332
        Me.BtnOk.Text = "Ribbon.BTNOk"
        '
        'BtnCancel
        '
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnCancel.Id = "Ribbon.BTNCancel.Id"
        Me.BtnCancel.Location = New System.Drawing.Point(2650, 0)
        Me.BtnCancel.Name = "BTNCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(379, 81)
        Me.BtnCancel.TabIndex = 312
        Me.BtnCancel.Text = "Ribbon.BTNCancel"
        '
        'PnlBody
        '
        Me.PnlBody.Controls.Add(Me.GrpSections)
        Me.PnlBody.Dock = System.Windows.Forms.DockStyle.Left
        Me.PnlBody.Location = New System.Drawing.Point(0, 0)
        Me.PnlBody.Name = "Panel11"
        Me.PnlBody.Size = New System.Drawing.Size(1105, 1104)
        Me.PnlBody.TabIndex = 389
        '
        'GrpSections
        '
        Me.GrpSections.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.GrpSections.Controls.Add(Me.LstSections)
        Me.GrpSections.Controls.Add(Me.BtnNew)
        Me.GrpSections.Controls.Add(Me.BtnDelete)
        Me.GrpSections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpSections.Location = New System.Drawing.Point(0, 0)
        Me.GrpSections.Name = "GroupBox1"
        Me.GrpSections.Size = New System.Drawing.Size(1105, 1104)
        Me.GrpSections.TabIndex = 312
        Me.GrpSections.TabStop = False
        Me.GrpSections.Text = "Ribbon.GroupBox1"
        '
        'LstSections
        '
        Me.LstSections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LstSections.Location = New System.Drawing.Point(3, 27)
        Me.LstSections.Name = "LST_ConcreteSections"
        Me.LstSections.Size = New System.Drawing.Size(44, 469)
        Me.LstSections.TabIndex = 5
        '
        'BtnNew
        '
        Me.BtnNew.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnNew.Id = "Ribbon.BTNNew.Id"
        Me.BtnNew.Location = New System.Drawing.Point(3, 873)
        Me.BtnNew.Name = "BTNNew"
        Me.BtnNew.Size = New System.Drawing.Size(44, 77)
        Me.BtnNew.TabIndex = 17
        Me.BtnNew.Text = "Ribbon.BTNNew"
        Me.BtnNew.WordWrap = True
        '
        'BtnDelete
        '
        Me.BtnDelete.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BtnDelete.Id = "Ribbon.BTNdelete.Id"
        Me.BtnDelete.Location = New System.Drawing.Point(3, 1542)
        Me.BtnDelete.Name = "BTNdelete"
        Me.BtnDelete.Size = New System.Drawing.Size(44, 77)
        Me.BtnDelete.TabIndex = 18
        Me.BtnDelete.Text = "Ribbon.BTNdelete"
        Me.BtnDelete.WordWrap = True
        '
        'PnlDetails
        '
        Me.PnlDetails.Controls.Add(Me.GrpShapes)
        Me.PnlDetails.Controls.Add(Me.GrpDimensions)
        Me.PnlDetails.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDetails.Location = New System.Drawing.Point(1105, 897)
        Me.PnlDetails.Name = "Panel5"
        Me.PnlDetails.Size = New System.Drawing.Size(2649, 1098)
        Me.PnlDetails.TabIndex = 359
        '
        'GrpShapes
        '
        Me.GrpShapes.Controls.Add(Me.LblTopRebarTitle)
        Me.GrpShapes.Controls.Add(Me.CbxTopRebar)
        Me.GrpShapes.Controls.Add(Me.CbxBottomRebar)
        Me.GrpShapes.Controls.Add(Me.LblBottomRebarTitle)
        Me.GrpShapes.Controls.Add(Me.LblTopRebarCaption)
        Me.GrpShapes.Controls.Add(Me.LblBottomRebarCaption)
        Me.GrpShapes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpShapes.Location = New System.Drawing.Point(0, 371)
        Me.GrpShapes.Name = "GroupBox2"
        Me.GrpShapes.Size = New System.Drawing.Size(2649, 410)
        Me.GrpShapes.TabIndex = 897
        Me.GrpShapes.TabStop = False
        Me.GrpShapes.Text = "Reinforcement"
        '
        'LblTopRebarTitle
        '
        Me.LblTopRebarTitle.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblTopRebarTitle.Location = New System.Drawing.Point(359, 301)
        Me.LblTopRebarTitle.Name = "Label4"
        Me.LblTopRebarTitle.Size = New System.Drawing.Size(173, 14)
        Me.LblTopRebarTitle.TabIndex = 32
        Me.LblTopRebarTitle.Text = "Ribbon.SteelShapeType"
        '
        'CbxTopRebar
        '
        Me.CbxTopRebar.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.CbxTopRebar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxTopRebar.Location = New System.Drawing.Point(322, 263)
        Me.CbxTopRebar.Name = "CBX_Ry"
        Me.CbxTopRebar.Size = New System.Drawing.Size(390, 67)
        Me.CbxTopRebar.TabIndex = 1517
        '
        'CbxBottomRebar
        '
        Me.CbxBottomRebar.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.CbxBottomRebar.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxBottomRebar.Location = New System.Drawing.Point(322, 73)
        Me.CbxBottomRebar.Name = "CBX_Rx"
        Me.CbxBottomRebar.Size = New System.Drawing.Size(390, 67)
        Me.CbxBottomRebar.TabIndex = 446
        '
        'LblBottomRebarTitle
        '
        Me.LblBottomRebarTitle.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblBottomRebarTitle.Location = New System.Drawing.Point(359, 76)
        Me.LblBottomRebarTitle.Name = "Label23"
        Me.LblBottomRebarTitle.Size = New System.Drawing.Size(173, 28)
        Me.LblBottomRebarTitle.TabIndex = 1582
        Me.LblBottomRebarTitle.Text = "Ribbon.SteelShapeType"
        '
        'LblTopRebarCaption
        '
        Me.LblTopRebarCaption.AutoSize = True
        Me.LblTopRebarCaption.Location = New System.Drawing.Point(26, 301)
        Me.LblTopRebarCaption.Name = "Label22"
        Me.LblTopRebarCaption.Size = New System.Drawing.Size(296, 24)
        Me.LblTopRebarCaption.TabIndex = 1
        Me.LblTopRebarCaption.Text = "Ribbon.BOTTOM_REINFORCEMENT"
        '
        'LblBottomRebarCaption
        '
        Me.LblBottomRebarCaption.AutoSize = True
        Me.LblBottomRebarCaption.Location = New System.Drawing.Point(26, 75)
        Me.LblBottomRebarCaption.Name = "Label21"
        Me.LblBottomRebarCaption.Size = New System.Drawing.Size(296, 24)
        Me.LblBottomRebarCaption.TabIndex = 0
        Me.LblBottomRebarCaption.Text = "Ribbon.TOP_REINFORCEMENT"
        '
        'GrpDimensions
        '
        Me.GrpDimensions.Controls.Add(Me.PnlHeightInput)
        Me.GrpDimensions.Controls.Add(Me.PnlWidthInput)
        Me.GrpDimensions.Controls.Add(Me.PicSectionDiagram)
        Me.GrpDimensions.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpDimensions.Location = New System.Drawing.Point(0, 0)
        Me.GrpDimensions.Name = "GroupBox4"
        Me.GrpDimensions.Size = New System.Drawing.Size(2649, 371)
        Me.GrpDimensions.TabIndex = 892
        Me.GrpDimensions.TabStop = False
        Me.GrpDimensions.Text = "Geometry"
        '
        'PnlHeightInput
        '
        Me.PnlHeightInput.Controls.Add(Me.LblHeight)
        Me.PnlHeightInput.Controls.Add(Me.TxtHeight)
        Me.PnlHeightInput.Controls.Add(Me.LblUnitHeight)
        Me.PnlHeightInput.Location = New System.Drawing.Point(23, 43)
        Me.PnlHeightInput.Name = "Panel3"
        Me.PnlHeightInput.Size = New System.Drawing.Size(36, 69)
        Me.PnlHeightInput.TabIndex = 310
        '
        'LblHeight
        '
        Me.LblHeight.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblHeight.Location = New System.Drawing.Point(3, 1)
        Me.LblHeight.Name = "Label19"
        Me.LblHeight.Size = New System.Drawing.Size(70, 27)
        Me.LblHeight.TabIndex = 364
        Me.LblHeight.Text = "Ribbon.Label19"
        Me.LblHeight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TxtHeight
        '
        Me.TxtHeight.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.TxtHeight.Location = New System.Drawing.Point(257, 1)
        Me.TxtHeight.Name = "txt_Hf"
        Me.TxtHeight.Size = New System.Drawing.Size(174, 42)
        Me.TxtHeight.TabIndex = 297
        Me.TxtHeight.Text = "Ribbon.Punch5"
        '
        'LblUnitHeight
        '
        Me.LblUnitHeight.Location = New System.Drawing.Point(359, 3)
        Me.LblUnitHeight.Name = "Label26"
        Me.LblUnitHeight.Size = New System.Drawing.Size(70, 27)
        Me.LblUnitHeight.TabIndex = 458
        Me.LblUnitHeight.Text = "Ribbon.Label26"
        '
        'PnlWidthInput
        '
        Me.PnlWidthInput.Controls.Add(Me.BtnPickWidth)
        Me.PnlWidthInput.Controls.Add(Me.TxtWidth)
        Me.PnlWidthInput.Controls.Add(Me.LblWidth)
        Me.PnlWidthInput.Controls.Add(Me.LblUnitWidth)
        Me.PnlWidthInput.Location = New System.Drawing.Point(23, 290)
        Me.PnlWidthInput.Name = "Panel2"
        Me.PnlWidthInput.Size = New System.Drawing.Size(894, 75)
        Me.PnlWidthInput.TabIndex = 1082
        '
        'BtnPickWidth
        '
        Me.BtnPickWidth.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.BtnPickWidth.Location = New System.Drawing.Point(35, 2)
        Me.BtnPickWidth.Name = "Button1"
        Me.BtnPickWidth.Size = New System.Drawing.Size(73, 68)
        Me.BtnPickWidth.TabIndex = 33
        Me.BtnPickWidth.Text = "Ribbon.HeadStaComp"
        Me.BtnPickWidth.UseVisualStyleBackColor = False
        Me.BtnPickWidth.Visible = False
        '
        'TxtWidth
        '
        Me.TxtWidth.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        Me.TxtWidth.Location = New System.Drawing.Point(256, 15)
        Me.TxtWidth.Name = "TXT_C"
        Me.TxtWidth.Size = New System.Drawing.Size(174, 42)
        Me.TxtWidth.TabIndex = 310
        Me.TxtWidth.Text = "Ribbon.Punch5"
        '
        'LblWidth
        '
        Me.LblWidth.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LblWidth.Location = New System.Drawing.Point(16, 15)
        Me.LblWidth.Name = "Label20"
        Me.LblWidth.Size = New System.Drawing.Size(70, 27)
        Me.LblWidth.TabIndex = 874
        Me.LblWidth.Text = "Ribbon.Label20"
        Me.LblWidth.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblUnitWidth
        '
        Me.LblUnitWidth.Location = New System.Drawing.Point(389, 17)
        Me.LblUnitWidth.Name = "Label3"
        Me.LblUnitWidth.Size = New System.Drawing.Size(70, 27)
        Me.LblUnitWidth.TabIndex = 871
        Me.LblUnitWidth.Text = "Ribbon.Label26"
        '
        'PicSectionDiagram
        '
        Me.PicSectionDiagram.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PicSectionDiagram.Location = New System.Drawing.Point(1518, 66)
        Me.PicSectionDiagram.Name = "PictureBox1"
        Me.PicSectionDiagram.Size = New System.Drawing.Size(443, 362)
        Me.PicSectionDiagram.TabIndex = 874
        Me.PicSectionDiagram.TabStop = False
        '
        'GrpMaterials
        '
        Me.GrpMaterials.Controls.Add(Me.LblMaterialsTitle)
        Me.GrpMaterials.Controls.Add(Me.CbxRebarGrade)
        Me.GrpMaterials.Controls.Add(Me.LblRebarGrade)
        Me.GrpMaterials.Controls.Add(Me.CbxConcreteGrade)
        Me.GrpMaterials.Controls.Add(Me.CbxRebarMaterial)
        Me.GrpMaterials.Controls.Add(Me.LblRebarUnit)
        Me.GrpMaterials.Controls.Add(Me.CbxConcreteMaterial)
        Me.GrpMaterials.Controls.Add(Me.LblConcreteMaterial)
        Me.GrpMaterials.Controls.Add(Me.LblConcreteUnit)
        Me.GrpMaterials.Controls.Add(Me.LblGradeTitle)
        Me.GrpMaterials.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpMaterials.Location = New System.Drawing.Point(1105, 71)
        Me.GrpMaterials.Name = "GroupBox3"
        Me.GrpMaterials.Size = New System.Drawing.Size(2649, 458)
        Me.GrpMaterials.TabIndex = 305
        Me.GrpMaterials.TabStop = False
        Me.GrpMaterials.Text = "Materials"
        '
        'LblMaterialsTitle
        '
        Me.LblMaterialsTitle.Location = New System.Drawing.Point(43, 173)
        Me.LblMaterialsTitle.Name = "Label2"
        Me.LblMaterialsTitle.Size = New System.Drawing.Size(359, 14)
        Me.LblMaterialsTitle.TabIndex = 295
        Me.LblMaterialsTitle.Text = "Ribbon.Fc"
        Me.LblMaterialsTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CbxRebarGrade
        '
        Me.CbxRebarGrade.Enabled = False
        Me.CbxRebarGrade.Items.AddRange(New Object() {"", "CBX_FcYieldStress.Items1", "CBX_FcYieldStress.Items2"})
        Me.CbxRebarGrade.Location = New System.Drawing.Point(1549, 258)
        Me.CbxRebarGrade.Name = "CBX_FcYieldStress"
        Me.CbxRebarGrade.Size = New System.Drawing.Size(334, 67)
        Me.CbxRebarGrade.TabIndex = 14
        '
        'LblRebarGrade
        '
        Me.LblRebarGrade.Location = New System.Drawing.Point(82, 68)
        Me.LblRebarGrade.Name = "Label1"
        Me.LblRebarGrade.Size = New System.Drawing.Size(297, 27)
        Me.LblRebarGrade.TabIndex = 312
        Me.LblRebarGrade.Text = "Ribbon.TOP_REINFORCEMENT"
        Me.LblRebarGrade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CbxConcreteGrade
        '
        Me.CbxConcreteGrade.Enabled = False
        Me.CbxConcreteGrade.Items.AddRange(New Object() {"", "CBX_fyYieldStress.Items1", "CBX_fyYieldStress.Items2", "CBX_fyYieldStress.Items3"})
        Me.CbxConcreteGrade.Location = New System.Drawing.Point(1549, 66)
        Me.CbxConcreteGrade.Name = "CBX_fyYieldStress"
        Me.CbxConcreteGrade.Size = New System.Drawing.Size(334, 67)
        Me.CbxConcreteGrade.TabIndex = 28
        '
        'CbxRebarMaterial
        '
        Me.CbxRebarMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxRebarMaterial.FormattingEnabled = True
        Me.CbxRebarMaterial.Location = New System.Drawing.Point(1582, 261)
        Me.CbxRebarMaterial.Name = "CBX_RebarMat"
        Me.CbxRebarMaterial.Size = New System.Drawing.Size(1089, 67)
        Me.CbxRebarMaterial.TabIndex = 332
        '
        'LblRebarUnit
        '
        Me.LblRebarUnit.Location = New System.Drawing.Point(2271, 66)
        Me.LblRebarUnit.Name = "Label10"
        Me.LblRebarUnit.Size = New System.Drawing.Size(37, 27)
        Me.LblRebarUnit.TabIndex = 24
        Me.LblRebarUnit.Text = "Label10"
        '
        'CbxConcreteMaterial
        '
        Me.CbxConcreteMaterial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxConcreteMaterial.FormattingEnabled = True
        Me.CbxConcreteMaterial.Location = New System.Drawing.Point(1582, 69)
        Me.CbxConcreteMaterial.Name = "CBX_ConcMat"
        Me.CbxConcreteMaterial.Size = New System.Drawing.Size(1089, 67)
        Me.CbxConcreteMaterial.TabIndex = 292
        '
        'LblConcreteMaterial
        '
        Me.LblConcreteMaterial.Location = New System.Drawing.Point(822, 67)
        Me.LblConcreteMaterial.Name = "Label5"
        Me.LblConcreteMaterial.Size = New System.Drawing.Size(70, 27)
        Me.LblConcreteMaterial.TabIndex = 22
        Me.LblConcreteMaterial.Text = "Ribbon.Label5"
        Me.LblConcreteMaterial.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LblConcreteUnit
        '
        Me.LblConcreteUnit.Location = New System.Drawing.Point(2109, 173)
        Me.LblConcreteUnit.Name = "Label6"
        Me.LblConcreteUnit.Size = New System.Drawing.Size(37, 27)
        Me.LblConcreteUnit.TabIndex = 21
        Me.LblConcreteUnit.Text = "Label10"
        '
        'LblGradeTitle
        '
        Me.LblGradeTitle.Location = New System.Drawing.Point(1537, 173)
        Me.LblGradeTitle.Name = "Label9"
        Me.LblGradeTitle.Size = New System.Drawing.Size(70, 27)
        Me.LblGradeTitle.TabIndex = 19
        Me.LblGradeTitle.Text = "Ribbon.fy"
        Me.LblGradeTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ValidationErrors
        '
        Me.ValidationErrors.ContainerControl = Me
        '
        'FRM_SlabSections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(383, 1376)
        Me.Controls.Add(Me.PnlDetails)
        Me.Controls.Add(Me.GrpMaterials)
        Me.Controls.Add(Me.PnlHeader)
        Me.Controls.Add(Me.PnlBody)
        Me.Controls.Add(Me.PnlFooter)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SlabSections"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Ribbon.GroupBox1"
        Me.PnlHeader.ResumeLayout(False)
        Me.PnlHeader.PerformLayout()
        Me.PnlFooter.ResumeLayout(False)
        Me.PnlBody.ResumeLayout(False)
        Me.GrpSections.ResumeLayout(False)
        Me.PnlDetails.ResumeLayout(False)
        Me.GrpShapes.ResumeLayout(False)
        Me.GrpShapes.PerformLayout()
        Me.GrpDimensions.ResumeLayout(False)
        Me.PnlHeightInput.ResumeLayout(False)
        Me.PnlHeightInput.PerformLayout()
        Me.PnlWidthInput.ResumeLayout(False)
        Me.PnlWidthInput.PerformLayout()
        CType(Me.PicSectionDiagram, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GrpMaterials.ResumeLayout(False)
        CType(Me.ValidationErrors, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PnlHeader As Panel
    Friend WithEvents TxtName As TextBox
    Friend WithEvents LblName As Label
    Friend WithEvents PnlFooter As Panel
    Friend WithEvents BtnOk As Elegant.Ui.Button
    Friend WithEvents BtnCancel As Elegant.Ui.Button
    Friend WithEvents PnlBody As Panel
    Friend WithEvents GrpSections As GroupBox
    Friend WithEvents LstSections As ListBox
    Friend WithEvents BtnNew As Elegant.Ui.Button
    Friend WithEvents BtnDelete As Elegant.Ui.Button
    Friend WithEvents PnlDetails As Panel
    Friend WithEvents GrpShapes As GroupBox
    Friend WithEvents LblTopRebarTitle As Label
    Friend WithEvents CbxTopRebar As ComboBox
    Friend WithEvents CbxBottomRebar As ComboBox
    Friend WithEvents LblBottomRebarTitle As Label
    Friend WithEvents LblTopRebarCaption As Label
    Friend WithEvents LblBottomRebarCaption As Label
    Friend WithEvents GrpDimensions As GroupBox
    Friend WithEvents PnlHeightInput As Panel
    Friend WithEvents LblHeight As Label
    Friend WithEvents TxtHeight As TextBox
    Friend WithEvents LblUnitHeight As Label
    Friend WithEvents PnlWidthInput As Panel
    Friend WithEvents BtnPickWidth As Button
    Friend WithEvents TxtWidth As TextBox
    Friend WithEvents LblWidth As Label
    Friend WithEvents LblUnitWidth As Label
    Friend WithEvents PicSectionDiagram As PictureBox
    Friend WithEvents GrpMaterials As GroupBox
    Friend WithEvents LblMaterialsTitle As Label
    Friend WithEvents CbxRebarGrade As ComboBox
    Friend WithEvents LblRebarGrade As Label
    Friend WithEvents CbxConcreteGrade As ComboBox
    Friend WithEvents CbxRebarMaterial As ComboBox
    Friend WithEvents LblRebarUnit As Label
    Friend WithEvents CbxConcreteMaterial As ComboBox
    Friend WithEvents LblConcreteMaterial As Label
    Friend WithEvents LblConcreteUnit As Label
    Friend WithEvents LblGradeTitle As Label
    Friend WithEvents ValidationErrors As ErrorProvider
End Class
