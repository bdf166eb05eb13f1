' Stand-in for the licence manager library NetworkSettings.LicenseManager that
' FRM_ActivatePC_Guard calls (machine activation through a licensing interface). It is not the
' real library and calls no server or native library. It always refuses: the licence data it
' fills says not activated and not in demo, an activation code is never accepted, and no licence
' is removed. So the program's licence check stays in force.
Namespace NetworkSettings

    Public Class LicenseManager

        Public Const Refused As Integer = -1

        Public Structure LicenseData
            Public UseCount As Integer
            Public Kx1 As Integer
            Public Ky1 As Integer
            Public Kz1 As Integer
            Public Kl1 As Integer
            Public CpcNumber As Long
            Public LicenseMode As Integer
            Public StatusCode As Integer
            Public Cpc_id As String
        End Structure

        Public Shared Function GetInterfaceData(ByRef data As LicenseData) As Integer
            data = New LicenseData With {.StatusCode = Refused, .Cpc_id = ""}
            Return Refused
        End Function

        Public Shared Function CheckDemoLimitations(ByRef data As LicenseData) As Integer
            Return Refused
        End Function

        Public Shared Function UnlockApplication(activationCode As String) As Integer
            Return Refused
        End Function

        Public Shared Function RemoveLicense() As String
            Return ""
        End Function

        Public Shared Function ReturnMessage(ByRef code As Integer) As String
            Return "No licence service is available here; the licence is refused (code " & code & ")."
        End Function

    End Class

End Namespace
