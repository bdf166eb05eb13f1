<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PilotDatabaseSelector
    Inherits System.Windows.Forms.Form

    'Formun Dispose metodu, bileşen listesini temizlemek için kullanılır.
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

    'Windows Form Designer gerekli
    Private components As System.ComponentModel.IContainer

    'NOT: Aşağıdaki yordam Windows Form Designer için gerekli
    'Windows Form Designer üzerinden değiştirilebilir.  
    'Kod düzenleyici kullanılarak değiştirmeyin.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1931, 812)
        Me.Text = ""
    End Sub

    Private WithEvents txtFilePath As TextBox
    Private WithEvents btnBrowse As Button
    Private WithEvents btnOK As Button
    Private WithEvents btnCancel As Button
    Private WithEvents lblMsg As Label

End Class
