<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_MultipleSelect
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    Friend WithEvents FrameSkinner As Elegant.Ui.FormFrameSkinner
    Friend Shadows WithEvents CancelButton As Elegant.Ui.Button
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents ListLabel As System.Windows.Forms.Label
    Friend WithEvents RadioPoints As System.Windows.Forms.RadioButton
    Friend WithEvents RadioLineLoads As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSurcharges As System.Windows.Forms.RadioButton
    Friend WithEvents UnitLabel As System.Windows.Forms.Label
    Friend WithEvents ZTextBox As System.Windows.Forms.TextBox
    Friend WithEvents XLabel As System.Windows.Forms.Label
    Friend WithEvents XTextBox As System.Windows.Forms.TextBox
    Friend WithEvents RadioFootings As System.Windows.Forms.RadioButton
    Friend WithEvents RadioSupports As System.Windows.Forms.RadioButton
    Friend WithEvents ItemList As System.Windows.Forms.ListBox
    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_MultipleSelect))
        Me.HeaderLabel = New System.Windows.Forms.Label()
        Me.ItemList = New System.Windows.Forms.ListBox()
        Me.RadioPoints = New System.Windows.Forms.RadioButton()
        Me.RadioLineLoads = New System.Windows.Forms.RadioButton()
        Me.RadioSurcharges = New System.Windows.Forms.RadioButton()
        Me.ListLabel = New System.Windows.Forms.Label()
        Me.UnitLabel = New System.Windows.Forms.Label()
        Me.ZTextBox = New System.Windows.Forms.TextBox()
        Me.XLabel = New System.Windows.Forms.Label()
        Me.XTextBox = New System.Windows.Forms.TextBox()
        Me.RadioFootings = New System.Windows.Forms.RadioButton()
        Me.RadioSupports = New System.Windows.Forms.RadioButton()
        Me.FrameSkinner = New Elegant.Ui.FormFrameSkinner()
        Me.OkButton = New Elegant.Ui.Button()
        Me.CancelButton = New Elegant.Ui.Button()
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(19, 19)
        Me.HeaderLabel.Name = "lar"
        Me.HeaderLabel.Size = New System.Drawing.Size(827, 77)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "Click the type of item that you want to modify and select one or more features fr" &
    "om the listbox to modify." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Contr" &
    "ol + click to select more than one item)"
        '
        'ItemList
        '
        Me.ItemList.Location = New System.Drawing.Point(882, 331)
        Me.ItemList.Name = "lbb"
        Me.ItemList.Size = New System.Drawing.Size(38, 287)
        Me.ItemList.TabIndex = 1
        '
        'RadioPoints
        '
        Me.RadioPoints.Enabled = False
        Me.RadioPoints.Location = New System.Drawing.Point(27, 305)
        Me.RadioPoints.Name = "las"
        Me.RadioPoints.Size = New System.Drawing.Size(38, 27)
        Me.RadioPoints.TabIndex = 2
        Me.RadioPoints.Text = "Points"
        '
        'RadioLineLoads
        '
        Me.RadioLineLoads.Enabled = False
        Me.RadioLineLoads.Location = New System.Drawing.Point(27, 34)
        Me.RadioLineLoads.Name = "lat"
        Me.RadioLineLoads.Size = New System.Drawing.Size(38, 27)
        Me.RadioLineLoads.TabIndex = 3
        Me.RadioLineLoads.Text = "Line Loads"
        '
        'RadioSurcharges
        '
        Me.RadioSurcharges.Enabled = False
        Me.RadioSurcharges.Location = New System.Drawing.Point(27, 32)
        Me.RadioSurcharges.Name = "lau"
        Me.RadioSurcharges.Size = New System.Drawing.Size(305, 27)
        Me.RadioSurcharges.TabIndex = 4
        Me.RadioSurcharges.Text = "Surface Loads (general)"
        '
        'ListLabel
        '
        Me.ListLabel.Font = New System.Drawing.Font("Arial", 10.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListLabel.Location = New System.Drawing.Point(27, 331)
        Me.ListLabel.Name = "lar"
        Me.ListLabel.Size = New System.Drawing.Size(305, 27)
        Me.ListLabel.TabIndex = 73
        Me.ListLabel.Text = "Vertical load"
        '
        'UnitLabel
        '
        Me.UnitLabel.Location = New System.Drawing.Point(1068, 37)
        Me.UnitLabel.Name = "lav"
        Me.UnitLabel.Size = New System.Drawing.Size(27, 27)
        Me.UnitLabel.TabIndex = 43
        Me.UnitLabel.Text = "Z"
        Me.UnitLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'ZTextBox
        '
        Me.ZTextBox.Enabled = False
        Me.ZTextBox.Location = New System.Drawing.Point(450, 37)
        Me.ZTextBox.Name = "law"
        Me.ZTextBox.Size = New System.Drawing.Size(174, 42)
        Me.ZTextBox.TabIndex = 75
        '
        'XLabel
        '
        Me.XLabel.Location = New System.Drawing.Point(19, 37)
        Me.XLabel.Name = "lax"
        Me.XLabel.Size = New System.Drawing.Size(331, 27)
        Me.XLabel.TabIndex = 76
        Me.XLabel.Text = "Location:  X ="
        Me.XLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'XTextBox
        '
        Me.XTextBox.Enabled = False
        Me.XTextBox.Location = New System.Drawing.Point(364, 37)
        Me.XTextBox.Name = "lay"
        Me.XTextBox.Size = New System.Drawing.Size(174, 42)
        Me.XTextBox.TabIndex = 74
        '
        'RadioFootings
        '
        Me.RadioFootings.Enabled = False
        Me.RadioFootings.Location = New System.Drawing.Point(27, 435)
        Me.RadioFootings.Name = "laz"
        Me.RadioFootings.Size = New System.Drawing.Size(305, 27)
        Me.RadioFootings.TabIndex = 80
        Me.RadioFootings.Text = "Foundations"
        '
        'RadioSupports
        '
        Me.RadioSupports.Enabled = False
        Me.RadioSupports.Location = New System.Drawing.Point(27, 1374)
        Me.RadioSupports.Name = "lba"
        Me.RadioSupports.Size = New System.Drawing.Size(403, 27)
        Me.RadioSupports.TabIndex = 81
        Me.RadioSupports.Text = "Supports"
        '
        'FrameSkinner
        '
        Me.FrameSkinner.Form = Me
        '
        'OkButton
        '
        Me.OkButton.Id = "btnNext"
        Me.OkButton.Location = New System.Drawing.Point(882, 464)
        Me.OkButton.Name = "lap"
        Me.OkButton.Size = New System.Drawing.Size(390, 69)
        Me.OkButton.TabIndex = 256
        Me.OkButton.Text = "Accept"
        '
        'CancelButton
        '
        Me.CancelButton.Id = "btnBack"
        Me.CancelButton.Location = New System.Drawing.Point(169, 464)
        Me.CancelButton.Name = "lao"
        Me.CancelButton.Size = New System.Drawing.Size(390, 69)
        Me.CancelButton.TabIndex = 257
        Me.CancelButton.Text = "Cancel"
        '
        'FRM_MultipleSelect
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(16, 24)
        Me.BackColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(318), BinaryResources.GetInt(319), BinaryResources.GetInt(320))
        Me.ClientSize = New System.Drawing.Size(324, 319)
        Me.Controls.Add(Me.CancelButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.ItemList)
        Me.Controls.Add(Me.RadioSupports)
        Me.Controls.Add(Me.RadioFootings)
        Me.Controls.Add(Me.UnitLabel)
        Me.Controls.Add(Me.ZTextBox)
        Me.Controls.Add(Me.XLabel)
        Me.Controls.Add(Me.XTextBox)
        Me.Controls.Add(Me.ListLabel)
        Me.Controls.Add(Me.RadioSurcharges)
        Me.Controls.Add(Me.RadioLineLoads)
        Me.Controls.Add(Me.RadioPoints)
        Me.Controls.Add(Me.HeaderLabel)
        Me.ForeColor = System.Drawing.Color.FromArgb(BinaryResources.GetInt(67), BinaryResources.GetInt(321), BinaryResources.GetInt(322))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_MultipleSelect"
        Me.ShowInTaskbar = False
        Me.Text = "Points/line loads"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
