''' <summary>
''' Asks for the name and port of the licence key server when none is found (ProtectionHelper
''' promptForServer). OK returns what was typed; the key server is then tried there.
''' </summary>
Public Class FRM_IP
    Inherits System.Windows.Forms.Form

    Private ReadOnly ServerBox As New TextBox With {.Left = 90, .Top = 12, .Width = 180}
    Private ReadOnly PortBox As New TextBox With {.Left = 90, .Top = 42, .Width = 80}

    Public Sub New(server As String, port As String)
        Text = "Licence server"
        FormBorderStyle = FormBorderStyle.FixedDialog
        ClientSize = New Size(285, 110)
        ServerBox.Text = server
        PortBox.Text = port
        Dim okButton As New Button With {.Text = "OK", .Left = 110, .Top = 75, .DialogResult = DialogResult.OK}
        Dim cancelButton As New Button With {.Text = "Cancel", .Left = 195, .Top = 75, .DialogResult = DialogResult.Cancel}
        Controls.AddRange(New Control() {New Label With {.Text = "Server", .Left = 12, .Top = 15, .Width = 70}, ServerBox,
                                         New Label With {.Text = "Port", .Left = 12, .Top = 45, .Width = 70}, PortBox, okButton, cancelButton})
        AcceptButton = okButton
        Me.CancelButton = cancelButton
    End Sub

    Public ReadOnly Property ServerName As String
        Get
            Return ServerBox.Text
        End Get
    End Property

    Public ReadOnly Property ServerPort As String
        Get
            Return PortBox.Text
        End Get
    End Property

End Class
