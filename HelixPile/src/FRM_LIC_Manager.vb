''' <summary>
''' A license-status dialog and its shared module that query a USB protection key through one shared
''' ProtectionHelper and copy the results into application-wide flags. Each constructor builds a
''' fresh helper from demoUPW, fills the status box from CheckCurrentUSBstatus, then blocks in
''' ShowDialog. The buttons re-run single checks, report them in message boxes and overwrite the
''' same global flags. CheckCurrentUSBstatus checks, in order, the network status, the key, the
''' version string, the module flags and the network seats, then builds a text report. The
''' module-check functions use _protectionHelper without a null check, so a constructor or
''' CheckMainVersion must create it first.
''' </summary>
Public Class FRM_Marks

    ''' <summary>
    ''' Holds the result of CheckSoilSpecialUBonly; the ByRef constructor hands it back to its
    ''' caller, so any button that reassigns it changes what the caller receives.
    ''' </summary>
    Public VALM As Boolean
    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Replaces any existing shared helper, so every later check in MOD_MARKS uses one built
        ' with demoUPW.
        MOD_MARKS._protectionHelper = New ProtectionHelper(MOD_MARKS.demoUPW)

        TXT_Status.Text = CheckCurrentUSBstatus()

        ' ShowDialog blocks, so New returns only after the user closes the form.
        ShowDialog()
    End Sub

    Sub New(ByRef IsTestB As Boolean)

        ' This call is required by the designer.
        InitializeComponent()

        MOD_MARKS._protectionHelper = New ProtectionHelper(MOD_MARKS.demoUPW)

        TXT_Status.Text = CheckCurrentUSBstatus()

        ' The caller's flag is set before the dialog opens, in case the dialog is closed without
        ' any further check.
        IsTestB = CheckSoilSpecialUBonly()
        VALM = IsTestB

        ShowDialog()

        ' Copied back after ShowDialog returns, so a VALM update from BTN_CheckALL or
        ' BTN_Check_License_Status reaches the caller.
        IsTestB = VALM
    End Sub
    Private Sub BTN_Check_MainLicense_Click(sender As Object, e As EventArgs) Handles BTN_Check_MainLicense.Click

        USBkeyFound = MOD_MARKS.CheckMainVersion()

        Dim vera As String
        ' vera is read only when a key was found; otherwise it stays Nothing and is never shown.
        If USBkeyFound Then vera = _protectionHelper.GetUSBserial()

        If USBkeyFound Then
            MsgBox("USB Key found with serial:" & vera)
            Exit Sub
        End If
        MsgBox("USB key does not match software")
    End Sub
    Private Sub BTN_CheckALL_Click(sender As Object, e As EventArgs) Handles BTN_CheckALL.Click
        TXT_Status.Text = CheckCurrentUSBstatus()

        VALM = CheckSoilSpecialUBonly()
    End Sub
    Private Sub BTN_CheckModule1_Click(sender As Object, e As EventArgs) Handles BTN_CheckModule1.Click
        Dim sModName As String

        sModName = "Helical piles"
        ' Assigns the global module flag, so pressing this button changes the module status for
        ' the whole program, not just the message.
        VersionEnableHelicals = CheckModule1()

        If VersionEnableHelicals Then
            MsgBox(sModName & " is active")
            Exit Sub
        End If
        MsgBox(sModName & " is not active")

    End Sub
    Private Sub BTN_CheckModule2_Click(sender As Object, e As EventArgs) Handles BTN_CheckModule2.Click
        Dim sModName As String

        sModName = "Regular pile types"
        VersionNonHelical = CheckModule2()
        If VersionNonHelical Then
            MsgBox(sModName & " is active")
            Exit Sub
        End If
        MsgBox(sModName & " is not active")
    End Sub
    Private Sub BTN_CheckModule_3_Click(sender As Object, e As EventArgs) Handles BTN_CheckModule_3.Click
        Dim sModName As String

        sModName = "Lateral analysis"
        EnableLateralPileAnalysis = CheckModule3()
        If EnableLateralPileAnalysis Then
            MsgBox(sModName & " is active")
            Exit Sub
        End If
        MsgBox(sModName & " is not active")
    End Sub

    Private Sub BTN_CheckNetworkUSB_Click(sender As Object, e As EventArgs) Handles BTN_CheckNetworkUSB.Click
        VersionIsNetwork = MOD_MARKS.CheckNetworkVersion()

        If VersionIsNetwork Then
            MsgBox("Network key found with maximum users")
            Exit Sub
        End If
        MsgBox("USB key is not a network version")
    End Sub

    Private Sub BTN_PCGUARD_Click(sender As Object, e As EventArgs) Handles BTN_PCGUARD.Click
        Dim PCGguardFRM As FRM_ActivatePC_Guard
        PCGguardFRM = New FRM_ActivatePC_Guard
        ' The form is created but never shown; VALlicensed is read straight from the new instance.
        Dim VAL_LIC As Boolean = PCGguardFRM.VALlicensed
        Dim VAL_LIC_S As String = "Program is not licensed (PCGC)"

        If VAL_LIC Then VAL_LIC_S = "Program is licensed (PCGC)"

        MsgBox(VAL_LIC_S,, MyProgName & ": License check")
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles BTN_Check_License_Status.Click
        Dim b As String = ""
        CheckSoilSpecial(b)
        ' The box shows GeneralLicStatus, not the string passed to CheckSoilSpecial.
        TXT_Status.Text = GeneralLicStatus

        VALM = CheckSoilSpecialUBonly()
    End Sub
End Class

Module MOD_MARKS
    Public _protectionHelper As ProtectionHelper
    Public ShowActivateDialog As Boolean                    'this boolean variable could be used to determine if we should show activation form

    Public VerUBS As String
    Public USBkeyFound As Boolean
    Public PerformNetworkCheck As Boolean

    Public demoUPW As String = "YOUR_DONGLE_PASSWORD"
    Public tempMaxNet As String = "Maximum number of network users has been reached."
    Public Function CheckMainVersion() As Boolean
        Dim S1 As Boolean

        ' This is the only check that creates a missing helper, and it passes Nothing as the
        ' password.
        If _protectionHelper Is Nothing Then _protectionHelper = New ProtectionHelper(Nothing)

        Try
            ' On an exception the error is shown and S1 keeps its default False, so a failed read
            ' counts as no key.
            S1 = _protectionHelper.checkBox()
        Catch ex As Exception
            MsgBox(ex.ToString, , "USB error")
        End Try

        Return S1
    End Function

    Public Function CheckModule1() As Boolean
        ' Each numbered module check passes the password bytes and one Modules member; a null
        ' helper throws here.
        Return _protectionHelper.checkModule(Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.first)
    End Function
    Public Function CheckModule2() As Boolean
        Return _protectionHelper.checkModule(Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.second)
    End Function
    Public Function CheckModule3() As Boolean
        Return _protectionHelper.checkModule(Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.third)
    End Function
    Public Function CheckModule4() As Boolean
        Return _protectionHelper.checkModule(Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.fourth)
    End Function
    Public Function CheckModule5() As Boolean
        Return _protectionHelper.checkModule(Text.Encoding.ASCII.GetBytes(demoUPW), ProtectionHelper.Modules.fifth)
    End Function
    Public Function CheckModuleFEM() As Boolean
        ' FEM and pile-cap checks use checkModuleX with a numeric id (40 and 48) instead of a
        ' Modules member.
        Dim aXX As UInteger = 40
        Return _protectionHelper.checkModuleX(Text.Encoding.ASCII.GetBytes(demoUPW), aXX)
    End Function
    Public Function CheckModulePileCap() As Boolean
        Dim aXX As UInteger = 48
        Return _protectionHelper.checkModuleX(Text.Encoding.ASCII.GetBytes(demoUPW), aXX)
    End Function
    Public Function CheckNetworkVersion() As Boolean
        'Check if any USB is even plugged in.

        PerformNetworkCheck = CheckIfNetworkCheckCanBePerformed()

        Dim U2 As Boolean
        ' U2 defaults to False, so the result is False whenever the precheck says no network check
        ' can be made.
        If PerformNetworkCheck Then U2 = _protectionHelper.isNetworkBox()

        Return U2

    End Function
    Public Function CheckModuleVersion() As String

        Dim b As String = ""
        If Not b = "" Then Exit Function

        ' The string read with id 96UI is later compared with VerDes to decide whether the key is
        ' proper.
        Return _protectionHelper.checkStandardDataObject(Text.Encoding.ASCII.GetBytes(demoUPW), 96UI)
    End Function

    Public Function CheckCurrentUSBstatus() As String
        'RESET all License related values
        VersionIsNetwork = CheckNetworkVersion()

        USBkeyFound = CheckMainVersion()

        VerUBS = CheckModuleVersion()

        ' A key whose version string differs from VerDes.ToString is treated as not found, and the
        ' module flags below are not refreshed.
        If Not VerUBS = VerDes.ToString Then USBkeyFound = False

        ' When the key is not proper, module flags keep whatever values they held before; nothing
        ' resets them to False.
        If USBkeyFound Then
            VersionEnableHelicals = CheckModule1()
            VersionNonHelical = CheckModule2()
            EnableLateralPileAnalysis = CheckModule3()

            EnablePileGroups = CheckModule4()
            EnablePileRafts = CheckModule5()
            EnableFEM = CheckModuleFEM()
            EnablePileCapDesign = CheckModulePileCap()
        End If

        Dim NetMax As Integer

        ' CheckNetLicense takes USBkeyFound ByRef and can set it to False when no seat is free,
        ' which the report then shows.
        If VersionIsNetwork And USBkeyFound = True Then CheckNetLicense(USBkeyFound, NetMax)

        Dim s As String
        s = "USB Key found and is proper: " & USBkeyFound & vbNewLine
        ' Appends the seven module lines after the first line; the network line is added last.
        SetLicReportStrings(s)
        s = s & "key is network: " & VersionIsNetwork
        Return s
    End Function

    ''' <summary>
    ''' Unlike the string overload, this one checks the key before the network status, skips the
    ''' version comparison and returns the key result, with the report passed out through s.
    ''' </summary>
    Public Function CheckCurrentUSBstatus(ByRef s As String) As Boolean
        USBkeyFound = CheckMainVersion()

        If USBkeyFound Then
            VersionEnableHelicals = CheckModule1()
            VersionNonHelical = CheckModule2()
            EnableLateralPileAnalysis = CheckModule3()

            EnablePileGroups = CheckModule4()
            EnablePileRafts = CheckModule5()
            EnableFEM = CheckModuleFEM()
            EnablePileCapDesign = CheckModulePileCap()
        End If

        VersionIsNetwork = CheckNetworkVersion()

        Dim NetMax As Integer

        If VersionIsNetwork And USBkeyFound = True Then CheckNetLicense(USBkeyFound, NetMax)

        s = "USB Key found and is proper: " & USBkeyFound & vbNewLine
        SetLicReportStrings(s)
        s = s & "key is network: " & VersionIsNetwork

        Return USBkeyFound
    End Function
    Public Sub SetLicReportStrings(ByRef s As String)
        s = s & "Module 1, Helical piles: " & VersionEnableHelicals & vbNewLine
        s = s & "Module 2, Regular piles " & VersionNonHelical & vbNewLine
        s = s & "Module 3, Lateral analysis: " & EnableLateralPileAnalysis & vbNewLine

        s = s & "Module 4, Pile Groups: " & EnablePileGroups & vbNewLine
        s = s & "Module 5, Pile Rafts: " & EnablePileRafts & vbNewLine
        s = s & "Module 6, FEM: " & EnableFEM & vbNewLine
        s = s & "Module 7, Pile cap design " & EnablePileCapDesign & vbNewLine
    End Sub
    Public Sub CheckNetLicense(ByRef USBfound As Boolean, ByRef nNetMax As Integer)

        If USBfound Then
            Dim freeNet As Byte = _protectionHelper.freeNetworkSeats()
            ' firstRun is shared, so only the first call in a run locks a seat.
            If ProtectionHelper.firstRun Then
                'lock the license right away
                _protectionHelper.lockLicense()
                ' For example, freeNet 3 gives nNetMax 2; freeNet 0 gives -1, which clears
                ' USBfound and shows the warning.
                nNetMax = freeNet - 1 'because we assume the license will be using a seat after we lock it
                If nNetMax < 0 Then
                    USBfound = False
                    MsgBox(tempMaxNet, , ": Warning")
                End If

                ' Cleared even when no seat was free, so later calls never try to lock again.
                ProtectionHelper.firstRun = False
            Else
                ' Later calls report the free seats without subtracting one, because the seat was
                ' already taken on the first run.
                nNetMax = freeNet
            End If

        End If

    End Sub


End Module
