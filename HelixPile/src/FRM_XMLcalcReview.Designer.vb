<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_XMLcalcReview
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
        Me.ButtonPanel = New System.Windows.Forms.Panel()
        Me.OkButton = New Elegant.Ui.Button()
        Me.SidePanel = New Elegant.Ui.Panel()
        Me.ReportBrowser = New System.Windows.Forms.WebBrowser()
        Me.ButtonPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainPanel
        '
        Me.ButtonPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ButtonPanel.Controls.Add(Me.OkButton)
        Me.ButtonPanel.Controls.Add(Me.SidePanel)
        Me.ButtonPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ButtonPanel.Location = New System.Drawing.Point(1, 2159)
        Me.ButtonPanel.Name = "MainPanel"
        Me.ButtonPanel.Size = New System.Drawing.Size(5258, 77)
        Me.ButtonPanel.TabIndex = 2
        '
        'BTNOk
        '
        Me.OkButton.Dock = System.Windows.Forms.DockStyle.Right
        Me.OkButton.Id = "BTNOk"
        Me.OkButton.Location = New System.Drawing.Point(2107, 1)
        Me.OkButton.Name = "BTNOk"
        Me.OkButton.Size = New System.Drawing.Size(379, 77)
        Me.OkButton.TabIndex = 39
        Me.OkButton.Text = "Ok"
        '
        'C_StatusBarPanel
        '
        Me.SidePanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.SidePanel.Id = "C_StatusBarPanel"
        Me.SidePanel.Location = New System.Drawing.Point(5259, 1)
        Me.SidePanel.Name = "C_StatusBarPanel"
        Me.SidePanel.Size = New System.Drawing.Size(66, 77)
        Me.SidePanel.TabIndex = 259
        Me.SidePanel.Text = "C_StatusBarPanel"
        '
        'mbSitePlanMap
        '
        Me.ReportBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ReportBrowser.IsWebBrowserContextMenuEnabled = False
        Me.ReportBrowser.Location = New System.Drawing.Point(1, 1)
        Me.ReportBrowser.MinimumSize = New System.Drawing.Size(42, 42)
        Me.ReportBrowser.Name = "mbSitePlanMap"
        Me.ReportBrowser.Size = New System.Drawing.Size(5258, 2159)
        Me.ReportBrowser.TabIndex = 15
        '
        'FRM_XMLcalcReview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(4.0!, 11.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(5258, 1585)
        Me.Controls.Add(Me.ReportBrowser)
        Me.Controls.Add(Me.ButtonPanel)
        Me.MinimizeBox = False
        Me.Name = "FRM_XMLcalcReview"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Δημιουργία Μαθηματικών"
        Me.ButtonPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ButtonPanel As System.Windows.Forms.Panel
    Friend WithEvents OkButton As Elegant.Ui.Button
    Friend WithEvents SidePanel As Elegant.Ui.Panel
    Friend WithEvents ReportBrowser As System.Windows.Forms.WebBrowser
End Class
