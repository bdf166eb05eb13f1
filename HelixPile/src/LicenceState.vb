' The program's licence state, which its start reads (FRM_Main.2/.4/.26, SoilSpringSetup.36) and
' which no file of the first commit declared. It holds the values only; the check itself stays in
' force: CheckRemote hands on to the program's own remote check (MOD_ecense.CheckRemote), whose
' licence server here always refuses, so the program goes on as its own code does without a licence.

' Run modes chosen in FRM_LicenseMethod; only DeepFND is named by the code. Its value has no
' evidence: numbered in caller order (0).
Public Enum DeepEX_Run_Mode
    DeepFND = 0
End Enum

Public Module LicenseModule
    Public Class LicenseSettings
        ' The run mode read from the user's licence-mode file or chosen in FRM_LicenseMethod.
        Public Shared RunMode As Integer
    End Class
End Module

Friend Module AppFlags
    Public AutomationTestingMode As Boolean
    Public TestingCodeReset As Boolean
    Public ocv As String = ""

    ''' <summary>
    ''' The remote licence check of the start, in the form SoilSpringSetup.36 calls it (with its
    ''' log): the program's own MOD_ecense.CheckRemote.
    ''' </summary>
    Public Function CheckRemote(ByVal AlwaysShowFRM As Boolean, ByRef ckd As String, Optional ByRef fjj As FileUtilities.LogFile = Nothing) As Boolean
        Return MOD_ecense.CheckRemote(AlwaysShowFRM, ckd)
    End Function
End Module

Public Module bt
    ' The licence session: d is the state the start's code check sets and compares, k the cloud
    ' licence client it opens.
    Public nsd As New LicenceSession
    Public Class LicenceSession
        Public d As Integer
        Public k As DeepExCloud.CloudServiceWrapper
    End Class
End Module
