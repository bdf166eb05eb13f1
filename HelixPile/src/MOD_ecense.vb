' Reads the program's licence state and switches its feature flags on or off to match.
' CheckSoilSpecial is the main entry point. It tries a remote licence through the DXremote form
' and settings files first. If the user picks another option, it falls back to USB key checks and,
' when enabled, a software activation read from an unmanaged interface DLL. AltPcgi wraps that
' DLL: each wrapper resolves one function by numeric ID through a single exported lookup routine,
' then calls it with a shared, byte-packed status structure. The results flow into module-level
' globals (GeneralLicStatus, the Enable* and Version* flags, Other) that other code reads
' afterwards.
Imports System.Runtime.InteropServices
Imports System.Text

Module MOD_ecense
    'https://www.finalwish.com/products/ecense/integration/manual/mergedProjects/vbnet_integration_2/vbnet_integration_2.htm
    'https://www.finalwish.com/products/ecense/integration/manual/manualUserKey.htm
    Public GeneralLicStatus As String
    Public GeneralDemoMode As Boolean
    ''' <summary>
    ''' Outcome of the last LaunchDXremote call: 1 means another licensing option was chosen, -1
    ''' means the form returned no values, 0 means values were returned. CheckRemote reads it even
    ''' when it did not show the form this time, so a value from an earlier call still counts.
    ''' </summary>
    Public Other As Integer = 0
    ''' <summary>
    ''' While True, CheckSoilSpecial never reaches CheckEcense, so the software activation path is
    ''' skipped entirely.
    ''' </summary>
    Public SKipSWCHK As Boolean = True '29.48

    ''' <summary>
    ''' Filled by TempNetSettings from the first two lines of a NETSETTINGS.txt file; both stay as
    ''' strings, the port included.
    ''' </summary>
    Public ServerNameGLOBAL As String
    Public ServerPortGLOBAL As String
    Public MyLicCheck As Boolean

    ''' <summary>
    ''' FRM_RemoteDX.licensingOption starts at Not_Applicable; any other value means another
    ''' licensing option was chosen.
    ''' </summary>
    Public Enum em_Choice
        Not_Applicable = 1
    End Enum
    ''' <summary>
    ''' Returns whether any licence source succeeded. It tries them in order: remote, then two USB
    ''' status checks, then (only if SKipSWCHK is False) software activation. LabelRet is passed
    ''' through to CheckRemote. On return it is "Exit" if the user backed out, or "Other" if the
    ''' user chose a non-remote option, and only "Other" lets the later sources run.
    ''' </summary>
    Public Function CheckSoilSpecial(ByRef LabelRet As String) As Boolean
        
        GeneralLicStatus = ""
        USBkeyFound = False

        ' LicenseMode is set to 3 just before the test, so the remote branch is taken on every
        ' call.
        DXremote.LicenseMode = 3
        If DXremote.LicenseMode = 3 Then
            CheckSoilSpecial = CheckRemote(True, LabelRet)
            ' Anything other than "Other" ends the check here with the remote result. "Exit" is
            ' forced to False so the caller can tell a cancel apart from a plain failure only
            ' through LabelRet.
            If LabelRet <> "Other" Then
                If LabelRet = "Exit" Then Return False
                Return CheckSoilSpecial
            End If
        End If

        Dim outRELIC As String
        If CheckSoilSpecial = False Then
            ' A fresh ProtectionHelper is built before the USB checks, so they start from new
            ' state on each call.
            _protectionHelper = New ProtectionHelper(demoUPW)
            CheckSoilSpecial = CheckCurrentUSBstatus(outRELIC)
            GeneralLicStatus = outRELIC
        End If
        Dim outUBLIC As String
        If CheckSoilSpecial = False Then
            CheckSoilSpecial = CheckCurrentUSBstatus(outUBLIC)
            GeneralLicStatus = outUBLIC
        End If

        If SKipSWCHK = False Then
            If CheckSoilSpecial = False Then
                ' Exceptions from the software activation path are swallowed and leave the result
                ' False, for example when the interface DLL or one of its fields is unavailable.
                Try
                    CheckSoilSpecial = CheckEcense()
                Catch ex As Exception
                End Try

                If CheckSoilSpecial Then
                    GeneralLicStatus = "Software based activation is on" & vbNewLine
                    ' Only a successful software activation hands the status text to
                    ' SetLicReportStrings; the other paths leave the report strings alone.
                    SetLicReportStrings(GeneralLicStatus)
                End If
            End If
        End If

        Return CheckSoilSpecial
    End Function

    ''' <summary>
    ''' Same USB-only sequence as the middle of CheckSoilSpecial, with no remote or software
    ''' activation step. GeneralLicStatus ends up holding the text from the last USB check that ran.
    ''' </summary>
    Public Function CheckSoilSpecialUBonly() As Boolean

        GeneralLicStatus = ""
        USBkeyFound = False

        Dim outRELIC As String
        If CheckSoilSpecialUBonly = False Then
            _protectionHelper = New ProtectionHelper(demoUPW)
            CheckSoilSpecialUBonly = CheckCurrentUSBstatus(outRELIC)
            GeneralLicStatus = outRELIC
        End If
        Dim outUBLIC As String
        If CheckSoilSpecialUBonly = False Then
            CheckSoilSpecialUBonly = CheckCurrentUSBstatus(outUBLIC)
            GeneralLicStatus = outUBLIC
        End If

        Return CheckSoilSpecialUBonly
    End Function

    ''' <summary>
    ''' Reads the interface structure, lets the DLL apply its demo limits to it, then maps the
    ''' fields onto feature flags. The return codes of both DLL calls are ignored, so a failed call
    ''' is treated like whatever the structure then holds. Returns True for a live demo or an
    ''' unlocked application, and otherwise keeps the default False.
    ''' </summary>
    Public Function CheckEcense() As Boolean
        Dim pis As New AltPcgi.PCG_INTERFACE_STRUCT
        AltPcgi.GetInterfaceData(pis)
        AltPcgi.CheckDemoLimitations(pis)

        ' Demo branch. With days left, every feature is switched on and GeneralDemoMode is set. At
        ' zero days every feature is switched off and the function returns False. The UInt32 day
        ' count cannot be negative, so "> 0" just means non-zero.
        If pis.PCGI_DemoModeActive = "1" Then
            If pis.PCGI_DemoDaysLeft > 0 Then
                CheckEcense = True
                EnableLateralPileAnalysis = True
                EnablePileGroups = True
                EnablePileRafts = True
                GeneralDemoMode = True
                EnableFEM = True
                EnablePileCapDesign = True
            Else
                EnableLateralPileAnalysis = False
                EnablePileGroups = False
                EnablePileRafts = False
                GeneralDemoMode = False
                EnableFEM = False
                EnablePileCapDesign = False
            End If
        Else
            ' Licensed branch. An application status of 1 counts as unlocked. Each feature byte
            ' then sets one flag on its own: index 0 lateral, 2 groups, 3 rafts, 4 FEM, 5 pile
            ' cap. For example, feature bytes 1,0,1,0,0,1 turn on lateral, groups and pile cap and
            ' turn off rafts and FEM. Any other status returns False and leaves those flags as
            ' they were.
            Dim mystring = pis.PCGI_ApplicationStatus.ToString
            If mystring = "1" Then
                CheckEcense = True
                If pis.PCGI_Features(0) = "1" Then
                    EnableLateralPileAnalysis = True
                Else
                    EnableLateralPileAnalysis = False
                End If
                If pis.PCGI_Features(2) = "1" Then
                    EnablePileGroups = True
                Else
                    EnablePileGroups = False
                End If

                If pis.PCGI_Features(3) = "1" Then
                    EnablePileRafts = True
                Else
                    EnablePileRafts = False
                End If

                If pis.PCGI_Features(4) = "1" Then
                    EnableFEM = True
                Else
                    EnableFEM = False
                End If

                If pis.PCGI_Features(5) = "1" Then
                    EnablePileCapDesign = True
                Else
                    EnablePileCapDesign = False
                End If
            Else
                CheckEcense = False
            End If

            ' Feature byte 1 only matters when VersionNonHelical is already set. This test sits
            ' outside the status check, so it runs even when the application is not unlocked.
            If VersionNonHelical Then
                If pis.PCGI_Features(1) = "1" Then
                    VersionEnableHelicals = True
                Else
                    VersionEnableHelicals = False
                End If
            End If

        End If

    End Function


    ''' <summary>
    ''' Managed wrappers over the interface DLL. Every public method resolves its native function on
    ''' each call through GetAlternateInterfaceFunction and returns -1 (or "" for RemoveLicense)
    ''' when the DLL or the function cannot be found. Otherwise it passes through the DLL's own
    ''' return code, whose meanings are listed in ReturnCodes.
    ''' </summary>
    Public Class AltPcgi
        ''' <summary>
        ''' GetModuleHandle only finds a library already mapped into the process and does not load
        ''' it. If this DLL has not been loaded by the time a wrapper runs, every wrapper takes its
        ''' not-found path.
        ''' </summary>
        Const INTERFACE_DLL As String = "iDLL.DLL"

        <DllImport("kernel32.dll", EntryPoint:="GetModuleHandle", CharSet:=CharSet.Ansi)> _
        Private Shared Function GetModuleHandle(ByVal lpModuleName As String) As IntPtr
        End Function

        ''' <summary>
        ''' Declare defaults to ANSI string marshalling, which suits GetProcAddress because it only
        ''' accepts single-byte procedure names.
        ''' </summary>
        Private Declare Function GetProcAddress Lib "kernel32.dll" ( _
                ByVal mhandle As IntPtr, ByVal procedureName As String) _
                As IntPtr

        ''' <summary>
        ''' Pack 1 removes all padding, and the ByValTStr and ByValArray fields are laid out inline
        ''' with fixed lengths, so the structure is one flat block that must match the DLL's layout
        ''' byte for byte. Changing any SizeConst, type or field order shifts every later field. The
        ''' wrappers send PCGI_Size so the DLL can reject a mismatch with code 1.
        ''' </summary>
        <StructLayout(LayoutKind.Sequential, Pack:=1)> _
        Public Structure PCG_INTERFACE_STRUCT
            ' ---- Application data ----
            Public PCGI_Size As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=44)> Public PCGI_ApplicationName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=52)> Public PCGI_UserName As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=104)> Public PCGI_UserAddress As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=104)> Public PCGI_UserCompany As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=52)> Public PCGI_UserCustomInfo1 As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=52)> Public PCGI_UserCustomInfo2 As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=52)> Public PCGI_UserCustomInfo3 As String
            Public PCGI_ProtectionMethod As UInt32
            Public PCGI_SiteCode As UInt32
            Public PCGI_MachineID01 As UInt16
            Public PCGI_MachineID02 As UInt16
            Public PCGI_MachineID03 As UInt16
            Public PCGI_MachineID04 As UInt16
            Public PCGI_NextSiteCode As UInt32
            Public PCGI_NextMachineID01 As UInt16
            Public PCGI_NextMachineID02 As UInt16
            Public PCGI_NextMachineID03 As UInt16
            Public PCGI_NextMachineID04 As UInt16
            Public PCGI_ApplicationStatus As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=200)> Public PCGI_ActivationCode As String
            Public PCGI_SerialNumbersEnabled As UInt32
            Public PCGI_SerialNumberSet As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=24)> Public PCGI_SerialNumber As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=16)> Public PCGI_SerialNumberFeatures As String
            ''' <summary>
            ''' Sixteen raw bytes, one per feature. CheckEcense reads indexes 0 to 5 and compares
            ''' each with 1.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=16, ArraySubType:=UnmanagedType.U1)> Public PCGI_Features() As Byte
            <MarshalAs(UnmanagedType.ByValArray, SizeConst:=10, ArraySubType:=UnmanagedType.U4)> Public PCGI_Counters() As UInt32
            Public PCGI_DemoModeActive As UInt32
            Public PCGI_DemoDaysLeft As UInt32
            Public PCGI_DemoUsesLeft As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_DemoFixedStartDate As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_DemoFixedExpDate As String
            Public PCGI_LimitedLicenseActive As UInt32
            Public PCGI_LimitedLicenseDaysLeft As UInt32
            Public PCGI_LimitedLicenseUsesLeft As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_LimLicFixedStartDate As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_LimLicFixedExpDate As String
            Public PCGI_MaxAppInstances As UInt32
            Public PCGI_MaxNetworkSeats As UInt32
            Public PCGI_NetCfgFileLoaded As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_NetCfgStartDate As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_NetCfgExpDate As String
            Public PCGI_UpdateID As UInt32
            Public PCGI_UpdatesPolicyDays As UInt32
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_UpdatesPolicyStart As String
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=12)> Public PCGI_UpdatesPolicyEnd As String
            ' ---------------------------
            Public PCGI_DemoTimer As UInt32
            Public PCGI_DemoTimerLimit As UInt32
            Public PCGI_LicenseTransfers As UInt32
            ''' <summary>
            ''' Trailing reserved block; it only pads the structure to the size the DLL expects.
            ''' </summary>
            <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=356)> Public PCGI_Reserved As String
        End Structure

        ''' <summary>
        ''' Signature of the DLL's lookup routine: it takes a FunctionID value and returns that
        ''' function's address, or zero if unknown.
        ''' </summary>
        Private Delegate Function GetAltFunctionAddress(ByVal functionID As Integer) _
        As IntPtr

        ''' <summary>
        ''' The DLL functions below are declared StdCall with ANSI strings. Structures passed ByRef
        ''' are marshalled in and copied back out, so the caller's variable sees whatever the DLL
        ''' wrote.
        ''' </summary>
        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_GetInterfaceData(ByRef pis As PCG_INTERFACE_STRUCT) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_UpdateCustomCounters(ByRef pis As PCG_INTERFACE_STRUCT) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_UnlockApplication(ByVal ActivationCode As String) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_RemoveLicense(ByRef RemovalCode As UInt32) As Integer

        ''' <summary>
        ''' The StringBuilder is marshalled as a writable single-byte buffer, so the DLL can write
        ''' the new activation code into it.
        ''' </summary>
        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_TransferLicense(ByVal SiteCode As UInt32, _
            <MarshalAs(UnmanagedType.LPStr)> ByVal NewActivationCode As StringBuilder) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_ExtendLicense(ByVal ActivationCode As String) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_CheckDemoLimitations(ByRef pis As PCG_INTERFACE_STRUCT) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_CheckLimitedLicense(ByRef pis As PCG_INTERFACE_STRUCT) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_FreeAppInstance() As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_CountActiveInstances() As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_CountActiveNetworkSeats() As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_SetLicenseValidityPeriod(ByVal Period As Integer) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_SetSerialNumber(ByVal SerialNumber As String) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_InvalidateSerialNumber() As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_LoadActivationFile(ByVal ActivationFile As String) As Integer

        <UnmanagedFunctionPointer(CallingConvention.StdCall, CharSet:=CharSet.Ansi)> _
        Private Delegate Function Alt_CheckForUsbDrive() As Integer

        ''' <summary>
        ''' Numbers handed to the lookup routine. They must match the DLL's own numbering, since the
        ''' lookup is by number and not by name.
        ''' </summary>
        Public Enum FunctionID As Integer
            GetInterfaceData = 1
            UpdateCustomCounters = 2
            UnlockApplication = 3
            RemoveLicense = 4
            TransferLicense = 5
            ExtendLicense = 6
            CheckDemoLimitations = 7
            CheckLimitedLicense = 8
            FreeAppInstance = 9
            CountActiveInstances = 10
            CountActiveNetworkSeats = 11
            SetLicenseValidityPeriod = 12
            SetSerialNumber = 13
            InvalidateSerialNumber = 14
            LoadActivationFile = 15
            CheckForUsbDrive = 16    'Only 32-bit Windows version!
        End Enum

        ''' <summary>
        ''' Numeric results of the DLL functions. RemoveLicense and TransferLicense compare against
        ''' PCGI_STATUS_OK, and ReturnMessage turns the numbers into text.
        ''' </summary>
        Public Enum ReturnCodes As Integer
            PCGI_STATUS_OK = 0
            PCGI_ERROR_WRONG_STRUCTURE_SIZE = 1
            PCGI_ERROR_INVALID_ACTIVATION_CODE = 2
            PCGI_ERROR_ALREADY_UNLOCKED = 3
            PCGI_SUCCESS_APPLICATION_UNLOCKED = 4
            PCGI_SUCCESS_DEMO_EXTENDED = 5
            PCGI_ERROR_DEMO_CANT_BE_EXTENDED = 6
            PCGI_UNKNOWN_ERROR = 7
            PCGI_ERROR_LICENSE_CANT_BE_REMOVED = 8
            PCGI_ERROR_APPLICATION_IS_LOCKED = 9
            PCGI_ERROR_TRANSFER_IMPOSSIBLE = 10
            PCGI_ERROR_LICENSE_EXTENSION_ERROR = 11
            PCGI_ERROR_LIMITED_LICENSE_DISABLED = 12
            PCGI_ERROR_LICENSE_EXTENSION_DISABLED = 13
            PCGI_ERROR_INVALID_EXTENSION_PERIOD = 14
            PCGI_ERROR_EVALUATION_PERIOD_EXPIRED = 15
            PCGI_ERROR_LICENSE_EXPIRED = 16
            PCGI_ERROR_DEMO_MODE_DISABLED = 17
            PCGI_ERROR_LICENSE_UPDATE_DISABLED = 18
            PCGI_ERROR_INVALID_VALIDITY_PERIOD = 19
            PCGI_ERROR_SERIAL_NUMBERS_DISABLED = 20
            PCGI_ERROR_INVALID_SERIAL_NUMBER = 21
            PCGI_ERROR_ACTIVATION_FILE_DISABLED = 22
            PCGI_ERROR_ACTIVATION_FILE_ERROR = 23
            PCGI_ERROR_WRONG_PROTECTION_METHOD = 24
            PCGI_ERROR_USB_DRIVE_MISSING = 25    'Only 32-bit Windows version!
        End Enum

        ''' <summary>
        ''' Shared resolver used by every wrapper. It finds the loaded DLL, gets its "I10" export,
        ''' treats that export as the ID-to-address lookup, asks it for functionID, and wraps the
        ''' resulting address in a delegate of type fType. Any zero handle or address along the way
        ''' gives Nothing. The caller must pass a delegate type whose signature matches the native
        ''' function, because nothing here checks it.
        ''' </summary>
        Private Shared Function GetAlternateInterfaceFunction _
        (ByVal functionID As Integer, ByVal fType As Type) As [Delegate]

            Dim moduleHandle As IntPtr = _
                             GetModuleHandle(INTERFACE_DLL)
            If moduleHandle = 0 Then
                Return Nothing
            End If

            Dim procedureAddress As IntPtr = _
                             GetProcAddress(moduleHandle, "I10")
            If procedureAddress = 0 Then
                Return Nothing
            End If

            Dim altFunctionAddress _
                        As GetAltFunctionAddress = CType( _
                        Marshal.GetDelegateForFunctionPointer( _
                        procedureAddress, _
                        GetType(GetAltFunctionAddress)), _
                        GetAltFunctionAddress)

            Dim functionAddress As IntPtr = _
                             altFunctionAddress(functionID)
            If functionAddress = 0 Then
                Return Nothing
            End If

            ' The returned delegate is typed only as [Delegate], so callers cast it with CType to
            ' their specific delegate type.
            Return Marshal.GetDelegateForFunctionPointer( _
                             functionAddress, fType)
        End Function

        ''' <summary>
        ''' Fills pis from the DLL. PCGI_Size is set first so the DLL can check the structure
        ''' version, and the rest of the structure comes back through the ByRef parameter.
        ''' </summary>
        Public Shared Function GetInterfaceData _
            (ByRef pis As PCG_INTERFACE_STRUCT) As Integer

            ' Marshal.SizeOf gives the unmanaged, packed size, which is the size the DLL compares
            ' against. The managed size of the structure would not match.
            pis.PCGI_Size = Marshal.SizeOf(pis)

            Dim funct As Alt_GetInterfaceData = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.GetInterfaceData, _
                GetType(Alt_GetInterfaceData)), _
                Alt_GetInterfaceData)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(pis)
        End Function

        Public Shared Function UpdateCustomCounters _
            (ByRef pis As PCG_INTERFACE_STRUCT) As Integer

            pis.PCGI_Size = Marshal.SizeOf(pis)

            Dim funct As Alt_UpdateCustomCounters = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.UpdateCustomCounters, _
                GetType(Alt_UpdateCustomCounters)), _
                Alt_UpdateCustomCounters)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(pis)
        End Function

        ''' <summary>
        ''' Passes the activation code as an ANSI string and returns the DLL's code, for example 4
        ''' on success or 3 if already unlocked.
        ''' </summary>
        Public Shared Function UnlockApplication _
            (ByVal ActivationCode As String) As Integer

            Dim funct As Alt_UnlockApplication = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.UnlockApplication, _
                GetType(Alt_UnlockApplication)), _
                Alt_UnlockApplication)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(ActivationCode)
        End Function

        ''' <summary>
        ''' Returns the removal code as eight upper-case hex digits, for example 255 becomes
        ''' "000000FF". Returns "" if the function is unavailable or the DLL reports anything but
        ''' OK, so callers cannot tell those two cases apart.
        ''' </summary>
        Public Shared Function RemoveLicense() As String
            ' Assigning Nothing to a UInt32 gives 0. The DLL overwrites it through the ByRef
            ' parameter.
            Dim removalCode As UInt32 = Nothing

            Dim funct As Alt_RemoveLicense = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.RemoveLicense, _
                GetType(Alt_RemoveLicense)), _
                Alt_RemoveLicense)

            If funct Is Nothing Then
                Return ""
            End If

            Dim ret As Integer = funct(removalCode)

            If ret = ReturnCodes.PCGI_STATUS_OK Then
                Return removalCode.ToString("X8")
            Else
                Return ""
            End If

        End Function

        ''' <summary>
        ''' The 200-character buffer matches the width of the structure's activation code field.
        ''' NewActivationCode is only assigned on OK, so on failure the caller's variable keeps its
        ''' previous value.
        ''' </summary>
        Public Shared Function TransferLicense _
            (ByVal SiteCode As UInt32, ByRef NewActivationCode As String) As Integer

            Dim activationCode As New StringBuilder(200)

            Dim funct As Alt_TransferLicense = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.TransferLicense, _
                GetType(Alt_TransferLicense)), _
                Alt_TransferLicense)

            If funct Is Nothing Then
                Return -1
            End If

            Dim ret As Integer = funct(SiteCode, activationCode)

            If ret = ReturnCodes.PCGI_STATUS_OK Then
                NewActivationCode = activationCode.ToString()
            End If

            Return ret
        End Function

        Public Shared Function ExtendLicense _
            (ByVal ActivationCode As String) As Integer

            Dim funct As Alt_ExtendLicense = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.ExtendLicense, _
                GetType(Alt_ExtendLicense)), _
                Alt_ExtendLicense)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(ActivationCode)
        End Function

        ''' <summary>
        ''' Lets the DLL apply demo day and use limits to pis. CheckEcense calls this after
        ''' GetInterfaceData so it reads the limited values.
        ''' </summary>
        Public Shared Function CheckDemoLimitations _
            (ByRef pis As PCG_INTERFACE_STRUCT) As Integer

            pis.PCGI_Size = Marshal.SizeOf(pis)

            Dim funct As Alt_CheckDemoLimitations = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.CheckDemoLimitations, _
                GetType(Alt_CheckDemoLimitations)), _
                Alt_CheckDemoLimitations)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(pis)
        End Function

        Public Shared Function CheckLimitedLicense _
            (ByRef pis As PCG_INTERFACE_STRUCT) As Integer

            pis.PCGI_Size = Marshal.SizeOf(pis)

            Dim funct As Alt_CheckLimitedLicense = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.CheckLimitedLicense, _
                GetType(Alt_CheckLimitedLicense)), _
                Alt_CheckLimitedLicense)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(pis)
        End Function

        Public Shared Function FreeAppInstance() As Integer

            Dim funct As Alt_FreeAppInstance = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.FreeAppInstance, _
                GetType(Alt_FreeAppInstance)), _
                Alt_FreeAppInstance)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct()
        End Function

        Public Shared Function CountActiveInstances() As Integer

            Dim funct As Alt_CountActiveInstances = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.CountActiveInstances, _
                GetType(Alt_CountActiveInstances)), _
                Alt_CountActiveInstances)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct()
        End Function

        Public Shared Function CountActiveNetworkSeats() As Integer

            Dim funct As Alt_CountActiveNetworkSeats = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.CountActiveNetworkSeats, _
                GetType(Alt_CountActiveNetworkSeats)), _
                Alt_CountActiveNetworkSeats)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct()
        End Function

        ''' <summary>
        ''' Period is passed straight through; the DLL reports a bad range with code 19.
        ''' </summary>
        Public Shared Function SetLicenseValidityPeriod(ByVal Period As Integer) As Integer

            Dim funct As Alt_SetLicenseValidityPeriod = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.SetLicenseValidityPeriod, _
                GetType(Alt_SetLicenseValidityPeriod)), _
                Alt_SetLicenseValidityPeriod)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(Period)
        End Function

        Public Shared Function SetSerialNumber(ByVal SerialNumber As String) As Integer

            Dim funct As Alt_SetSerialNumber = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.SetSerialNumber, _
                GetType(Alt_SetSerialNumber)), _
                Alt_SetSerialNumber)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(SerialNumber)
        End Function

        Public Shared Function InvalidateSerialNumber() As Integer

            Dim funct As Alt_InvalidateSerialNumber = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.InvalidateSerialNumber, _
                GetType(Alt_InvalidateSerialNumber)), _
                Alt_InvalidateSerialNumber)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct()
        End Function

        Public Shared Function LoadActivationFile(ByVal ActivationFile As String) As Integer

            Dim funct As Alt_LoadActivationFile = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.LoadActivationFile, _
                GetType(Alt_LoadActivationFile)), _
                Alt_LoadActivationFile)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct(ActivationFile)
        End Function

        ''' <summary>
        ''' Function ID 16 is marked in the enum as 32-bit Windows only. On other builds the lookup
        ''' may return zero, and this returns -1.
        ''' </summary>
        Public Shared Function CheckForUsbDrive() As Integer

            Dim funct As Alt_CheckForUsbDrive = _
                CType(GetAlternateInterfaceFunction( _
                FunctionID.CheckForUsbDrive, _
                GetType(Alt_CheckForUsbDrive)), _
                Alt_CheckForUsbDrive)

            If funct Is Nothing Then
                Return -1
            End If

            Return funct()
        End Function

        ''' <summary>
        ''' Maps a DLL return code to a short message. MyReturnCode is ByRef but only read. Codes
        ''' with no Case, such as 21 or the -1 the wrappers return when the DLL is unreachable, fall
        ''' through and return Nothing.
        ''' </summary>
        Public Shared Function ReturnMessage(ByRef MyReturnCode As Integer) As String ' outputs a comment based on the return code of the Alt_GetInterfaceData subroutine
            Dim Mymessage As String
            Select Case MyReturnCode
                Case 0 '                PCGI_Status_OK = 0,            
                    Mymessage = "Ok"
                Case 1 '                PCGI_ERROR_WRONG_STRUCTURE_SIZE = 1,            
                    Mymessage = "Wrong structure size"
                Case 2 '               PCGI_ERROR_INVALID_ACTIVATION_CODE = 2,            
                    Mymessage = "invalid activation code "
                Case 3 '              PCGI_ERROR_ALREADY_UNLOCKED = 3,            
                    Mymessage = "application is already unlocked"
                Case 4 '            PCGI_SUCCESS_APPLICATION_UNLOCKED = 4,            
                    Mymessage = "application successfully unlocked"
                Case 5 '             PCGI_SUCCESS_DEMO_EXTENDED = 5,
                    Mymessage = "demo period successfully extended"
                Case 6 '             PCGI_ERROR_DEMO_CANT_BE_EXTENDED = 6,            
                    Mymessage = "demo period can't be extended for this application"
                Case 7 '                    PCGI_UNKNOWN_ERROR = 7,            
                    Mymessage = "unknown error"
                Case 8 '             PCGI_ERROR_LICENSE_CANT_BE_REMOVED = 8,            
                    Mymessage = "license can't be removed"
                Case 9 '      PCGI_ERROR_APPLICATION_IS_LOCKED = 9,            
                    Mymessage = "application is still in locked state"
                Case 10 '          PCGI_ERROR_TRANSFER_IMPOSSIBLE = 10,            
                    Mymessage = "license can't be transferred error"
                Case 11 ' PCGI_ERROR_LICENSE_EXTENSION_ERROR = 11,            
                    Mymessage = "license can't be extended"
                Case 12 '  PCGI_ERROR_LIMITED_LICENSE_DISABLED = 12,            
                    Mymessage = "limited license is disabled via activation code"
                Case 13 ' PCGI_ERROR_LICENSE_EXTENSION_DISABLED = 13,            
                    Mymessage = "license extension feature is disabled"
                Case 14 ' PCGI_ERROR_INVALID_EXTENSION_PERIOD = 14,            
                    Mymessage = "extension period is not valid (0-9999)"
                Case 15 ' PCGI_ERROR_EVALUATION_PERIOD_EXPIRED = 15,            
                    Mymessage = "evaluation period has expired"
                Case 16 'PCGI_ERROR_LICENSE_EXPIRED = 16,            
                    Mymessage = "license has expired"
                Case 17 ' PCGI_ERROR_DEMO_MODE_DISABLED = 17,            
                    Mymessage = "demo mode disabled"
                Case 18 ' PCGI_ERROR_LICENSE_UPDATE_DISABLED = 18,            
                    Mymessage = "license update is disabled"
                Case 19 ' PCGI_ERROR_INVALID_VALIDITY_PERIOD = 19,            
                    Mymessage = "invalid license validity period"
                Case 20 ' PCGI_ERROR_SERIAL_NUMBERS_DISABLED = 20,            
                    Mymessage = "serial numbers feature is disabled"
                Case 22 '    PCGI_ERROR_ACTIVATION_FILE_DISABLED = 22,        
                    Mymessage = "activation file feature is disabled"
                Case 23 'PCGI_ERROR_ACTIVATION_FILE_ERROR = 23,            
                    Mymessage = "unable to find, load or process activation file"
                Case 24 ' PCGI_ERROR_WRONG_PROTECTION_METHOD = 24,            
                    Mymessage = "wrong protection method"
                Case 25 ' PCGI_ERROR_USB_DRIVE_MISSING = 25,            
                    Mymessage = "USB protection: USB drive is not attached to computer"
            End Select
            Return Mymessage
        End Function
    End Class

    ''' <summary>
    ''' Looks for NETSETTINGS.txt, first next to the parent directory (release builds only), then
    ''' under Documents in the temporary files folder. It reads the first file that exists and
    ''' returns True only if both its first line (server name) and second line (port) are non-empty.
    ''' </summary>
    Public Function TempNetSettings() As Boolean 'this applies to network files
        Dim listofFolderPaths As New List(Of String)
        If VersionRelease Then
            ' The names are joined with no separator, so ParentDirectory and
            ' TemporaryFilesDirectory must already end with a path separator.
            Dim bpn As String = ParentDirectory & "NETSETTINGS.txt"
            listofFolderPaths.Add(bpn)
        End If


        Dim NetSettings As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString
        NetSettings = NetSettings & "\" & TemporaryFilesDirectory
        NetSettings = NetSettings & "NETSETTINGS.txt"
        listofFolderPaths.Add(NetSettings)

        ' Exit For stops at the first file that exists, even if reading it fails, so a broken
        ' first file hides a good second one.
        For i = 0 To listofFolderPaths.Count - 1
            If My.Computer.FileSystem.FileExists(listofFolderPaths(i)) = True Then
                Try
                    ' File number 155 is fixed, so it must not be open elsewhere when this runs.
                    ' FileClose sits after the Try so the file is closed even when LineInput
                    ' throws, for example on a file with fewer than two lines.
                    FileOpen(155, listofFolderPaths(i), OpenMode.Input)
                    ServerNameGLOBAL = LineInput(155)
                    ServerPortGLOBAL = LineInput(155)

                    ' The globals are assigned before this test, so a file with one blank line
                    ' still overwrites them while the function returns False.
                    If ServerNameGLOBAL <> "" And ServerPortGLOBAL <> "" Then _
                        TempNetSettings = True

                Catch ex As Exception

                End Try
                FileClose(155)
                Exit For
            End If

        Next
    End Function

    ''' <summary>
    ''' Loads the stored remote settings and shows the remote form when Caps Lock is on or labelstr
    ''' is non-empty. It returns early with labelstr "Other" or "Exit" as LaunchDXremote decided. It
    ''' prompts again if user name, password or activation code is still empty, asks DXremote for a
    ''' licence, and on success copies module states 0 to 6 into the feature flags.
    ''' </summary>
    Public Function CheckRemote(ByRef AlwaysShowFRM As Boolean, ByRef labelstr As String) As Boolean

        DXremote.ReadFromFile24()
        DXremote.ReadFromFile()
        ' Holding Caps Lock on start-up forces the form to appear even when stored credentials
        ' exist, so a user can change them.
        If My.Computer.Keyboard.CapsLock Then
            LaunchDXremote(labelstr)
        Else
            If labelstr <> "" Then LaunchDXremote(labelstr)
        End If

        If Other = 1 Then
            labelstr = "Other"
            Return False
        ElseIf Other = -1 Then
            labelstr = "Exit"
            Return False
        End If

        ' Second chance to enter credentials. Cancelling here (getVals False) returns False
        ' without touching labelstr or GeneralLicStatus.
        If DXremote.UserName = "" Or _
            DXremote.Pass = "" Or _
            DXremote.actCode = "" Then
            Dim frm As New FRM_RemoteDX(DXremote, "")
            If frm.getVals = False Then Return False
            If frm.StoreB Then
                DXremote.SaveToFile()
                ' The list file is only written when there is more than one activation entry.
                ' LaunchDXremote uses a different rule that also accepts a single entry.
                If frm.ACtList.Count > 1 Then
                    DXremote.SaveToFile24(frm.ACtList)
                End If
            End If
        End If

        CheckRemote = DXremote.GetLicense()

        If CheckRemote = False Then
            GeneralLicStatus = "License cannot be obtained"
            Return False
        End If

        GeneralLicStatus = "Remote license obtained"

        ' Module indexes map to flags in a fixed order: 0 helicals, 1 lateral, 2 non-helical
        ' version, 3 groups, 4 rafts, 5 FEM, 6 pile cap. Reordering modules on the remote side
        ' would switch the wrong features.
        VersionEnableHelicals = DXremote.ModuleIsActive(0)
        EnableLateralPileAnalysis = DXremote.ModuleIsActive(1)
        VersionNonHelical = DXremote.ModuleIsActive(2)
        EnablePileGroups = DXremote.ModuleIsActive(3)
        EnablePileRafts = DXremote.ModuleIsActive(4)
        EnableFEM = DXremote.ModuleIsActive(5)
        EnablePileCapDesign = DXremote.ModuleIsActive(6)

        ' Appends one "name: state" line per module after the header line, so the report lists
        ' every module in Modules, including ones not mapped above.
        For Each m In DXremote.Modules
            GeneralLicStatus &= vbNewLine & m.Name & ": " & m.IsActiveText
        Next

    End Function

    ''' <summary>
    ''' Shows the remote form and records its outcome in Other. A non-default licensingOption wins
    ''' even if values were entered. Then, if values were returned and the user asked to store them,
    ''' it saves the settings and the activation list.
    ''' </summary>
    Public Sub LaunchDXremote(Optional ret As String = "")
        Dim frm As New FRM_RemoteDX(DXremote, ret)
        If frm.licensingOption <> em_Choice.Not_Applicable Then
            Other = 1
        ElseIf frm.getVals = False Then
            Other = -1
        ElseIf frm.getVals = True Then
            Other = 0
        End If
        If frm.getVals = False Then Exit Sub
        If frm.StoreB Then
            DXremote.SaveToFile()
            If frm.ACtList.Count > 1 Then
                DXremote.SaveToFile24(frm.ACtList)
            ElseIf frm.ACtList.Count = 1 And DXremote.UserName <> "" And DXremote.Pass <> "" And DXremote.actCode <> "" Then
                DXremote.SaveToFile24(frm.ACtList)
            End If
        End If
    End Sub


End Module
