' Stand-in for the program's cloud services: the licence service client
' DeepExCloud.CloudServiceWrapper (with its string coder "aes") that MOD_DeepEXcloud calls, and
' the cloud session CloudModule.CLD that the main window checks when it closes. It is not the real
' service and opens no connection. It answers as offline: the licence server always refuses
' (Connect's reply says REFUSED, so the program's licence check stays in force), and the cloud
' session is never open, so there is nothing to disconnect and no mail is sent.
' The coder only turns text into Base64 and back, so the saved logon file round-trips; it does
' not encrypt, and it cannot read a file written by the real service.
Namespace DeepExCloud

    Public Class StringCoder
        Public Function EncryptToString(text As String) As String
            Return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text))
        End Function
        Public Function DecryptString(text As String) As String
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(text))
        End Function
    End Class

    Public Class CloudServiceWrapper
        Public aes As New StringCoder
        Public Function Connect(userName As String, password As String, activationCode As String, productCode As String) As String
            Return aes.EncryptToString("REFUSED||No licence server is available here; the licence is refused.")
        End Function
    End Class

End Namespace

Public Module CloudModule

    Public Class CloudSession
        Public Cloud_Flag As Integer
        Public Cloud_Project As Integer
        Public SimulationName As String = ""
        Public SimulationID As String = ""
        Public olApp As Object
        Public MailClient As New CloudMailClient
    End Class

    Public Class CloudMailClient
        Public Sub Disconnect(app As Object, simulationName As String, simulationID As String)
        End Sub
    End Class

    Public CLD As New CloudSession

End Module
