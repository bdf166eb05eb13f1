' Stand-in for the hardware licence key library CBIOS4NET (local and network key managers, key
' handles, data objects), as ProtectionHelper calls it. It is not the real library and talks to
' no device or server. It finds no key: a scan of the local machine or of the network finds
' nothing, a connection to a key server is refused with CBIOSException, and no data object
' verifies. So the program's licence check stays in force and goes on as it does without a key.
Namespace CBIOS4NET

    Public Enum CryptoboxLoginType
        Login = 1
    End Enum

    Public Enum RAM
        RAM1 = 1
    End Enum

    Public Class CBIOSException
        Inherits Exception
        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class BoxInfo
        Public Property DeveloperID As Integer
        Public Property BoxName As Integer
        Public Property SerialNumber As Byte() = New Byte() {}
    End Class

    Public Class AppLicences
        Public Property NetLicences As Byte
    End Class

    Public Class BoxHandle
        Inherits BoxInfo
        Public Function Open(id As UShort) As Cryptobox
            Throw New CBIOSException("No key is attached.")
        End Function
    End Class

    Public Class Cryptobox
        Inherits BoxInfo
        Implements IDisposable
        Public Sub Login(type As CryptoboxLoginType, password As Object)
            Throw New CBIOSException("No key is attached.")
        End Sub
        Public Sub Logout()
        End Sub
        Public Function GetAppLicences() As AppLicences
            Throw New CBIOSException("No key is attached.")
        End Function
        Public Function CheckAppLicences() As AppLicences
            Throw New CBIOSException("No key is attached.")
        End Function
        Public Sub LockLicence()
            Throw New CBIOSException("No key is attached.")
        End Sub
        Public Sub UnlockLicence()
            Throw New CBIOSException("No key is attached.")
        End Sub
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub
    End Class

    Public MustInherit Class CryptoboxManager
        Public Function ScanBoxes() As BoxHandle()
            Return New BoxHandle() {}
        End Function
    End Class

    Public Class LocalCBManager
        Inherits CryptoboxManager
    End Class

    Public Class NetworkServer
        Public Property Name As String
        Public Property ScanPort As UShort
        Public Property BoxCount As Integer
    End Class

    Public Class NetworkCBManager
        Inherits CryptoboxManager
        Public Sub Connect(server As String, port As UShort)
            Throw New CBIOSException("No key server is reachable.")
        End Sub
        Public Sub Disconnect()
        End Sub
        Public Function ScanNetwork() As NetworkServer()
            Return New NetworkServer() {}
        End Function
    End Class

    Public Class DataObjectExpirationDateEx
        Public Sub New(id As UShort, memory As RAM, offset As UInteger)
        End Sub
        Public Function Verify(password As Byte()) As Boolean
            Return False
        End Function
    End Class

    Public Class CryptoDataObjectMemory
        Public Sub New(id As UShort, memory As RAM, offset As UInteger)
        End Sub
        Public Function [Get](password As Byte()) As Byte()
            Throw New CBIOSException("No key is attached.")
        End Function
    End Class

    Public Class DataObjectMemory
        Public Sub New(id As UShort, memory As RAM, offset As UInteger)
        End Sub
        Public Function GetMemory(length As Integer) As Byte()
            Throw New CBIOSException("No key is attached.")
        End Function
    End Class

    Public Class Partition
        Public Sub Add(item As Object)
        End Sub
        Public Function Connect(box As Cryptobox) As Boolean
            Return False
        End Function
        Public Sub Clear()
        End Sub
    End Class

End Namespace
