<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form_spanEdit
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.MainGroup = New System.Windows.Forms.GroupBox()
        Me.PagesGroup = New System.Windows.Forms.GroupBox()
        Me.SectionTabs = New System.Windows.Forms.TabControl()
        Me.NonPrismaticTab = New System.Windows.Forms.TabPage()
        Me.ActionGroup = New System.Windows.Forms.GroupBox()
        Me.FirstHintLabel = New System.Windows.Forms.Label()
        Me.SecondHintLabel = New System.Windows.Forms.Label()
        Me.RemoveRowButton = New System.Windows.Forms.Button()
        Me.AddRowButton = New System.Windows.Forms.Button()
        Me.PagesGrid = New System.Windows.Forms.DataGridView()
        Me.LengthColumn = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TypeColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.SectionColumn = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.PrismaticTab = New System.Windows.Forms.TabPage()
        Me.PrismaticSectionLabel = New System.Windows.Forms.Label()
        Me.PrismaticSectionBox = New System.Windows.Forms.ComboBox()
        Me.SpanTypeGroup = New System.Windows.Forms.GroupBox()
        Me.PrismaticGroup = New System.Windows.Forms.GroupBox()
        Me.EditSectionsButton = New System.Windows.Forms.Button()
        Me.PrismaticLabel = New System.Windows.Forms.Label()
        Me.PrismaticBox = New System.Windows.Forms.ComboBox()
        Me.ContinuityGroup = New System.Windows.Forms.GroupBox()
        Me.ContinuityLabel = New System.Windows.Forms.Label()
        Me.StartContinuityBox = New System.Windows.Forms.ComboBox()
        Me.EndLabel = New System.Windows.Forms.Label()
        Me.EndContinuityBox = New System.Windows.Forms.ComboBox()
        Me.BottomGroup = New System.Windows.Forms.GroupBox()
        Me.ImageGroup = New System.Windows.Forms.GroupBox()
        Me.SpanPicture = New System.Windows.Forms.PictureBox()
        Me.ButtonGroup = New System.Windows.Forms.GroupBox()
        Me.CancelButton = New System.Windows.Forms.Button()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.MainGroup.SuspendLayout()
        Me.PagesGroup.SuspendLayout()
        Me.SectionTabs.SuspendLayout()
        Me.NonPrismaticTab.SuspendLayout()
        Me.ActionGroup.SuspendLayout()
        CType(Me.PagesGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PrismaticTab.SuspendLayout()
        Me.SpanTypeGroup.SuspendLayout()
        Me.PrismaticGroup.SuspendLayout()
        Me.ContinuityGroup.SuspendLayout()
        Me.BottomGroup.SuspendLayout()
        Me.ImageGroup.SuspendLayout()
        CType(Me.SpanPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ButtonGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainGroup
        '
        Me.MainGroup.Controls.Add(Me.PagesGroup)
        Me.MainGroup.Controls.Add(Me.SpanTypeGroup)
        Me.MainGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.MainGroup.Location = New System.Drawing.Point(0, 0)
        Me.MainGroup.Name = ""
        Me.MainGroup.Size = New System.Drawing.Size(3293, 797)
        Me.MainGroup.TabIndex = 24
        Me.MainGroup.TabStop = False
        '
        'PagesGroup
        '
        Me.PagesGroup.Controls.Add(Me.SectionTabs)
        Me.PagesGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.PagesGroup.Location = New System.Drawing.Point(437, 27)
        Me.PagesGroup.Name = ""
        Me.PagesGroup.Size = New System.Drawing.Size(2120, 1572)
        Me.PagesGroup.TabIndex = 15
        Me.PagesGroup.TabStop = False
        Me.PagesGroup.Text = ""
        '
        'SectionTabs
        '
        Me.SectionTabs.Controls.Add(Me.NonPrismaticTab)
        Me.SectionTabs.Controls.Add(Me.PrismaticTab)
        Me.SectionTabs.Dock = System.Windows.Forms.DockStyle.Top
        Me.SectionTabs.Location = New System.Drawing.Point(3, 27)
        Me.SectionTabs.Name = ""
        Me.SectionTabs.SelectedIndex = 0
        Me.SectionTabs.Size = New System.Drawing.Size(3279, 1586)
        Me.SectionTabs.TabIndex = 3
        '
        'NonPrismaticTab
        '
        Me.NonPrismaticTab.Controls.Add(Me.ActionGroup)
        Me.NonPrismaticTab.Controls.Add(Me.PagesGrid)
        Me.NonPrismaticTab.Location = New System.Drawing.Point(15, 68)
        Me.NonPrismaticTab.Name = ""
        Me.NonPrismaticTab.Padding = New System.Windows.Forms.Padding(3)
        Me.NonPrismaticTab.Size = New System.Drawing.Size(3302, 1093)
        Me.NonPrismaticTab.TabIndex = 0
        Me.NonPrismaticTab.Text = ""
        Me.NonPrismaticTab.UseVisualStyleBackColor = True
        '
        'ActionGroup
        '
        Me.ActionGroup.BackColor = System.Drawing.SystemColors.Control
        Me.ActionGroup.Controls.Add(Me.FirstHintLabel)
        Me.ActionGroup.Controls.Add(Me.SecondHintLabel)
        Me.ActionGroup.Controls.Add(Me.RemoveRowButton)
        Me.ActionGroup.Controls.Add(Me.AddRowButton)
        Me.ActionGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionGroup.Location = New System.Drawing.Point(3, 2097)
        Me.ActionGroup.Name = ""
        Me.ActionGroup.Size = New System.Drawing.Size(821, 298)
        Me.ActionGroup.TabIndex = 3
        Me.ActionGroup.TabStop = False
        '
        'FirstHintLabel
        '
        Me.FirstHintLabel.AutoSize = True
        Me.FirstHintLabel.Location = New System.Drawing.Point(3303, 28)
        Me.FirstHintLabel.Name = ""
        Me.FirstHintLabel.Size = New System.Drawing.Size(390, 24)
        Me.FirstHintLabel.TabIndex = 16
        Me.FirstHintLabel.Text = "Position of section change can be edided graphically in scheme!"
        '
        'SecondHintLabel
        '
        Me.SecondHintLabel.AutoSize = True
        Me.SecondHintLabel.Location = New System.Drawing.Point(2619, 81)
        Me.SecondHintLabel.Name = ""
        Me.SecondHintLabel.Size = New System.Drawing.Size(306, 24)
        Me.SecondHintLabel.TabIndex = 15
        Me.SecondHintLabel.Text = "Add and modify section changes"
        '
        'RemoveRowButton
        '
        Me.RemoveRowButton.Location = New System.Drawing.Point(1602, 28)
        Me.RemoveRowButton.Name = ""
        Me.RemoveRowButton.Size = New System.Drawing.Size(310, 69)
        Me.RemoveRowButton.TabIndex = 3
        Me.RemoveRowButton.Text = "Add"
        Me.RemoveRowButton.UseVisualStyleBackColor = True
        '
        'AddRowButton
        '
        Me.AddRowButton.Location = New System.Drawing.Point(846, 28)
        Me.AddRowButton.Name = ""
        Me.AddRowButton.Size = New System.Drawing.Size(310, 69)
        Me.AddRowButton.TabIndex = 2
        Me.AddRowButton.Text = "Delete"
        Me.AddRowButton.UseVisualStyleBackColor = True
        '
        'PagesGrid
        '
        Me.PagesGrid.AllowUserToAddRows = False
        Me.PagesGrid.AllowUserToDeleteRows = False
        Me.PagesGrid.AllowUserToResizeColumns = False
        Me.PagesGrid.AllowUserToResizeRows = False
        Me.PagesGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.PagesGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.PagesGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.LengthColumn, Me.TypeColumn, Me.SectionColumn})
        Me.PagesGrid.Dock = System.Windows.Forms.DockStyle.Top
        Me.PagesGrid.Location = New System.Drawing.Point(3, 3)
        Me.PagesGrid.Name = ""
        Me.PagesGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.PagesGrid.Size = New System.Drawing.Size(821, 1554)
        Me.PagesGrid.TabIndex = 3
        '
        'LengthColumn
        '
        Me.LengthColumn.HeaderText = "Length"
        Me.LengthColumn.Name = ""
        '
        'TypeColumn
        '
        Me.TypeColumn.HeaderText = "to Next"
        Me.TypeColumn.Name = ""
        '
        'SectionColumn
        '
        Me.SectionColumn.HeaderText = "Section id"
        Me.SectionColumn.Name = ""
        '
        'PrismaticTab
        '
        Me.PrismaticTab.BackColor = System.Drawing.SystemColors.Control
        Me.PrismaticTab.Controls.Add(Me.PrismaticSectionLabel)
        Me.PrismaticTab.Controls.Add(Me.PrismaticSectionBox)
        Me.PrismaticTab.Location = New System.Drawing.Point(15, 68)
        Me.PrismaticTab.Name = ""
        Me.PrismaticTab.Padding = New System.Windows.Forms.Padding(3)
        Me.PrismaticTab.Size = New System.Drawing.Size(3302, 1093)
        Me.PrismaticTab.TabIndex = 1
        Me.PrismaticTab.Text = ""
        '
        'PrismaticSectionLabel
        '
        Me.PrismaticSectionLabel.AutoSize = True
        Me.PrismaticSectionLabel.Location = New System.Drawing.Point(1516, 80)
        Me.PrismaticSectionLabel.Name = ""
        Me.PrismaticSectionLabel.Size = New System.Drawing.Size(363, 24)
        Me.PrismaticSectionLabel.TabIndex = 15
        Me.PrismaticSectionLabel.Text = "Select belt section to be substituted"
        Me.PrismaticSectionLabel.UseWaitCursor = True
        '
        'PrismaticSectionBox
        '
        Me.PrismaticSectionBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrismaticSectionBox.FormattingEnabled = True
        Me.PrismaticSectionBox.Location = New System.Drawing.Point(398, 77)
        Me.PrismaticSectionBox.Name = ""
        Me.PrismaticSectionBox.Size = New System.Drawing.Size(287, 67)
        Me.PrismaticSectionBox.TabIndex = 3
        '
        'SpanTypeGroup
        '
        Me.SpanTypeGroup.Controls.Add(Me.PrismaticGroup)
        Me.SpanTypeGroup.Controls.Add(Me.ContinuityGroup)
        Me.SpanTypeGroup.Dock = System.Windows.Forms.DockStyle.Left
        Me.SpanTypeGroup.Location = New System.Drawing.Point(3, 27)
        Me.SpanTypeGroup.Name = ""
        Me.SpanTypeGroup.Size = New System.Drawing.Size(1377, 1572)
        Me.SpanTypeGroup.TabIndex = 24
        Me.SpanTypeGroup.TabStop = False
        '
        'PrismaticGroup
        '
        Me.PrismaticGroup.Controls.Add(Me.EditSectionsButton)
        Me.PrismaticGroup.Controls.Add(Me.PrismaticLabel)
        Me.PrismaticGroup.Controls.Add(Me.PrismaticBox)
        Me.PrismaticGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.PrismaticGroup.Location = New System.Drawing.Point(3, 27)
        Me.PrismaticGroup.Name = ""
        Me.PrismaticGroup.Size = New System.Drawing.Size(418, 2097)
        Me.PrismaticGroup.TabIndex = 26
        Me.PrismaticGroup.TabStop = False
        Me.PrismaticGroup.Text = ""
        '
        'EditSectionsButton
        '
        Me.EditSectionsButton.Location = New System.Drawing.Point(288, 288)
        Me.EditSectionsButton.Name = ""
        Me.EditSectionsButton.Size = New System.Drawing.Size(322, 69)
        Me.EditSectionsButton.TabIndex = 3
        Me.EditSectionsButton.Text = "Modify belt"
        Me.EditSectionsButton.UseVisualStyleBackColor = True
        '
        'PrismaticLabel
        '
        Me.PrismaticLabel.AutoSize = True
        Me.PrismaticLabel.Location = New System.Drawing.Point(79, 73)
        Me.PrismaticLabel.Name = ""
        Me.PrismaticLabel.Size = New System.Drawing.Size(288, 24)
        Me.PrismaticLabel.TabIndex = 0
        Me.PrismaticLabel.Text = "Is belt prismatic?"
        Me.PrismaticLabel.UseWaitCursor = True
        '
        'PrismaticBox
        '
        Me.PrismaticBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PrismaticBox.FormattingEnabled = True
        Me.PrismaticBox.Items.AddRange(New Object() {"No", "Yes"})
        Me.PrismaticBox.Location = New System.Drawing.Point(897, 70)
        Me.PrismaticBox.Name = ""
        Me.PrismaticBox.Size = New System.Drawing.Size(287, 67)
        Me.PrismaticBox.TabIndex = 1
        '
        'ContinuityGroup
        '
        Me.ContinuityGroup.Controls.Add(Me.ContinuityLabel)
        Me.ContinuityGroup.Controls.Add(Me.StartContinuityBox)
        Me.ContinuityGroup.Controls.Add(Me.EndLabel)
        Me.ContinuityGroup.Controls.Add(Me.EndContinuityBox)
        Me.ContinuityGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ContinuityGroup.Location = New System.Drawing.Point(3, 1539)
        Me.ContinuityGroup.Name = ""
        Me.ContinuityGroup.Size = New System.Drawing.Size(418, 389)
        Me.ContinuityGroup.TabIndex = 25
        Me.ContinuityGroup.TabStop = False
        Me.ContinuityGroup.Text = ""
        '
        'ContinuityLabel
        '
        Me.ContinuityLabel.AutoSize = True
        Me.ContinuityLabel.Location = New System.Drawing.Point(79, 304)
        Me.ContinuityLabel.Name = ""
        Me.ContinuityLabel.Size = New System.Drawing.Size(312, 24)
        Me.ContinuityLabel.TabIndex = 16
        Me.ContinuityLabel.Text = "Ending extremity is contineous:"
        Me.ContinuityLabel.UseWaitCursor = True
        '
        'StartContinuityBox
        '
        Me.StartContinuityBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.StartContinuityBox.FormattingEnabled = True
        Me.StartContinuityBox.Items.AddRange(New Object() {"No", "Yes"})
        Me.StartContinuityBox.Location = New System.Drawing.Point(897, 54)
        Me.StartContinuityBox.Name = ""
        Me.StartContinuityBox.Size = New System.Drawing.Size(287, 67)
        Me.StartContinuityBox.TabIndex = 15
        '
        'EndLabel
        '
        Me.EndLabel.AutoSize = True
        Me.EndLabel.Location = New System.Drawing.Point(79, 68)
        Me.EndLabel.Name = ""
        Me.EndLabel.Size = New System.Drawing.Size(331, 24)
        Me.EndLabel.TabIndex = 0
        Me.EndLabel.Text = "Starting extremity is contineous:"
        Me.EndLabel.UseWaitCursor = True
        '
        'EndContinuityBox
        '
        Me.EndContinuityBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.EndContinuityBox.FormattingEnabled = True
        Me.EndContinuityBox.Items.AddRange(New Object() {"No", "Yes"})
        Me.EndContinuityBox.Location = New System.Drawing.Point(897, 66)
        Me.EndContinuityBox.Name = ""
        Me.EndContinuityBox.Size = New System.Drawing.Size(287, 67)
        Me.EndContinuityBox.TabIndex = 1
        '
        'BottomGroup
        '
        Me.BottomGroup.Controls.Add(Me.ImageGroup)
        Me.BottomGroup.Controls.Add(Me.ButtonGroup)
        Me.BottomGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BottomGroup.Location = New System.Drawing.Point(0, 797)
        Me.BottomGroup.Name = ""
        Me.BottomGroup.Size = New System.Drawing.Size(3293, 44)
        Me.BottomGroup.TabIndex = 23
        Me.BottomGroup.TabStop = False
        '
        'ImageGroup
        '
        Me.ImageGroup.Controls.Add(Me.SpanPicture)
        Me.ImageGroup.Dock = System.Windows.Forms.DockStyle.Top
        Me.ImageGroup.Location = New System.Drawing.Point(3, 27)
        Me.ImageGroup.Name = ""
        Me.ImageGroup.Size = New System.Drawing.Size(3304, 1086)
        Me.ImageGroup.TabIndex = 25
        Me.ImageGroup.TabStop = False
        '
        'SpanPicture
        '
        Me.SpanPicture.Dock = System.Windows.Forms.DockStyle.Top
        Me.SpanPicture.Location = New System.Drawing.Point(3, 27)
        Me.SpanPicture.Name = ""
        Me.SpanPicture.Size = New System.Drawing.Size(3305, 294)
        Me.SpanPicture.TabIndex = 0
        Me.SpanPicture.TabStop = False
        '
        'ButtonGroup
        '
        Me.ButtonGroup.Controls.Add(Me.CancelButton)
        Me.ButtonGroup.Controls.Add(Me.OkButton)
        Me.ButtonGroup.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonGroup.Location = New System.Drawing.Point(3, 1088)
        Me.ButtonGroup.Name = ""
        Me.ButtonGroup.Size = New System.Drawing.Size(3304, 304)
        Me.ButtonGroup.TabIndex = 24
        Me.ButtonGroup.TabStop = False
        '
        'CancelButton
        '
        Me.CancelButton.Location = New System.Drawing.Point(1600, 66)
        Me.CancelButton.Name = ""
        Me.CancelButton.Size = New System.Drawing.Size(379, 69)
        Me.CancelButton.TabIndex = 0
        Me.CancelButton.Text = "Ok"
        Me.CancelButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(2639, 66)
        Me.OkButton.Name = ""
        Me.OkButton.Size = New System.Drawing.Size(379, 69)
        Me.OkButton.TabIndex = 1
        Me.OkButton.Text = "Cancel"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'Form_spanEdit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(3293, 3296)
        Me.Controls.Add(Me.MainGroup)
        Me.Controls.Add(Me.BottomGroup)
        Me.Name = "Form_spanEdit"
        Me.ShowIcon = False
        Me.Text = "Form_spanEdit"
        Me.MainGroup.ResumeLayout(False)
        Me.PagesGroup.ResumeLayout(False)
        Me.SectionTabs.ResumeLayout(False)
        Me.NonPrismaticTab.ResumeLayout(False)
        Me.ActionGroup.ResumeLayout(False)
        Me.ActionGroup.PerformLayout()
        CType(Me.PagesGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PrismaticTab.ResumeLayout(False)
        Me.PrismaticTab.PerformLayout()
        Me.SpanTypeGroup.ResumeLayout(False)
        Me.PrismaticGroup.ResumeLayout(False)
        Me.PrismaticGroup.PerformLayout()
        Me.ContinuityGroup.ResumeLayout(False)
        Me.ContinuityGroup.PerformLayout()
        Me.BottomGroup.ResumeLayout(False)
        Me.ImageGroup.ResumeLayout(False)
        CType(Me.SpanPicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ButtonGroup.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents MainGroup As GroupBox
    Friend WithEvents PagesGroup As GroupBox
    Friend WithEvents PagesGrid As DataGridView
    Friend WithEvents BottomGroup As GroupBox
    Friend Shadows WithEvents CancelButton As Button
    Friend WithEvents OkButton As Button
    Friend WithEvents SpanTypeGroup As GroupBox
    Friend WithEvents PrismaticGroup As GroupBox
    Friend WithEvents PrismaticLabel As Label
    Friend WithEvents PrismaticBox As ComboBox
    Friend WithEvents ContinuityGroup As GroupBox
    Friend WithEvents ContinuityLabel As Label
    Friend WithEvents StartContinuityBox As ComboBox
    Friend WithEvents EndLabel As Label
    Friend WithEvents EndContinuityBox As ComboBox
    Friend WithEvents SectionTabs As TabControl
    Friend WithEvents NonPrismaticTab As TabPage
    Friend WithEvents PrismaticTab As TabPage
    Friend WithEvents PrismaticSectionLabel As Label
    Friend WithEvents PrismaticSectionBox As ComboBox
    Friend WithEvents ImageGroup As GroupBox
    Friend WithEvents ButtonGroup As GroupBox
    Friend WithEvents LengthColumn As DataGridViewTextBoxColumn
    Friend WithEvents TypeColumn As DataGridViewComboBoxColumn
    Friend WithEvents SectionColumn As DataGridViewComboBoxColumn
    Friend WithEvents ActionGroup As GroupBox
    Friend WithEvents RemoveRowButton As Button
    Friend WithEvents AddRowButton As Button
    Friend WithEvents EditSectionsButton As Button
    Friend WithEvents SpanPicture As PictureBox
    Friend WithEvents FirstHintLabel As Label
    Friend WithEvents SecondHintLabel As Label
End Class
