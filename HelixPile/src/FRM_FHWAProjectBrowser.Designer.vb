<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_FHWAProjectBrowser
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
        components = New System.ComponentModel.Container
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1931, 812)
        Me.Text = "Form1"

    End Sub

    Private WithEvents txtConnection As System.Windows.Forms.TextBox
    Private WithEvents btnConnect As System.Windows.Forms.Button
    Private WithEvents btnRefresh As System.Windows.Forms.Button
    Private WithEvents dgvProjects As System.Windows.Forms.DataGridView
    Private WithEvents txtSearch As System.Windows.Forms.TextBox
    Private WithEvents cmbStateFilter As System.Windows.Forms.ComboBox
    Private WithEvents cmbPileTypeFilter As System.Windows.Forms.ComboBox
    Private WithEvents btnImportSelected As System.Windows.Forms.Button
    Private WithEvents btnClose As System.Windows.Forms.Button
    Private WithEvents lblStatus As System.Windows.Forms.Label
    Private WithEvents progressBar As System.Windows.Forms.ProgressBar

End Class
