<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_FHWADatabaseSelector
    Inherits System.Windows.Forms.Form

    'Form invalida a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1931, 812)
        Text = "Form4"
    End Sub

    Private WithEvents rbAccessFile As RadioButton
    Private WithEvents rbSqlServer As RadioButton
    Private WithEvents txtFilePath As TextBox
    Private WithEvents btnBrowse As Button
    Private WithEvents txtConnectionString As TextBox
    Private WithEvents btnOK As Button
    Private WithEvents btnCancel As Button
    Private WithEvents lblTitle As Label
End Class
