<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_DownDragSettings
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
        Me.PnlButtons = New System.Windows.Forms.Panel()
        Me.BtnOk = New Elegant.Ui.Button()
        Me.PnlRight = New System.Windows.Forms.Panel()
        Me.ChkAllStages = New System.Windows.Forms.CheckBox()
        Me.ChkAllSections = New System.Windows.Forms.CheckBox()
        Me.BtnCancel = New Elegant.Ui.Button()
        Me.GrpAnalysis = New System.Windows.Forms.GroupBox()
        Me.CbxAnalysisType = New System.Windows.Forms.ComboBox()
        Me.GrpNeutralZone = New System.Windows.Forms.GroupBox()
        Me.PnlElevation = New System.Windows.Forms.Panel()
        Me.LblElevation = New System.Windows.Forms.Label()
        Me.LblElevationUnit = New System.Windows.Forms.Label()
        Me.TxtElevation = New System.Windows.Forms.TextBox()
        Me.PnlDepth = New System.Windows.Forms.Panel()
        Me.LblDepth = New System.Windows.Forms.Label()
        Me.LblDepthUnit = New System.Windows.Forms.Label()
        Me.TxtDepth = New System.Windows.Forms.TextBox()
        Me.CbxNeutralZone = New System.Windows.Forms.ComboBox()
        Me.GrpPoints = New System.Windows.Forms.GroupBox()
        Me.GridPoints = New System.Windows.Forms.DataGridView()
        Me.ColX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PnlTolerance = New System.Windows.Forms.Panel()
        Me.LblTolerance = New System.Windows.Forms.Label()
        Me.LblToleranceUnit = New System.Windows.Forms.Label()
        Me.TxtTolerance = New System.Windows.Forms.TextBox()
        Me.PnlInitialDepth = New System.Windows.Forms.Panel()
        Me.LblInitialDepth = New System.Windows.Forms.Label()
        Me.LblInitialDepthUnit = New System.Windows.Forms.Label()
        Me.TxtInitialDepth = New System.Windows.Forms.TextBox()
        Me.CbxPointMode = New System.Windows.Forms.ComboBox()
        Me.PnlButtons.SuspendLayout()
        Me.GrpAnalysis.SuspendLayout()
        Me.GrpNeutralZone.SuspendLayout()
        Me.PnlElevation.SuspendLayout()
        Me.PnlDepth.SuspendLayout()
        Me.GrpPoints.SuspendLayout()
        CType(Me.GridPoints, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PnlTolerance.SuspendLayout()
        Me.PnlInitialDepth.SuspendLayout()
        Me.SuspendLayout()
        '
        'PnlButtons
        '
        Me.PnlButtons.Controls.Add(Me.BtnOk)
        Me.PnlButtons.Controls.Add(Me.PnlRight)
        Me.PnlButtons.Controls.Add(Me.ChkAllStages)
        Me.PnlButtons.Controls.Add(Me.ChkAllSections)
        Me.PnlButtons.Controls.Add(Me.BtnCancel)
        Me.PnlButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PnlButtons.Location = New System.Drawing.Point(1, 2076)
        Me.PnlButtons.Name = ChrW(59987)
        Me.PnlButtons.Size = New System.Drawing.Size(2138, 75)
        Me.PnlButtons.TabIndex = 390
        '
        'BtnOk
        '
        Me.BtnOk.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnOk.Id = ChrW(63702)
        Me.BtnOk.Location = New System.Drawing.Point(328, 1)
        Me.BtnOk.Name = ChrW(59251)
        Me.BtnOk.Size = New System.Drawing.Size(312, 75)
        Me.BtnOk.TabIndex = 306
        Me.BtnOk.Text = ChrW(60793)
        '
        'PnlRight
        '
        Me.PnlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.PnlRight.Location = New System.Drawing.Point(1586, 1)
        Me.PnlRight.Name = ChrW(61811)
        Me.PnlRight.Size = New System.Drawing.Size(27, 75)
        Me.PnlRight.TabIndex = 390
        '
        'ChkAllStages
        '
        Me.ChkAllStages.Location = New System.Drawing.Point(1101, 15)
        Me.ChkAllStages.Name = ChrW(59065)
        Me.ChkAllStages.Size = New System.Drawing.Size(36, 68)
        Me.ChkAllStages.TabIndex = 293
        Me.ChkAllStages.Text = ChrW(61968)
        '
        'ChkAllSections
        '
        Me.ChkAllSections.Location = New System.Drawing.Point(18, 2)
        Me.ChkAllSections.Name = ChrW(63717)
        Me.ChkAllSections.Size = New System.Drawing.Size(1519, 68)
        Me.ChkAllSections.TabIndex = 301
        Me.ChkAllSections.Text = ChrW(59974)
        '
        'BtnCancel
        '
        Me.BtnCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.BtnCancel.Id = ChrW(58831)
        Me.BtnCancel.Location = New System.Drawing.Point(2101, 1)
        Me.BtnCancel.Name = ChrW(62168)
        Me.BtnCancel.Size = New System.Drawing.Size(333, 75)
        Me.BtnCancel.TabIndex = 304
        Me.BtnCancel.Text = ChrW(59959)
        '
        'GrpAnalysis
        '
        Me.GrpAnalysis.Controls.Add(Me.CbxAnalysisType)
        Me.GrpAnalysis.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpAnalysis.Location = New System.Drawing.Point(1, 1)
        Me.GrpAnalysis.Name = ChrW(59098)
        Me.GrpAnalysis.Size = New System.Drawing.Size(2138, 262)
        Me.GrpAnalysis.TabIndex = 298
        Me.GrpAnalysis.TabStop = False
        Me.GrpAnalysis.Text = ChrW(57473)
        '
        'CbxAnalysisType
        '
        Me.CbxAnalysisType.Dock = System.Windows.Forms.DockStyle.Top
        Me.CbxAnalysisType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxAnalysisType.FormattingEnabled = False
        Me.CbxAnalysisType.Items.AddRange(New Object() {ChrW(58811), ChrW(57644), ChrW(63612)})
        Me.CbxAnalysisType.Location = New System.Drawing.Point(2, 27)
        Me.CbxAnalysisType.Name = ChrW(62793)
        Me.CbxAnalysisType.Size = New System.Drawing.Size(834, 67)
        Me.CbxAnalysisType.TabIndex = 1
        '
        'GrpNeutralZone
        '
        Me.GrpNeutralZone.Controls.Add(Me.PnlElevation)
        Me.GrpNeutralZone.Controls.Add(Me.PnlDepth)
        Me.GrpNeutralZone.Controls.Add(Me.CbxNeutralZone)
        Me.GrpNeutralZone.Dock = System.Windows.Forms.DockStyle.Top
        Me.GrpNeutralZone.Location = New System.Drawing.Point(1, 262)
        Me.GrpNeutralZone.Name = ChrW(58291)
        Me.GrpNeutralZone.Size = New System.Drawing.Size(2138, 35)
        Me.GrpNeutralZone.TabIndex = 296
        Me.GrpNeutralZone.TabStop = False
        Me.GrpNeutralZone.Text = ChrW(59950)
        Me.GrpNeutralZone.Visible = True
        '
        'PnlElevation
        '
        Me.PnlElevation.Controls.Add(Me.LblElevation)
        Me.PnlElevation.Controls.Add(Me.LblElevationUnit)
        Me.PnlElevation.Controls.Add(Me.TxtElevation)
        Me.PnlElevation.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlElevation.Location = New System.Drawing.Point(2, 332)
        Me.PnlElevation.Name = ChrW(60236)
        Me.PnlElevation.Size = New System.Drawing.Size(834, 43)
        Me.PnlElevation.TabIndex = 3
        Me.PnlElevation.Visible = True
        '
        'LblElevation
        '
        Me.LblElevation.Font = New System.Drawing.Font(ChrW(62344), 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.LblElevation.Location = New System.Drawing.Point(15, 17)
        Me.LblElevation.Name = ChrW(60687)
        Me.LblElevation.Size = New System.Drawing.Size(1098, 14)
        Me.LblElevation.TabIndex = 174
        Me.LblElevation.Text = ChrW(63636)
        Me.LblElevation.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblElevationUnit
        '
        Me.LblElevationUnit.Location = New System.Drawing.Point(1537, 20)
        Me.LblElevationUnit.Name = ChrW(63630)
        Me.LblElevationUnit.Size = New System.Drawing.Size(70, 27)
        Me.LblElevationUnit.TabIndex = 261
        Me.LblElevationUnit.Text = ChrW(63651)
        '
        'TxtElevation
        '
        Me.TxtElevation.Location = New System.Drawing.Point(811, 17)
        Me.TxtElevation.Name = ChrW(59475)
        Me.TxtElevation.Size = New System.Drawing.Size(174, 42)
        Me.TxtElevation.TabIndex = 173
        Me.TxtElevation.Text = ChrW(59314)
        '
        'PnlDepth
        '
        Me.PnlDepth.Controls.Add(Me.LblDepth)
        Me.PnlDepth.Controls.Add(Me.LblDepthUnit)
        Me.PnlDepth.Controls.Add(Me.TxtDepth)
        Me.PnlDepth.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlDepth.Location = New System.Drawing.Point(2, 82)
        Me.PnlDepth.Name = ChrW(59586)
        Me.PnlDepth.Size = New System.Drawing.Size(834, 43)
        Me.PnlDepth.TabIndex = 0
        Me.PnlDepth.Visible = True
        '
        'LblDepth
        '
        Me.LblDepth.Font = New System.Drawing.Font(ChrW(62344), 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.LblDepth.Location = New System.Drawing.Point(15, 17)
        Me.LblDepth.Name = ChrW(57782)
        Me.LblDepth.Size = New System.Drawing.Size(1098, 14)
        Me.LblDepth.TabIndex = 174
        Me.LblDepth.Text = ChrW(60460)
        Me.LblDepth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblDepthUnit
        '
        Me.LblDepthUnit.Location = New System.Drawing.Point(1537, 20)
        Me.LblDepthUnit.Name = ChrW(60167)
        Me.LblDepthUnit.Size = New System.Drawing.Size(70, 27)
        Me.LblDepthUnit.TabIndex = 261
        Me.LblDepthUnit.Text = ChrW(63651)
        '
        'TxtDepth
        '
        Me.TxtDepth.Location = New System.Drawing.Point(811, 17)
        Me.TxtDepth.Name = ChrW(58273)
        Me.TxtDepth.Size = New System.Drawing.Size(174, 42)
        Me.TxtDepth.TabIndex = 173
        Me.TxtDepth.Text = ChrW(59314)
        '
        'CbxNeutralZone
        '
        Me.CbxNeutralZone.Dock = System.Windows.Forms.DockStyle.Top
        Me.CbxNeutralZone.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxNeutralZone.FormattingEnabled = False
        Me.CbxNeutralZone.Items.AddRange(New Object() {ChrW(61477), ChrW(60542)})
        Me.CbxNeutralZone.Location = New System.Drawing.Point(2, 27)
        Me.CbxNeutralZone.Name = ChrW(62961)
        Me.CbxNeutralZone.Size = New System.Drawing.Size(834, 67)
        Me.CbxNeutralZone.TabIndex = 1
        '
        'GrpPoints
        '
        Me.GrpPoints.Controls.Add(Me.GridPoints)
        Me.GrpPoints.Controls.Add(Me.PnlTolerance)
        Me.GrpPoints.Controls.Add(Me.PnlInitialDepth)
        Me.GrpPoints.Controls.Add(Me.CbxPointMode)
        Me.GrpPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GrpPoints.Location = New System.Drawing.Point(1, 352)
        Me.GrpPoints.Name = ChrW(58374)
        Me.GrpPoints.Size = New System.Drawing.Size(2138, 1529)
        Me.GrpPoints.TabIndex = 294
        Me.GrpPoints.TabStop = False
        Me.GrpPoints.Text = ChrW(63334)
        '
        'GridPoints
        '
        Me.GridPoints.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.GridPoints.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColX, Me.ColY})
        Me.GridPoints.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GridPoints.Location = New System.Drawing.Point(2, 33)
        Me.GridPoints.Name = ChrW(59191)
        Me.GridPoints.Size = New System.Drawing.Size(834, 313)
        Me.GridPoints.TabIndex = 3
        '
        'ColX
        '
        Me.ColX.HeaderText = ChrW(62349)
        Me.ColX.Name = ChrW(58782)
        Me.ColX.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColY
        '
        Me.ColY.HeaderText = ChrW(63698)
        Me.ColY.Name = ChrW(60748)
        Me.ColY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ColY.Width = 307
        '
        'PnlTolerance
        '
        Me.PnlTolerance.Controls.Add(Me.LblTolerance)
        Me.PnlTolerance.Controls.Add(Me.LblToleranceUnit)
        Me.PnlTolerance.Controls.Add(Me.TxtTolerance)
        Me.PnlTolerance.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlTolerance.Location = New System.Drawing.Point(2, 332)
        Me.PnlTolerance.Name = ChrW(57453)
        Me.PnlTolerance.Size = New System.Drawing.Size(834, 43)
        Me.PnlTolerance.TabIndex = 15
        '
        'LblTolerance
        '
        Me.LblTolerance.Font = New System.Drawing.Font(ChrW(62344), 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.LblTolerance.Location = New System.Drawing.Point(15, 17)
        Me.LblTolerance.Name = ChrW(57715)
        Me.LblTolerance.Size = New System.Drawing.Size(1098, 14)
        Me.LblTolerance.TabIndex = 174
        Me.LblTolerance.Text = ChrW(60158)
        Me.LblTolerance.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblToleranceUnit
        '
        Me.LblToleranceUnit.Location = New System.Drawing.Point(1537, 20)
        Me.LblToleranceUnit.Name = ChrW(59201)
        Me.LblToleranceUnit.Size = New System.Drawing.Size(70, 27)
        Me.LblToleranceUnit.TabIndex = 261
        Me.LblToleranceUnit.Text = ChrW(63651)
        '
        'TxtTolerance
        '
        Me.TxtTolerance.Location = New System.Drawing.Point(811, 17)
        Me.TxtTolerance.Name = ChrW(58802)
        Me.TxtTolerance.Size = New System.Drawing.Size(174, 42)
        Me.TxtTolerance.TabIndex = 173
        Me.TxtTolerance.Text = ChrW(59314)
        '
        'PnlInitialDepth
        '
        Me.PnlInitialDepth.Controls.Add(Me.LblInitialDepth)
        Me.PnlInitialDepth.Controls.Add(Me.LblInitialDepthUnit)
        Me.PnlInitialDepth.Controls.Add(Me.TxtInitialDepth)
        Me.PnlInitialDepth.Dock = System.Windows.Forms.DockStyle.Top
        Me.PnlInitialDepth.Location = New System.Drawing.Point(2, 82)
        Me.PnlInitialDepth.Name = ChrW(63325)
        Me.PnlInitialDepth.Size = New System.Drawing.Size(834, 43)
        Me.PnlInitialDepth.TabIndex = 2
        '
        'LblInitialDepth
        '
        Me.LblInitialDepth.Font = New System.Drawing.Font(ChrW(62344), 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.LblInitialDepth.Location = New System.Drawing.Point(15, 17)
        Me.LblInitialDepth.Name = ChrW(61781)
        Me.LblInitialDepth.Size = New System.Drawing.Size(1098, 14)
        Me.LblInitialDepth.TabIndex = 174
        Me.LblInitialDepth.Text = ChrW(59492)
        Me.LblInitialDepth.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LblInitialDepthUnit
        '
        Me.LblInitialDepthUnit.Location = New System.Drawing.Point(1537, 20)
        Me.LblInitialDepthUnit.Name = ChrW(62293)
        Me.LblInitialDepthUnit.Size = New System.Drawing.Size(70, 27)
        Me.LblInitialDepthUnit.TabIndex = 261
        Me.LblInitialDepthUnit.Text = ChrW(63651)
        '
        'TxtInitialDepth
        '
        Me.TxtInitialDepth.Location = New System.Drawing.Point(811, 17)
        Me.TxtInitialDepth.Name = ChrW(58563)
        Me.TxtInitialDepth.Size = New System.Drawing.Size(174, 42)
        Me.TxtInitialDepth.TabIndex = 173
        Me.TxtInitialDepth.Text = ChrW(59314)
        '
        'CbxPointMode
        '
        Me.CbxPointMode.Dock = System.Windows.Forms.DockStyle.Top
        Me.CbxPointMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CbxPointMode.FormattingEnabled = False
        Me.CbxPointMode.Items.AddRange(New Object() {ChrW(61739)})
        Me.CbxPointMode.Location = New System.Drawing.Point(2, 27)
        Me.CbxPointMode.Name = ChrW(62948)
        Me.CbxPointMode.Size = New System.Drawing.Size(834, 67)
        Me.CbxPointMode.TabIndex = 0
        '
        'FRM_DownDragSettings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(164, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(2138, 790)
        Me.Controls.Add(Me.GrpPoints)
        Me.Controls.Add(Me.GrpNeutralZone)
        Me.Controls.Add(Me.GrpAnalysis)
        Me.Controls.Add(Me.PnlButtons)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = ChrW(59152)
        Me.ShowIcon = True
        Me.ShowInTaskbar = True
        Me.Text = ChrW(60599)
        Me.PnlButtons.ResumeLayout(True)
        Me.GrpAnalysis.ResumeLayout(True)
        Me.GrpNeutralZone.ResumeLayout(True)
        Me.PnlElevation.ResumeLayout(True)
        Me.PnlElevation.PerformLayout()
        Me.PnlDepth.ResumeLayout(True)
        Me.PnlDepth.PerformLayout()
        Me.GrpPoints.ResumeLayout(True)
        CType(Me.GridPoints, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PnlTolerance.ResumeLayout(True)
        Me.PnlTolerance.PerformLayout()
        Me.PnlInitialDepth.ResumeLayout(True)
        Me.PnlInitialDepth.PerformLayout()
        Me.ResumeLayout(True)

    End Sub
    Friend WithEvents PnlButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnOk As Elegant.Ui.Button
    Friend WithEvents PnlRight As System.Windows.Forms.Panel
    Friend WithEvents ChkAllStages As System.Windows.Forms.CheckBox
    Friend WithEvents ChkAllSections As System.Windows.Forms.CheckBox
    Friend WithEvents BtnCancel As Elegant.Ui.Button
    Friend WithEvents GrpAnalysis As System.Windows.Forms.GroupBox
    Friend WithEvents CbxAnalysisType As System.Windows.Forms.ComboBox
    Friend WithEvents GrpNeutralZone As System.Windows.Forms.GroupBox
    Friend WithEvents CbxNeutralZone As System.Windows.Forms.ComboBox
    Friend WithEvents PnlDepth As System.Windows.Forms.Panel
    Friend WithEvents PnlElevation As System.Windows.Forms.Panel
    Friend WithEvents LblElevation As System.Windows.Forms.Label
    Friend WithEvents LblElevationUnit As System.Windows.Forms.Label
    Friend WithEvents TxtElevation As System.Windows.Forms.TextBox
    Friend WithEvents LblDepth As System.Windows.Forms.Label
    Friend WithEvents LblDepthUnit As System.Windows.Forms.Label
    Friend WithEvents TxtDepth As System.Windows.Forms.TextBox
    Friend WithEvents GrpPoints As System.Windows.Forms.GroupBox
    Friend WithEvents GridPoints As System.Windows.Forms.DataGridView
    Friend WithEvents ColX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CbxPointMode As System.Windows.Forms.ComboBox
    Friend WithEvents PnlTolerance As System.Windows.Forms.Panel
    Friend WithEvents LblTolerance As System.Windows.Forms.Label
    Friend WithEvents LblToleranceUnit As System.Windows.Forms.Label
    Friend WithEvents TxtTolerance As System.Windows.Forms.TextBox
    Friend WithEvents PnlInitialDepth As System.Windows.Forms.Panel
    Friend WithEvents LblInitialDepth As System.Windows.Forms.Label
    Friend WithEvents LblInitialDepthUnit As System.Windows.Forms.Label
    Friend WithEvents TxtInitialDepth As System.Windows.Forms.TextBox
End Class
