''' <summary>
''' A modal licensing window that reads license data from NetworkSettings.LicenseManager into
''' guardData, shows the status and machine identifiers, and lets the user enter the application,
''' activate with a key, or remove this PC from the license. The constructor runs
''' SetVariablesPCguard and then blocks in ShowDialog, so all interaction happens inside New.
''' OkButton dispatches on the checked radio button and calls back into SetVariablesPCguard after a
''' successful unlock so the displayed status is refreshed. The form never closes itself; each exit
''' path calls Hide, and the public VALlicensed field records whether use was granted.
''' </summary>
Public Class FRM_ActivatePC_Guard

    ''' <summary>
    ''' Set to True only on the branches in the OK handler that accept use; every other way out
    ''' leaves it unchanged.
    ''' </summary>
    Public VALlicensed As Boolean
    ''' <summary>
    ''' Counts rejected unlock codes; the form hides when this reaches exactly 3.
    ''' </summary>
    Public FailedAttempts As Integer
    Dim guard As New NetworkSettings.LicenseManager
    ''' <summary>
    ''' Passed to GetInterfaceData and CheckDemoLimitations, then read by both SetVariablesPCguard
    ''' and the OK handler, so it must be loaded before any button is handled.
    ''' </summary>
    Dim guardData As NetworkSettings.LicenseManager.LicenseData
    ''' <summary>
    ''' When False, the one-more-use warning in the OK handler is suppressed but access is still
    ''' granted.
    ''' </summary>
    Public ShowDebugLic As Boolean
    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Must follow InitializeComponent because it writes to the form's controls.
        SetVariablesPCguard()
        ' Blocks until a handler calls Hide, so construction does not return while the window is
        ' open.
        Me.ShowDialog()
    End Sub


    Private Sub BTN_Activate_Click(sender As Object, e As EventArgs)
        KeyTextBox.Enabled = True
    End Sub

    Private Sub SetVariablesPCguard()
        Dim stu As String
        Try
            ' stu is reassigned between steps so the outer catch can prefix the exception with the
            ' last text it holds.
            NetworkSettings.LicenseManager.GetInterfaceData(guardData)
            stu = "Failed data transmission from interface dll"
            NetworkSettings.LicenseManager.CheckDemoLimitations(guardData)
            stu = "Failed CheckDemoLimitations from Lakeview 00000 dll"
            Dim hgt As String
            Dim llun As String = "<Activation Code Error>"
            hgt = guardData.UseCount
            stu = "Failed CPC_idNZstr from Lakeview 00000 dll"
            stu = "ckx= " & CStr(guardData.Kx1)
            ' Each part is padded to at least four hex digits by HexFormat, e.g. 255 becomes 00FF,
            ' giving four dash-separated groups.
            Dim CPC_id As String = HexFormat(guardData.Kx1) & "-" & HexFormat(guardData.Ky1) & "-" & HexFormat(guardData.Kz1) & "-" & HexFormat(guardData.Kl1)
            stu = "Failed CPC_id from Lakeview 00000 dll"
            Dim CPC_idraw As String
            Try
                Dim hgjyyo As Long = guardData.CpcNumber
                CPC_idraw = HexFormat(hgjyyo)
                stu = "Failed CPC_idraw convert"
            Catch ex As Exception
                stu = "Failed CPC_idraw from Lakeview 00000 dll =" & CStr(guardData.CpcNumber)
                CPC_idraw = HexFormatLong(guardData.CpcNumber)
            End Try

            ' Both tests compare strings, so LicenseMode and StatusCode are matched against the
            ' text "1".
            If guardData.LicenseMode = CStr(1) Then
                llun = "LAP Licensing Active"
                InfoPanel.Visible = True
                ActivateRadio.Enabled = True
                RemoveRadio.Enabled = False

            ElseIf guardData.StatusCode.ToString = CStr(1) Then
                'Demo limit condition
                llun = "Demo Ready for 3 Use"
                ActivateRadio.Enabled = True
            Else
                llun = "Restricted from Running Application in Current State"
                InfoPanel.Visible = False
            End If

            stu = "Failed CPC_idraw from Windows Computer"
            ' Controls are filled only after every lookup has succeeded; any exception above skips
            ' all four assignments.
            StatusBox.Text = llun
            MessageLabel.Text = hgt
            HardwareIdBox.Text = CPC_idraw
            SecondIdBox.Text = CPC_id
        Catch ex As Exception
            MsgBox(stu & " and the following error: " & ex.ToString, MsgBoxStyle.OkOnly, "")
        End Try
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        Dim DebugMsg As Boolean
        Dim stu As String
        ' Each radio section is tested in turn.
        If EnterApplicationRadio.Checked = True Then
            If guardData.LicenseMode = CStr(2) Then
                If guardData.UseCount > 0 Then
                    ' Reached only when LicenseMode is "2" and UseCount is positive; a zero or
                    ' negative count shows a message without granting use.
                    MsgBox("Welcome to your next 7 day use of Brightfield Engineering", vbOKOnly, "Demo " & CStr(guardData.UseCount) & ":")
                    VALlicensed = True
                    Me.Hide()
                Else
                    MsgBox("FIRST DAY USE", vbOKOnly, "Demo")
                End If
            ElseIf guardData.StatusCode.ToString = CStr(2) Then
                ' Setting this flag makes the activation section at the end of the handler skip.
                DebugMsg = True
                If ShowDebugLic Then
                    MsgBox("ACTIVE in the current time period. You can only use the app 1 more time on this computer. Otherwise, contact Brightfield Engineering for an Extension.",
                    MsgBoxStyle.OkOnly, "Not Commissioned on this PC")
                End If
                VALlicensed = True
                Me.Hide()
            Else
                ' Any other status code is turned into text by ReturnMessage and the handler exits
                ' without granting use.
                Dim Vxc As String = NetworkSettings.LicenseManager.ReturnMessage(guardData.StatusCode)
                MsgBox(Vxc & " ", vbOKOnly, "Not Commissioned on this PC")
                Exit Sub
            End If
        End If

        If RemoveRadio.Checked = True Then
            If guardData.StatusCode.ToString = CStr(2) Then
                Dim result As MsgBoxResult = MsgBox("Remove this PC from this License Agreement and make it available to other PCs?", MsgBoxStyle.YesNo, "Remove Computer?")

                If result = MsgBoxResult.Yes Then
                    ' User chose Yes.


                    Dim CPCfromField As String = KeyTextBox.Text
                    Dim CPC_idThisComp As String = guardData.Cpc_id
                    ' Removal only proceeds when the typed text exactly matches the Cpc_id held in
                    ' guardData.
                    If CPC_idThisComp = CPCfromField Then

                        Dim Ztual As String = NetworkSettings.LicenseManager.RemoveLicense()
                        ' A non-empty return is taken as the new code and shown in RemoveKeyBox;
                        ' the UI then disables the other options and the OK button.
                        If Ztual <> "" Then
                            stu = "COMPUTER REMOVED FROM CORPORATE LEDGER LISTING. NEW Code:"
                            RemoveKeyBox.Text = Ztual
                            ActivateRadio.Enabled = False
                            ExtendRadio.Enabled = False
                            EnterApplicationRadio.Enabled = False
                            RemovePanel.Visible = True
                            OkButton.Enabled = False
                            StatusBox.Text = "CHOOSE NEW APPLICATION ACTIVATION CODE:"
                        Else
                            stu = "COMPUTER NOT REMOVED FROM CORPORATE LEDGER LISTING. Failed Due to Program error"
                        End If
                        MsgBox(stu, vbOKOnly, "Computer Removed Code")
                        Exit Sub
                    Else
                        MsgBox("This Computer cannot process your requested removal code based on the entered computer name", vbOKOnly)
                    End If
                    Exit Sub
                End If
            Else
                MsgBox("This Computer has no activation available for removal", vbOKOnly, "Remove from Computer Options:")
            End If
        End If

        If DebugMsg <> True Then
            If ActivateRadio.Checked Then
                ' UnlockApplication's numeric result is both mapped to a message and tested
                ' against 4, which this code treats as a successful unlock.
                Dim vmn As Integer = NetworkSettings.LicenseManager.UnlockApplication(KeyTextBox.Text)
                Dim tyu As String = NetworkSettings.LicenseManager.ReturnMessage(vmn)

                If CInt(vmn) <> 4 Then
                    'failed attempts
                    FailedAttempts += 1
                Else
                    'passed key
                    SetVariablesPCguard()
                    ActivateRadio.Enabled = False
                    EnterApplicationRadio.Checked = True
                End If
                MsgBox(tyu, MsgBoxStyle.OkOnly)
                ' Checked after the message box; on the third failure the form hides with
                ' VALlicensed still False.
                If FailedAttempts = 3 Then
                    Me.Hide()
                End If
                If CInt(vmn) = 4 Then
                    VALlicensed = True
                    Me.Hide()
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Left-pads the hex text with zeros to a minimum of four digits; longer values are returned
    ''' unchanged.
    ''' </summary>
    Private Function HexFormat(value As Integer) As String
        Dim a1 As String = Hex(value)
        If a1.Length < 4 Then
            Dim aaz As Integer = a1.Length
            For n As Integer = 1 To 4 - aaz
                a1 = "0" & a1
            Next
        End If
        Return a1
    End Function

    ''' <summary>
    ''' Each missing digit adds two zeros, e.g. Hex(255) = "FF" is two short, so the result is
    ''' "0000FF".
    ''' </summary>
    Public Function HexFormatLong(num As Long) As String
        Dim a1 As String = Hex(num)
        If a1.Length < 4 Then
            Dim aaz As Integer = a1.Length
            For n As Integer = 1 To 4 - aaz
                a1 = "00" & a1
            Next
        End If
        Return a1
    End Function


    ''' <summary>
    ''' Each missing digit adds four zeros, e.g. "FF" becomes "00000000FF".
    ''' </summary>
    Public Function HexFormatLong(num As Double) As String
        Dim a1 As String = Hex(num)
        If a1.Length < 4 Then
            Dim aaz As Integer = a1.Length
            For n As Integer = 1 To 4 - aaz
                a1 = "0000" & a1
            Next
        End If
        Return a1
    End Function


    Private Sub RB_Activate_CheckedChanged(sender As Object, e As EventArgs) Handles ActivateRadio.CheckedChanged
        If ActivateRadio.Checked Then
            ' The key box is enabled for the activate, extend and remove options and disabled for
            ' entering the application.
            KeyTextBox.Enabled = True
        End If
    End Sub

    Private Sub RB_Extend_CheckedChanged(sender As Object, e As EventArgs) Handles ExtendRadio.CheckedChanged
        If ExtendRadio.Checked Then
            KeyTextBox.Enabled = True
        End If
    End Sub

    Private Sub RB_Remove_CheckedChanged(sender As Object, e As EventArgs) Handles RemoveRadio.CheckedChanged
        If RemoveRadio.Checked Then
            KeyTextBox.Enabled = True
        End If
    End Sub

    Private Sub RB_EnterApplication_CheckedChanged(sender As Object, e As EventArgs) Handles EnterApplicationRadio.CheckedChanged
        If EnterApplicationRadio.Checked Then
            KeyTextBox.Enabled = False
        End If
    End Sub

    Private Sub BTN_Exit_Click(sender As Object, e As EventArgs) Handles ExitButton.Click
        ' Hides without changing VALlicensed.
        Me.Hide()
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles ConvertButton.Click
        Try
            ' CLng parses the box as a number in decimal, so text that is not a valid number, such
            ' as the hex shown by SetVariablesPCguard, throws and lands in the catch.
            Dim ckxS As Long = CLng(HardwareIdBox.Text)
            Dim ckz3 As String = HexFormatLong(ckxS)
            HardwareIdBox.ReadOnly = False
            MsgBox("CPC ID:" & vbCrLf & ckz3, vbOKOnly)

        Catch ex As Exception
            MsgBox("Unable to Create and Copy to Clipboard " & ex.ToString, MsgBoxStyle.OkOnly, "Error in Copy to Clipboard")
        End Try

    End Sub

    Private Sub BTN_MID04_Click(sender As Object, e As EventArgs) Handles ReadButton.Click
        Try
            Dim ckx As Long = guardData.Kl1
            ' Replaces the dashed identifier in SecondIdBox with Kl1 alone in decimal, while the
            ' message shows it padded in hex.
            SecondIdBox.Text = CStr(ckx)
            Dim ckz3 As String = HexFormatLong(ckx)
            SecondIdBox.ReadOnly = False
            MsgBox("CPC ID:" & vbCrLf & ckz3, vbOKOnly)

        Catch ex As Exception
            MsgBox("Unable to Create and Copy to Clipboard " & ex.ToString, MsgBoxStyle.OkOnly, "Error in Copy to Clipboard")
        End Try
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles FirstLink.LinkClicked
        ' FirstLink and ThirdLink open the same page; SecondLink and FourthLink open the same mail
        ' address through the system's default handler.
        Process.Start("https://www.foundationsoft.example/trainings.php")
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles SecondLink.LinkClicked
        Process.Start("mailto:sales@foundationsoft.example")
    End Sub

    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles ThirdLink.LinkClicked
        Process.Start("https://www.foundationsoft.example/trainings.php")
    End Sub

    Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles FourthLink.LinkClicked
        Process.Start("mailto:sales@foundationsoft.example")
    End Sub
End Class
