<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FRM_ShowcaseSoilProfiles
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
        Me.SoilListGroup = New System.Windows.Forms.GroupBox()
        Me.SoilsListBox = New System.Windows.Forms.ListBox()
        Me.DetailsGroup = New System.Windows.Forms.GroupBox()
        Me.InfoPanel = New System.Windows.Forms.Panel()
        Me.DescriptionLabel = New System.Windows.Forms.Label()
        Me.TypeLabel = New System.Windows.Forms.Label()
        Me.NameLabel = New System.Windows.Forms.Label()
        Me.DividerPanel = New System.Windows.Forms.Panel()
        Me.UnitsPanel = New System.Windows.Forms.Panel()
        Me.BottomUnitLabel = New System.Windows.Forms.Label()
        Me.MiddleUnitLabel = New System.Windows.Forms.Label()
        Me.TopUnitLabel = New System.Windows.Forms.Label()
        Me.HeaderPanel = New System.Windows.Forms.Panel()
        Me.ResultsGroup = New System.Windows.Forms.GroupBox()
        Me.ResultUnitsPanel = New System.Windows.Forms.Panel()
        Me.ResultUnitsTopLabel = New System.Windows.Forms.Label()
        Me.ResultUnitsMiddleLabel = New System.Windows.Forms.Label()
        Me.ResultUnitsBottomLabel = New System.Windows.Forms.Label()
        Me.ResultsHeaderPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.ResultsTopLabel = New System.Windows.Forms.Label()
        Me.ResultsUpperLabel = New System.Windows.Forms.Label()
        Me.ResultsBottomLabel = New System.Windows.Forms.Label()
        Me.PhiValueLabel = New System.Windows.Forms.Label()
        Me.SuValueLabel = New System.Windows.Forms.Label()
        Me.ESoilValueLabel = New System.Windows.Forms.Label()
        Me.MFactorValueLabel = New System.Windows.Forms.Label()
        Me.GammaTotValueLabel = New System.Windows.Forms.Label()
        Me.CohesionValueLabel = New System.Windows.Forms.Label()
        Me.FittedRatioGroup = New System.Windows.Forms.GroupBox()
        Me.FittedRatioValueLabel = New System.Windows.Forms.Label()
        Me.FittedRatioUnitsPanel = New System.Windows.Forms.Panel()
        Me.FittedRatioUnitLabel = New System.Windows.Forms.Label()
        Me.FittedRatioHeaderPanel = New System.Windows.Forms.Panel()
        Me.SoilListGroup.SuspendLayout()
        Me.DetailsGroup.SuspendLayout()
        Me.InfoPanel.SuspendLayout()
        Me.UnitsPanel.SuspendLayout()
        Me.ResultsGroup.SuspendLayout()
        Me.ResultUnitsPanel.SuspendLayout()
        Me.FittedRatioGroup.SuspendLayout()
        Me.FittedRatioUnitsPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'SoilListGroup
        '
        Me.SoilListGroup.Controls.Add(Me.SoilsListBox)
        Me.SoilListGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SoilListGroup.Location = New System.Drawing.Point(1, 1)
        Me.SoilListGroup.Name = "SoilListGroup"
        Me.SoilListGroup.Size = New System.Drawing.Size(313, 2074)
        Me.SoilListGroup.TabIndex = 333
        Me.SoilListGroup.TabStop = True
        Me.SoilListGroup.Text = "Soils"
        '
        'SoilsListBox
        '
        Me.SoilsListBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.SoilsListBox.Location = New System.Drawing.Point(2, 27)
        Me.SoilsListBox.Name = "SoilsListBox"
        Me.SoilsListBox.Size = New System.Drawing.Size(1099, 2137)
        Me.SoilsListBox.TabIndex = 15
        '
        'DetailsGroup
        '
        Me.DetailsGroup.Controls.Add(Me.InfoPanel)
        Me.DetailsGroup.Controls.Add(Me.DividerPanel)
        Me.DetailsGroup.Controls.Add(Me.UnitsPanel)
        Me.DetailsGroup.Controls.Add(Me.HeaderPanel)
        Me.DetailsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.DetailsGroup.Location = New System.Drawing.Point(313, 1)
        Me.DetailsGroup.Name = "DetailsGroup"
        Me.DetailsGroup.Size = New System.Drawing.Size(4611, 300)
        Me.DetailsGroup.TabIndex = 331
        Me.DetailsGroup.TabStop = True
        Me.DetailsGroup.Text = "Modified Soil Train Derived"
        '
        'InfoPanel
        '
        Me.InfoPanel.Controls.Add(Me.DescriptionLabel)
        Me.InfoPanel.Controls.Add(Me.TypeLabel)
        Me.InfoPanel.Controls.Add(Me.NameLabel)
        Me.InfoPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.InfoPanel.Location = New System.Drawing.Point(36, 72)
        Me.InfoPanel.Name = "InfoPanel"
        Me.InfoPanel.Size = New System.Drawing.Size(2073, 307)
        Me.InfoPanel.TabIndex = 71
        '
        'DescriptionLabel
        '
        Me.DescriptionLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DescriptionLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.DescriptionLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.DescriptionLabel.Location = New System.Drawing.Point(1, 290)
        Me.DescriptionLabel.Name = "DescriptionLabel"
        Me.DescriptionLabel.Size = New System.Drawing.Size(2073, 76)
        Me.DescriptionLabel.TabIndex = 71
        '
        'TypeLabel
        '
        Me.TypeLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TypeLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TypeLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TypeLabel.Location = New System.Drawing.Point(1, 76)
        Me.TypeLabel.Name = "TypeLabel"
        Me.TypeLabel.Size = New System.Drawing.Size(2073, 76)
        Me.TypeLabel.TabIndex = 70
        '
        'NameLabel
        '
        Me.NameLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.NameLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.NameLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.NameLabel.Location = New System.Drawing.Point(1, 1)
        Me.NameLabel.Name = "NameLabel"
        Me.NameLabel.Size = New System.Drawing.Size(2073, 76)
        Me.NameLabel.TabIndex = 69
        '
        'DividerPanel
        '
        Me.DividerPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.DividerPanel.Location = New System.Drawing.Point(871, 72)
        Me.DividerPanel.Name = "DividerPanel"
        Me.DividerPanel.Size = New System.Drawing.Size(21, 307)
        Me.DividerPanel.TabIndex = 72
        '
        'UnitsPanel
        '
        Me.UnitsPanel.Controls.Add(Me.BottomUnitLabel)
        Me.UnitsPanel.Controls.Add(Me.MiddleUnitLabel)
        Me.UnitsPanel.Controls.Add(Me.TopUnitLabel)
        Me.UnitsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.UnitsPanel.Location = New System.Drawing.Point(2, 72)
        Me.UnitsPanel.Name = "UnitsPanel"
        Me.UnitsPanel.Size = New System.Drawing.Size(45, 307)
        Me.UnitsPanel.TabIndex = 70
        '
        'BottomUnitLabel
        '
        Me.BottomUnitLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BottomUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.BottomUnitLabel.Location = New System.Drawing.Point(1, 290)
        Me.BottomUnitLabel.Name = "BottomUnitLabel"
        Me.BottomUnitLabel.Size = New System.Drawing.Size(45, 76)
        Me.BottomUnitLabel.TabIndex = 69
        Me.BottomUnitLabel.Text = "Vertical Depth Below Ground Surface (Vertical Elevation Difference)"
        Me.BottomUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'MiddleUnitLabel
        '
        Me.MiddleUnitLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MiddleUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.MiddleUnitLabel.Location = New System.Drawing.Point(1, 76)
        Me.MiddleUnitLabel.Name = "MiddleUnitLabel"
        Me.MiddleUnitLabel.Size = New System.Drawing.Size(45, 76)
        Me.MiddleUnitLabel.TabIndex = 68
        Me.MiddleUnitLabel.Text = "Vertical Depth Below Ground Surface (Vertical Elevation Difference)"
        Me.MiddleUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TopUnitLabel
        '
        Me.TopUnitLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.TopUnitLabel.Location = New System.Drawing.Point(1, 1)
        Me.TopUnitLabel.Name = "TopUnitLabel"
        Me.TopUnitLabel.Size = New System.Drawing.Size(45, 76)
        Me.TopUnitLabel.TabIndex = 16
        Me.TopUnitLabel.Text = "Soil Name"
        Me.TopUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'HeaderPanel
        '
        Me.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.HeaderPanel.Location = New System.Drawing.Point(2, 27)
        Me.HeaderPanel.Name = "HeaderPanel"
        Me.HeaderPanel.Size = New System.Drawing.Size(3347, 21)
        Me.HeaderPanel.TabIndex = 73
        '
        'ResultsGroup
        '
        Me.ResultsGroup.Controls.Add(Me.MFactorValueLabel)
        Me.ResultsGroup.Controls.Add(Me.GammaTotValueLabel)
        Me.ResultsGroup.Controls.Add(Me.CohesionValueLabel)
        Me.ResultsGroup.Controls.Add(Me.PhiValueLabel)
        Me.ResultsGroup.Controls.Add(Me.SuValueLabel)
        Me.ResultsGroup.Controls.Add(Me.ESoilValueLabel)
        Me.ResultsGroup.Controls.Add(Me.ResultUnitsPanel)
        Me.ResultsGroup.Controls.Add(Me.ResultsHeaderPanel)
        Me.ResultsGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultsGroup.Location = New System.Drawing.Point(313, 300)
        Me.ResultsGroup.Name = "ResultsGroup"
        Me.ResultsGroup.Size = New System.Drawing.Size(4611, 1527)
        Me.ResultsGroup.TabIndex = 1
        Me.ResultsGroup.TabStop = True
        Me.ResultsGroup.Text = "Modified Soil Train Used in Modelling"
        '
        'ResultUnitsPanel
        '
        Me.ResultUnitsPanel.Controls.Add(Me.ResultsTopLabel)
        Me.ResultUnitsPanel.Controls.Add(Me.ResultsUpperLabel)
        Me.ResultUnitsPanel.Controls.Add(Me.ResultsBottomLabel)
        Me.ResultUnitsPanel.Controls.Add(Me.ResultUnitsTopLabel)
        Me.ResultUnitsPanel.Controls.Add(Me.ResultUnitsMiddleLabel)
        Me.ResultUnitsPanel.Controls.Add(Me.ResultUnitsBottomLabel)
        Me.ResultUnitsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.ResultUnitsPanel.Location = New System.Drawing.Point(2, 72)
        Me.ResultUnitsPanel.Name = "ResultUnitsPanel"
        Me.ResultUnitsPanel.Size = New System.Drawing.Size(45, 380)
        Me.ResultUnitsPanel.TabIndex = 75
        '
        'ResultUnitsTopLabel
        '
        Me.ResultUnitsTopLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultUnitsTopLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.ResultUnitsTopLabel.Location = New System.Drawing.Point(1, 290)
        Me.ResultUnitsTopLabel.Name = "ResultUnitsTopLabel"
        Me.ResultUnitsTopLabel.Size = New System.Drawing.Size(45, 76)
        Me.ResultUnitsTopLabel.TabIndex = 69
        Me.ResultUnitsTopLabel.Text = "Level"
        Me.ResultUnitsTopLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResultUnitsMiddleLabel
        '
        Me.ResultUnitsMiddleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultUnitsMiddleLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.ResultUnitsMiddleLabel.Location = New System.Drawing.Point(1, 76)
        Me.ResultUnitsMiddleLabel.Name = "ResultUnitsMiddleLabel"
        Me.ResultUnitsMiddleLabel.Size = New System.Drawing.Size(45, 76)
        Me.ResultUnitsMiddleLabel.TabIndex = 68
        Me.ResultUnitsMiddleLabel.Text = "Level"
        Me.ResultUnitsMiddleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResultUnitsBottomLabel
        '
        Me.ResultUnitsBottomLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultUnitsBottomLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.ResultUnitsBottomLabel.Location = New System.Drawing.Point(1, 1)
        Me.ResultUnitsBottomLabel.Name = "ResultUnitsBottomLabel"
        Me.ResultUnitsBottomLabel.Size = New System.Drawing.Size(45, 76)
        Me.ResultUnitsBottomLabel.TabIndex = 16
        Me.ResultUnitsBottomLabel.Text = "Level"
        Me.ResultUnitsBottomLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResultsHeaderPanel
        '
        Me.ResultsHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultsHeaderPanel.Location = New System.Drawing.Point(2, 27)
        Me.ResultsHeaderPanel.Name = "ResultsHeaderPanel"
        Me.ResultsHeaderPanel.Size = New System.Drawing.Size(3347, 21)
        Me.ResultsHeaderPanel.TabIndex = 74
        '
        'OkButton
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.OkButton.Id = "1d767d80-e86e-46d9-87eb-d386880a9c3b"
        Me.OkButton.Location = New System.Drawing.Point(3284, 2081)
        Me.OkButton.Name = "OkButton"
        Me.OkButton.Size = New System.Drawing.Size(379, 172)
        Me.OkButton.TabIndex = 285
        Me.OkButton.Text = "Ok"
        '
        'ResultsTopLabel
        '
        Me.ResultsTopLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultsTopLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.ResultsTopLabel.Location = New System.Drawing.Point(1, 44)
        Me.ResultsTopLabel.Name = "ResultsTopLabel"
        Me.ResultsTopLabel.Size = New System.Drawing.Size(45, 76)
        Me.ResultsTopLabel.TabIndex = 72
        Me.ResultsTopLabel.Text = "Young's Modulus"
        Me.ResultsTopLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResultsUpperLabel
        '
        Me.ResultsUpperLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultsUpperLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.ResultsUpperLabel.Location = New System.Drawing.Point(1, 38)
        Me.ResultsUpperLabel.Name = "ResultsUpperLabel"
        Me.ResultsUpperLabel.Size = New System.Drawing.Size(45, 76)
        Me.ResultsUpperLabel.TabIndex = 71
        Me.ResultsUpperLabel.Text = "Undrained Shear Strength"
        Me.ResultsUpperLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ResultsBottomLabel
        '
        Me.ResultsBottomLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ResultsBottomLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.ResultsBottomLabel.Location = New System.Drawing.Point(1, 362)
        Me.ResultsBottomLabel.Name = "ResultsBottomLabel"
        Me.ResultsBottomLabel.Size = New System.Drawing.Size(45, 76)
        Me.ResultsBottomLabel.TabIndex = 70
        Me.ResultsBottomLabel.Text = "Cohesion"
        Me.ResultsBottomLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PhiValueLabel
        '
        Me.PhiValueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.PhiValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.PhiValueLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.PhiValueLabel.Location = New System.Drawing.Point(871, 389)
        Me.PhiValueLabel.Name = "PhiValueLabel"
        Me.PhiValueLabel.Size = New System.Drawing.Size(4612, 76)
        Me.PhiValueLabel.TabIndex = 77
        '
        'SuValueLabel
        '
        Me.SuValueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.SuValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.SuValueLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.SuValueLabel.Location = New System.Drawing.Point(871, 390)
        Me.SuValueLabel.Name = "SuValueLabel"
        Me.SuValueLabel.Size = New System.Drawing.Size(4612, 76)
        Me.SuValueLabel.TabIndex = 43
        '
        'ESoilValueLabel
        '
        Me.ESoilValueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ESoilValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.ESoilValueLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.ESoilValueLabel.Location = New System.Drawing.Point(871, 72)
        Me.ESoilValueLabel.Name = "ESoilValueLabel"
        Me.ESoilValueLabel.Size = New System.Drawing.Size(4612, 76)
        Me.ESoilValueLabel.TabIndex = 76
        '
        'MFactorValueLabel
        '
        Me.MFactorValueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.MFactorValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.MFactorValueLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.MFactorValueLabel.Location = New System.Drawing.Point(871, 1521)
        Me.MFactorValueLabel.Name = "MFactorValueLabel"
        Me.MFactorValueLabel.Size = New System.Drawing.Size(4612, 76)
        Me.MFactorValueLabel.TabIndex = 80
        '
        'GammaTotValueLabel
        '
        Me.GammaTotValueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.GammaTotValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.GammaTotValueLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.GammaTotValueLabel.Location = New System.Drawing.Point(871, 392)
        Me.GammaTotValueLabel.Name = "GammaTotValueLabel"
        Me.GammaTotValueLabel.Size = New System.Drawing.Size(4612, 76)
        Me.GammaTotValueLabel.TabIndex = 79
        '
        'CohesionValueLabel
        '
        Me.CohesionValueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.CohesionValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.CohesionValueLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CohesionValueLabel.Location = New System.Drawing.Point(871, 309)
        Me.CohesionValueLabel.Name = "CohesionValueLabel"
        Me.CohesionValueLabel.Size = New System.Drawing.Size(4612, 76)
        Me.CohesionValueLabel.TabIndex = 78
        '
        'FittedRatioGroup
        '
        Me.FittedRatioGroup.Controls.Add(Me.FittedRatioValueLabel)
        Me.FittedRatioGroup.Controls.Add(Me.FittedRatioUnitsPanel)
        Me.FittedRatioGroup.Controls.Add(Me.FittedRatioHeaderPanel)
        Me.FittedRatioGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.FittedRatioGroup.Location = New System.Drawing.Point(313, 370)
        Me.FittedRatioGroup.Name = "FittedRatioGroup"
        Me.FittedRatioGroup.Size = New System.Drawing.Size(4611, 375)
        Me.FittedRatioGroup.TabIndex = 363
        Me.FittedRatioGroup.TabStop = True
        Me.FittedRatioGroup.Text = "Fitted Soil Ratio"
        '
        'FittedRatioValueLabel
        '
        Me.FittedRatioValueLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FittedRatioValueLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.FittedRatioValueLabel.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.FittedRatioValueLabel.Location = New System.Drawing.Point(871, 72)
        Me.FittedRatioValueLabel.Name = "FittedRatioValueLabel"
        Me.FittedRatioValueLabel.Size = New System.Drawing.Size(4612, 76)
        Me.FittedRatioValueLabel.TabIndex = 43
        '
        'FittedRatioUnitsPanel
        '
        Me.FittedRatioUnitsPanel.Controls.Add(Me.FittedRatioUnitLabel)
        Me.FittedRatioUnitsPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.FittedRatioUnitsPanel.Location = New System.Drawing.Point(2, 72)
        Me.FittedRatioUnitsPanel.Name = "FittedRatioUnitsPanel"
        Me.FittedRatioUnitsPanel.Size = New System.Drawing.Size(45, 362)
        Me.FittedRatioUnitsPanel.TabIndex = 75
        '
        'FittedRatioUnitLabel
        '
        Me.FittedRatioUnitLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FittedRatioUnitLabel.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!)
        Me.FittedRatioUnitLabel.Location = New System.Drawing.Point(1, 1)
        Me.FittedRatioUnitLabel.Name = "FittedRatioUnitLabel"
        Me.FittedRatioUnitLabel.Size = New System.Drawing.Size(45, 76)
        Me.FittedRatioUnitLabel.TabIndex = 16
        Me.FittedRatioUnitLabel.Text = "Ratio"
        Me.FittedRatioUnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FittedRatioHeaderPanel
        '
        Me.FittedRatioHeaderPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.FittedRatioHeaderPanel.Location = New System.Drawing.Point(2, 27)
        Me.FittedRatioHeaderPanel.Name = "FittedRatioHeaderPanel"
        Me.FittedRatioHeaderPanel.Size = New System.Drawing.Size(3347, 21)
        Me.FittedRatioHeaderPanel.TabIndex = 74
        '
        'FRM_ShowcaseSoilProfiles
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(318, 319, 320)
        Me.ClientSize = New System.Drawing.Size(3290, 2074)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.FittedRatioGroup)
        Me.Controls.Add(Me.ResultsGroup)
        Me.Controls.Add(Me.DetailsGroup)
        Me.Controls.Add(Me.SoilListGroup)
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FRM_ShowcaseSoilProfiles"
        Me.ShowIcon = True
        Me.Text = "Input Soil Parameter Review"
        Me.SoilListGroup.ResumeLayout(True)
        Me.DetailsGroup.ResumeLayout(True)
        Me.InfoPanel.ResumeLayout(True)
        Me.UnitsPanel.ResumeLayout(True)
        Me.ResultsGroup.ResumeLayout(True)
        Me.ResultUnitsPanel.ResumeLayout(True)
        Me.FittedRatioGroup.ResumeLayout(True)
        Me.FittedRatioUnitsPanel.ResumeLayout(True)
        Me.ResumeLayout(True)

    End Sub

    Friend WithEvents SoilListGroup As System.Windows.Forms.GroupBox
    Friend WithEvents SoilsListBox As System.Windows.Forms.ListBox
    Friend WithEvents DetailsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents MiddleUnitLabel As System.Windows.Forms.Label
    Friend WithEvents TopUnitLabel As System.Windows.Forms.Label
    Friend WithEvents ResultsGroup As System.Windows.Forms.GroupBox
    Friend WithEvents InfoPanel As System.Windows.Forms.Panel
    Friend WithEvents DescriptionLabel As System.Windows.Forms.Label
    Friend WithEvents TypeLabel As System.Windows.Forms.Label
    Friend WithEvents NameLabel As System.Windows.Forms.Label
    Friend WithEvents UnitsPanel As System.Windows.Forms.Panel
    Friend WithEvents BottomUnitLabel As System.Windows.Forms.Label
    Friend WithEvents DividerPanel As System.Windows.Forms.Panel
    Friend WithEvents HeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents ResultUnitsPanel As System.Windows.Forms.Panel
    Friend WithEvents ResultUnitsTopLabel As System.Windows.Forms.Label
    Friend WithEvents ResultUnitsMiddleLabel As System.Windows.Forms.Label
    Friend WithEvents ResultUnitsBottomLabel As System.Windows.Forms.Label
    Friend WithEvents ResultsHeaderPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents MFactorValueLabel As System.Windows.Forms.Label
    Friend WithEvents GammaTotValueLabel As System.Windows.Forms.Label
    Friend WithEvents CohesionValueLabel As System.Windows.Forms.Label
    Friend WithEvents PhiValueLabel As System.Windows.Forms.Label
    Friend WithEvents SuValueLabel As System.Windows.Forms.Label
    Friend WithEvents ESoilValueLabel As System.Windows.Forms.Label
    Friend WithEvents ResultsTopLabel As System.Windows.Forms.Label
    Friend WithEvents ResultsUpperLabel As System.Windows.Forms.Label
    Friend WithEvents ResultsBottomLabel As System.Windows.Forms.Label
    Friend WithEvents FittedRatioGroup As System.Windows.Forms.GroupBox
    Friend WithEvents FittedRatioValueLabel As System.Windows.Forms.Label
    Friend WithEvents FittedRatioUnitsPanel As System.Windows.Forms.Panel
    Friend WithEvents FittedRatioUnitLabel As System.Windows.Forms.Label
    Friend WithEvents FittedRatioHeaderPanel As System.Windows.Forms.Panel
End Class
