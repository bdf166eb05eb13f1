<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_TabulatedData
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
        Me.ActionPanel = New System.Windows.Forms.GroupBox()
        Me.ActionButton = New System.Windows.Forms.Button()
        Me.DataPanel = New System.Windows.Forms.GroupBox()
        Me.DataGrid = New System.Windows.Forms.DataGridView()
        Me.ActionPanel.SuspendLayout()
        Me.DataPanel.SuspendLayout()
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.ActionPanel.Controls.Add(Me.ActionButton)
        Me.ActionPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ActionPanel.Location = New System.Drawing.Point(1, 840)
        Me.ActionPanel.Name = "GroupBox2"
        Me.ActionPanel.Size = New System.Drawing.Size(1574, 263)
        Me.ActionPanel.TabIndex = 1
        Me.ActionPanel.TabStop = False
        '
        'Button1
        '
        Me.ActionButton.Location = New System.Drawing.Point(790, 68)
        Me.ActionButton.Name = "Button1"
        Me.ActionButton.Size = New System.Drawing.Size(379, 69)
        Me.ActionButton.TabIndex = 1
        Me.ActionButton.Text = "Update Design"
        Me.ActionButton.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.DataPanel.Controls.Add(Me.DataGrid)
        Me.DataPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.DataPanel.Location = New System.Drawing.Point(1, 1)
        Me.DataPanel.Name = "GroupBox1"
        Me.DataPanel.Size = New System.Drawing.Size(1574, 840)
        Me.DataPanel.TabIndex = 0
        Me.DataPanel.TabStop = False
        '
        'DataGridView1
        '
        Me.DataGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGrid.Location = New System.Drawing.Point(2, 27)
        Me.DataGrid.Name = "DataGridView1"
        Me.DataGrid.Size = New System.Drawing.Size(3316, 863)
        Me.DataGrid.TabIndex = 1
        '
        'FRM_TabulatedData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1574, 879)
        Me.Controls.Add(Me.DataPanel)
        Me.Controls.Add(Me.ActionPanel)
        Me.Name = "FRM_TabulatedData"
        Me.Text = "HEC-RAS Output"
        Me.ActionPanel.ResumeLayout(False)
        Me.DataPanel.ResumeLayout(False)
        CType(Me.DataGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ActionPanel As System.Windows.Forms.GroupBox
    Friend WithEvents ActionButton As System.Windows.Forms.Button
    Friend WithEvents DataPanel As System.Windows.Forms.GroupBox
    Friend WithEvents DataGrid As System.Windows.Forms.DataGridView
End Class
