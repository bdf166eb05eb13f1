' Looks for a protection box among local boxes first and then, when a network is available,
' through a network manager. It keeps the accepted handle in hb and its manager in cm. A box is
' accepted only when its developer ID equals pz. The public methods then open that box for each
' call, log in, read licence counts or check data objects at offsets, and dispose it again.
' Network seats are taken with lockLicense, which keeps the open box in cb, and given back with
' releaseLicense. Library errors are caught and passed to log, so failures show only as default
' return values.
Imports System.Text
Imports CBIOS4NET
Imports Microsoft.Win32

Public Class ProtectionHelper

    ''' <summary>
    ''' checkModule maps each member to a slot index that differs from its own value: third and
    ''' fourth swap, and fifth maps to &amp;HF.
    ''' </summary>
    Public Enum Modules
        first = &H0
        second = &H1
        third = &H2
        fourth = &H3
        fifth = &H4
    End Enum

    ''' <summary>
    ''' Manager that found hb, or Nothing when no box was accepted; its type decides whether the
    ''' network-only methods act.
    ''' </summary>
    Private cm As CryptoboxManager
    ''' <summary>
    ''' Accepted box handle; every public method returns a default while it is Nothing.
    ''' </summary>
    Private hb As BoxHandle
    ''' <summary>
    ''' Box kept open from a successful lockLicense until releaseLicense.
    ''' </summary>
    Private cb As Cryptobox
    ''' <summary>
    ''' Assembly name appended to reg to form the registry key for saved server settings.
    ''' </summary>
    Private ReadOnly an As String
    ''' <summary>
    ''' Its GetChar member is read late-bound and passed to every hb.Open call.
    ''' </summary>
    Private pt As Object
    ''' <summary>
    ''' Password for the logins in the licence methods; it starts empty.
    ''' </summary>
    Private px As String
    ''' <summary>
    ''' Developer ID a box must report in _checkBox to be accepted.
    ''' </summary>
    Private pz As Integer
    Private Const reg As String = "HKEY_CURRENT_USER\SOFTWARE\MARX Software Security\Application Data\AutoCrypt\Network\"
    ''' <summary>
    ''' GetChar and RAM are used to build data objects; GetChar also scales module slot indices.
    ''' </summary>
    Private mu As Object
    ''' <summary>
    ''' Shared by all instances and set to False after any successful lockLicense.
    ''' </summary>
    Public Shared firstRun As Boolean = True

    ''' <summary>
    ''' The box search runs here, so construction can show the server dialog when no local box
    ''' matches and a network is available.
    ''' </summary>
    Public Sub New(Optional o As Object = Nothing)
        pt = New With {.GetChar = CUShort(&H610)}
        px = ""
        pz = &H910

        mu = New With {.GetChar = CUShort(1), .RAM = CType(1, RAM), .Offset = CUInt(&H13)}

        ' The passed object's assembly names the registry key, so the settings follow the calling
        ' application rather than this class.
        If Not o Is Nothing Then
            an = o.GetType().Assembly.GetName().Name
        Else
            an = [GetType]().Assembly.GetName().Name
        End If

        selectBox()

    End Sub

    ''' <summary>
    ''' True only when the accepted box was reached through the network manager.
    ''' </summary>
    Public Function isNetworkBox() As Boolean

        If cm Is Nothing Then Return False
        If TypeOf (cm) Is NetworkCBManager Then Return True
        Return False

    End Function

    ''' <summary>
    ''' Returns 1 for a local box, for no box, or after any library error; otherwise it returns the
    ''' licence count from GetAppLicences.
    ''' </summary>
    Public Function maxNetworkSeats() As Byte

        If cm Is Nothing Then Return 1
        If TypeOf (cm) IsNot NetworkCBManager Then Return 1
        If hb Is Nothing Then Return 1

        Dim licences As Byte = 1

        Try
            Dim cbx As Cryptobox = hb.Open(pt.GetChar)
            Try
                cbx.Login(CType(1, CryptoboxLoginType), px)
                licences = cbx.GetAppLicences().NetLicences
                cbx.Logout()
            Catch ex As CBIOSException
                log(ex.Message)
            Finally
                ' Dispose runs in Finally, so the box is closed even when login or the read fails.
                cbx.Dispose()
            End Try
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return licences

    End Function

    ''' <summary>
    ''' Same fallbacks as maxNetworkSeats, but the count comes from CheckAppLicences.
    ''' </summary>
    Public Function freeNetworkSeats() As Byte

        If cm Is Nothing Then Return 1
        If TypeOf (cm) IsNot NetworkCBManager Then Return 1
        If hb Is Nothing Then Return 1

        Dim licences As Byte = 1

        Try
            Dim cbx As Cryptobox = hb.Open(pt.GetChar)
            Try
                cbx.Login(CType(1, CryptoboxLoginType), px)
                licences = cbx.CheckAppLicences().NetLicences
                cbx.Logout()
            Catch ex As CBIOSException
                log(ex.Message)
            Finally
                cbx.Dispose()
            End Try
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return licences

    End Function

    ''' <summary>
    ''' Only reports whether a handle was kept; it does not reopen the box.
    ''' </summary>
    Public Function checkBox() As Boolean

        If hb Is Nothing Then Return False
        Return True

    End Function

    Public Function checkModule(password As Byte(), m As Modules) As Boolean

        If hb Is Nothing Then Return False
        Dim offset As UInteger
        Select Case m
            Case Modules.first
                offset = &H0
            Case Modules.second
                offset = &H1
            Case Modules.third
                offset = &H3
            Case Modules.fourth
                offset = &H2
            Case Modules.fifth
                offset = &HF
            Case Else
                Return False
        End Select

        ' GetChar is 1 here, so fifth gives offset 15·1 = 15.
        offset *= mu.GetChar

        Return checkModuleX(password, offset)

    End Function

    ''' <summary>
    ''' Maps an expiration data object at offset into a partition, logs in with the caller's
    ''' password and returns True only when Verify succeeds; any library error gives False.
    ''' </summary>
    Public Function checkModuleX(password As Byte(), offset As UInteger) As Boolean

        If hb Is Nothing Then Return False

        Dim look As Boolean = False

        Try
            ' Open the Cryptobox
            Dim cbx As Cryptobox = hb.Open(pt.GetChar)

            ' Create a partition to hold the data objects
            Dim prt As Partition = New Partition()

            ' Use ExpirationDataObjectEx for this sample. Simply use another data
            ' object if you want to store text, licensing information, cryptography keys, etc.
            Dim ddo As DataObjectExpirationDateEx = New DataObjectExpirationDateEx(mu.GetChar, mu.RAM, offset)

            Try
                ' Add the data object to the partition
                prt.Add(ddo)

                ' This function will allocate memory and map the data object
                If (prt.Connect(cbx)) Then
                    ' Login to make sure we have access to the data object
                    cbx.Login(CType(1, CryptoboxLoginType), password)

                    ' Verify the data object
                    If ddo.Verify(password) Then
                        look = True
                    End If

                    cbx.Logout()
                End If
            Catch ex As CBIOSException
                log(ex.Message)
            Finally
                ' The partition is cleared before the box is disposed, on both success and
                ' failure.
                prt.Clear()
                cbx.Dispose()
            End Try
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return look

    End Function

    ''' <summary>
    ''' Returns "" when no box was accepted; otherwise it reads the name through the handle's
    ''' BoxInfo view.
    ''' </summary>
    Public Function boxName() As String

        If hb Is Nothing Then Return ""
        Return String.Format("{0}", CType(hb, BoxInfo).BoxName.ToString(""))

    End Function

    ''' <summary>
    ''' hb.Open is outside the Try here, so an error while opening reaches the caller instead of
    ''' being logged.
    ''' </summary>
    Public Function checkDataObject(password As Byte(), offset As UInteger) As String

        If hb Is Nothing Then Return Nothing

        Dim tekst As String

        ' Open the Cryptobox
        Dim cbx As Cryptobox = hb.Open(pt.GetChar)

        ' Create a partition to hold the data objects
        Dim prt As Partition = New Partition()

        ' Use a CryptoDataObjectMemory for this sample.
        Dim cdo As CryptoDataObjectMemory = New CryptoDataObjectMemory(mu.GetChar, mu.RAM, offset)

        Try
            ' Add the data object to the partition
            prt.Add(cdo)

            ' This function will allocate memory and map the data object
            If (prt.Connect(cbx)) Then
                ' Login to make sure we have access to the data object
                cbx.Login(CType(1, CryptoboxLoginType), password)

                ' Get the data from the data object
                Dim data As Byte() = cdo.Get(password)
                ' Only bytes 0 to 2 are decoded, giving at most a three-character ASCII string.
                tekst = Encoding.ASCII.GetString(data, &H0, &H3)

                ' Logout the user
                cbx.Logout()
            End If
        Catch ex As CBIOSException
            log(ex.Message)
        Finally
            prt.Clear()
            cbx.Dispose()
        End Try

        Return tekst

    End Function

    ''' <summary>
    ''' Same flow as checkDataObject, but it reads through GetMemory instead of the password-taking
    ''' Get.
    ''' </summary>
    Public Function checkStandardDataObject(password As Byte(), offset As UInteger) As String

        If hb Is Nothing Then Return Nothing

        Dim tekst As String

        ' Open the Cryptobox
        Dim cbx As Cryptobox = hb.Open(pt.GetChar)

        ' Create a partition to hold the data objects
        Dim prt As Partition = New Partition()

        ' Use a DataObjectMemory for this sample.
        Dim cdo As DataObjectMemory = New DataObjectMemory(mu.GetChar, mu.RAM, offset)

        Try
            ' Add the data object to the partition
            prt.Add(cdo)

            ' This function will allocate memory and map the data object
            If (prt.Connect(cbx)) Then
                ' Login to make sure we have access to the data object
                cbx.Login(CType(1, CryptoboxLoginType), password)

                ' Get the data from the data object
                Dim data As Byte() = cdo.GetMemory(&H1B)
                tekst = Encoding.ASCII.GetString(data, &H0, &H3)

                ' Logout the user
                cbx.Logout()
            End If
        Catch ex As CBIOSException
            log(ex.Message)
        Finally
            prt.Clear()
            cbx.Dispose()
        End Try

        Return tekst

    End Function

    ''' <summary>
    ''' Network search runs only when no local box was accepted.
    ''' </summary>
    Private Sub selectBox()

        If searchLocal() Then Return
        If NetworkCheck.NetworkAvailable Then searchNetwork()

    End Sub

    ''' <summary>
    ''' cm must be set before scanBoxes because scanBoxes asks it for handles; it is reset on
    ''' failure so the network checks see no manager.
    ''' </summary>
    Private Function searchLocal() As Boolean

        cm = New LocalCBManager()
        If scanBoxes() = True Then Return True

        cm = Nothing
        Return False

    End Function

    ''' <summary>
    ''' Network boxes only. On success the open box stays in cb for releaseLicense; on failure cb
    ''' and hb are both cleared, so later calls behave as if no box exists.
    ''' </summary>
    Public Function lockLicense() As Boolean

        If cm Is Nothing Then Return False
        If TypeOf (cm) IsNot NetworkCBManager Then Return False
        If hb Is Nothing Then Return False

        Dim und As Boolean = False

        Try
            cb = hb.Open(pt.GetChar)
            Try
                cb.Login(CType(1, CryptoboxLoginType), px)
                cb.LockLicence()
                firstRun = False
                und = True
            Catch ex As CBIOSException
                log(ex.Message)
            Finally
                cb.Logout()
                If und = False Then
                    cb = Nothing
                    hb = Nothing
                End If
            End Try
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return und

    End Function

    ''' <summary>
    ''' Needs cb from an earlier successful lockLicense; cb is cleared afterwards, so a second call
    ''' returns at once.
    ''' </summary>
    Public Sub releaseLicense()

        If cm Is Nothing Then Return
        If TypeOf (cm) IsNot NetworkCBManager Then Return
        If hb Is Nothing Then Return
        If cb Is Nothing Then Return

        Try
            cb.Login(CType(1, CryptoboxLoginType), px)
            cb.UnlockLicence()
        Catch ex As CBIOSException
            log(ex.Message)
        Finally
            cb.Logout()
            cb = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Uses its own manager. On success scanBoxes leaves hb on the matching box; otherwise the
    ''' manager is disconnected. Only CBIOSException is caught, so a port such as "abc" or "70000"
    ''' makes UShort.Parse throw out of this method.
    ''' </summary>
    Private Function connect(a As String, b As String) As Boolean

        Dim c As NetworkCBManager = New NetworkCBManager()
        Try
            c.Connect(a, UShort.Parse(b))
            Dim xx As Boolean = scanBoxes(c)
            If xx = False Then
                c.Disconnect()
            Else
                Return True
            End If
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Like the other overload, but it connects the manager passed in, so searchNetwork's cm is the
    ''' one that gets connected.
    ''' </summary>
    Private Function connect(a As String, b As String, ByRef c As NetworkCBManager) As Boolean

        Try
            c.Connect(a, UShort.Parse(b))
            Dim xx As Boolean = scanBoxes(c)
            If xx = False Then
                c.Disconnect()
            Else
                Return True
            End If
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Returns True only when both reads give non-empty strings; a read error counts as empty.
    ''' </summary>
    Private Function searchRegistry(ByRef a As String, ByRef b As String) As Boolean

        Dim s As String = reg & an

        Try : a = CType(Registry.GetValue(s, "", Nothing), String) : Catch ex As Exception : a = Nothing : End Try
        If String.IsNullOrEmpty(a) Then Return False

        Try : b = CType(Registry.GetValue(s, "", Nothing), String) : Catch ex As Exception : b = Nothing : End Try

        If String.IsNullOrEmpty(b) Then Return False

        Return True

    End Function


    ''' <summary>
    ''' Skips servers reporting zero boxes; the first server that connect accepts is returned
    ''' through a and b so it can be saved.
    ''' </summary>
    Private Function broadcast(ByRef a As String, ByRef b As String) As Boolean

        For Each x In CType(cm, NetworkCBManager).ScanNetwork()
            If x.BoxCount = 0 Then Continue For
            If (connect(x.Name, x.ScanPort.ToString()) = True) Then
                a = x.Name
                b = x.ScanPort.ToString()
                Return True
            End If
        Next

        Return False

    End Function


    ''' <summary>
    ''' Each serial-number byte becomes one character through Chr.
    ''' </summary>
    Public Function GetUSBserial() As String
        Dim s As String
        For i = 0 To hb.SerialNumber.GetUpperBound(0)
            s = s & Chr(hb.SerialNumber(i))
        Next i
        Return s
    End Function

    ''' <summary>
    ''' Tries each source in order: temporary settings from MOD_ecense or else the registry, then a
    ''' network scan, then the dialog. A found server is saved to the registry; otherwise cm is
    ''' cleared.
    ''' </summary>
    Private Function searchNetwork() As Boolean

        cm = New NetworkCBManager()
        Dim xx As Boolean = False
        Dim s1 As String = Nothing
        Dim s2 As String = Nothing

        If MOD_ecense.TempNetSettings() Then
            s1 = MOD_ecense.ServerNameGLOBAL
            s2 = MOD_ecense.ServerPortGLOBAL
            xx = connect(s1, s2, cm)
        Else
            If searchRegistry(s1, s2) Then xx = connect(s1, s2, cm)
        End If

        If Not xx Then xx = broadcast(s1, s2)
        If Not xx Then
            xx = promptForServer(s1, s2)
            If xx Then xx = connect(s1, s2, cm)
        End If

        If Not xx Then
            cm = Nothing
        Else
            saveRegistry(s1, s2)
        End If

        Return xx

    End Function

    ''' <summary>
    ''' The box is disposed before the ID comparison. A library error makes it return False.
    ''' </summary>
    Private Function _checkBox() As Boolean

        Dim jk As Boolean = False

        Try
            Dim cbx As Cryptobox = hb.Open(pt.GetChar)
            Dim d As Integer = CType(cbx, BoxInfo).DeveloperID
            cbx.Dispose()
            If d = pz Then Return True
            Return False

        Catch ex As CBIOSException
            log(ex.Message)

        End Try

        Return jk

    End Function

    ''' <summary>
    ''' Every caught library error in this class goes through here.
    ''' </summary>
    Private Sub log(a As String)

        ' sita f-ja yra apsimestas logas. Jei norite galit log'inti kazkur kitur.

    End Sub

    ''' <summary>
    ''' Tries the handles in scan order and keeps the first accepted one; hb is reset after each
    ''' rejected handle, so it ends as Nothing when none match.
    ''' </summary>
    Private Function scanBoxes() As Boolean

        Try
            For Each x As BoxHandle In cm.ScanBoxes()
                hb = x
                If _checkBox() Then Return True
                hb = Nothing
            Next
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' Same loop for a manager passed in; a is late-bound and its ScanBoxes result is cast to a
    ''' BoxHandle array.
    ''' </summary>
    Private Function scanBoxes(ByRef a As Object) As Boolean

        Try
            For Each x As BoxHandle In CType(a.ScanBoxes(), BoxHandle())
                hb = x
                If _checkBox() Then Return True
                hb = Nothing
            Next
        Catch ex As CBIOSException
            log(ex.Message)
        End Try

        Return False

    End Function

    ''' <summary>
    ''' The dialog is prefilled with the current values, and only OK replaces them with the entered
    ''' server and port.
    ''' </summary>
    Private Function promptForServer(ByRef a As String, ByRef b As String) As Boolean

        Dim c As FRM_IP = New FRM_IP(a, b)

        If DialogResult.OK = c.ShowDialog() Then
            a = c.ServerName
            b = c.ServerPort
            Return True
        End If

        Return False

    End Function

    ''' <summary>
    ''' Errors while writing are swallowed, so a failed save does not undo the connection already
    ''' made.
    ''' </summary>
    Private Sub saveRegistry(a As String, b As String)

        Dim x As String = reg & an

        Try
            Registry.SetValue(x, "", a)
            Registry.SetValue(x, "", b)
        Catch ex As Exception
        End Try
    End Sub


End Class
