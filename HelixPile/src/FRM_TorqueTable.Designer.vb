<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_TorqueTable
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        TableGroup = New System.Windows.Forms.GroupBox()
        TorqueGrid = New System.Windows.Forms.DataGridView()
        GridContextMenu = New System.Windows.Forms.ContextMenuStrip(components)
        CopyTableMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        TableGroup.SuspendLayout()
        CType(TorqueGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        GridContextMenu.SuspendLayout()
        SuspendLayout()
        ' 
        ' GroupBox1
        ' 
        TableGroup.Controls.Add(TorqueGrid)
        TableGroup.Dock = System.Windows.Forms.DockStyle.Fill
        TableGroup.Location = New System.Drawing.Point(1, 1)
        TableGroup.Name = "GroupBox1"
        TableGroup.Size = New System.Drawing.Size(817, 3135)
        TableGroup.TabIndex = 19
        TableGroup.TabStop = False
        TableGroup.Text = "Torque values for screw anchors"
        ' 
        ' DataGridView1
        ' 
        TorqueGrid.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        TorqueGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        TorqueGrid.Dock = System.Windows.Forms.DockStyle.Fill
        TorqueGrid.Location = New System.Drawing.Point(2, 27)
        TorqueGrid.Name = "DataGridView1"
        TorqueGrid.Size = New System.Drawing.Size(823, 5166)
        TorqueGrid.TabIndex = 1
        ' 
        ' cmsTorque
        ' 
        Dim menuItems As System.Windows.Forms.ToolStripItem() = {CopyTableMenuItem}
        GridContextMenu.Items.AddRange(menuItems)
        GridContextMenu.Name = "cms"
        GridContextMenu.Size = New System.Drawing.Size(63, 174)
        ' 
        ' CopyTableToolStripMenuItem
        ' 
        CopyTableMenuItem.Name = "cmt"
        CopyTableMenuItem.Size = New System.Drawing.Size(1068, 68)
        CopyTableMenuItem.Text = "Copy table"
        ' 
        ' FRM_TorqueTable
        ' 
        AutoScaleDimensions = New System.Drawing.SizeF(27.0F, 1204.0F)
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(252, Byte), Integer))
        ClientSize = New System.Drawing.Size(817, 3135)
        Controls.Add(TableGroup)
        MinimizeBox = True
        Name = "FRM_TorqueTable"
        ShowIcon = True
        ShowInTaskbar = True
        Text = "Torque tables"
        TableGroup.ResumeLayout(False)
        CType(TorqueGrid, System.ComponentModel.ISupportInitialize).EndInit()
        GridContextMenu.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents TableGroup As System.Windows.Forms.GroupBox
    Friend WithEvents TorqueGrid As System.Windows.Forms.DataGridView
    Friend WithEvents GridContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CopyTableMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
