''' <summary>
''' Modal license-type picker. The constructor turns the caller's code a into an internal state in
''' selectedLicenseing, sets the check boxes from that state, then shows the form as a dialog and
''' waits. Clicks on the three option boxes change the state and redraw the boxes through
''' getCkBoxes. The two buttons record in GetVals whether to accept, then hide the form, which ends
''' ShowDialog. The constructor then turns the state into a MsgBoxResult left in val; a itself is
''' never written back.
''' </summary>
Public Class FRM_LicenseSelection
    Public selectedLicenseing As Integer = -1  '//Specifies shich Helix/Deep system is active
    Public StandardCloudLicensing As Integer = 1 'specifies if this user is using a Standard Helix Cloud Location Licensing
    Public UsbSingleLicensing As Integer = 1 'specifies if this user is using a  Usb Singl;e Workstation Licensing
    Public UsbNetworkLicensing As Integer = 1
    Friend Sub New(ByRef a As Integer)
        ' This call is required by the designer.
        InitializeComponent()


        UsbOptionsPanel.Visible = True

        ' Codes map as 0 to 1, 1 to 0, 2 to 3 and 3 to 1. A value outside 0 to 3 keeps the default
        ' -1, which getCkBoxes and the result mapping both ignore.
        Select Case a
            Case 0
                selectedLicenseing = 1
                CloudOptionsCheckBox.Checked = True
                UsbOptionsPanel.Visible = True

            Case 1
                selectedLicenseing = 0
                UsbOptionsPanel.Visible = False
                CloudOptionsCheckBox.Checked = False
            Case 2
                selectedLicenseing = 3
                UsbOptionsPanel.Visible = False
                CloudOptionsCheckBox.Checked = False

            Case 3
                '//Allow reasks for License Usage Type
                selectedLicenseing = 1
                CloudOptionsCheckBox.Checked = True

        End Select
        getCkBoxes()

        ' val starts as the input code, so that code survives when no result case below matches,
        ' for example state 3 after accepting.
        val = a
        Me.ShowDialog()

        ' GetVals starts True and only the buttons change it, so closing the window any other way
        ' counts as accepting.
        If GetVals Then

            ' Example: input 1 gives state 0, and accepting yields MsgBoxResult.No (7); state 1
            ' yields Yes (6).
            Select Case selectedLicenseing
                Case 0

                    val = MsgBoxResult.No
                    Exit Select
                Case 1

                    val = MsgBoxResult.Yes
                    Exit Select
                Case 2
                    val = MsgBoxResult.Retry
            End Select
        Else


            ' On cancel, only an input code of 0 is rewritten, to No; other codes come back
            ' unchanged.
            If val = 0 Then
                val = MsgBoxResult.No

            End If

        End If


    End Sub
    ''' <summary>
    ''' Redraws the three boxes for states 0 to 2; state 3 has no case here, so the boxes keep
    ''' whatever they showed.
    ''' </summary>
    Private Sub getCkBoxes()

        Select Case selectedLicenseing

            Case 0
                CloudCheckBox.Checked = False
                UsbSingleCheckBox.Checked = True
                UsbNetworkCheckBox.Checked = True


            Case 1
                CloudCheckBox.Checked = True
                UsbSingleCheckBox.Checked = False
                UsbNetworkCheckBox.Checked = True

            Case 2
                CloudCheckBox.Checked = True
                UsbSingleCheckBox.Checked = True
                UsbNetworkCheckBox.Checked = False

        End Select

    End Sub

    Private Sub CkBx_DX_CLOUD2_CheckedChanged(sender As Object, e As EventArgs) Handles CloudOptionsCheckBox.CheckedChanged


        Select Case CloudOptionsCheckBox.Checked

            Case True
                Select Case CloudOptionsCheckBox.Checked

                    Case 0
                        UsbOptionsPanel.Visible = False

                End Select
            ' Unchecking the box shows the USB options panel.
            Case Else
                UsbOptionsPanel.Visible = True

        End Select


    End Sub

    Private Sub CkBx_DX_CLOUD_CheckedChanged(sender As Object, e As EventArgs) Handles CloudCheckBox.Click
        ' The click has already toggled the box, so it is forced back on; clicking a selected
        ' option cannot clear it.
        CloudCheckBox.Checked = True
        selectedLicenseing = 1
        getCkBoxes()
    End Sub

    Private Sub CheckBox2_CheckedChanged(sender As Object, e As EventArgs) Handles UsbSingleCheckBox.Click

        UsbSingleCheckBox.Checked = True
        selectedLicenseing = 0
        getCkBoxes()

    End Sub

    Private Sub Chck_Usb_Network_CheckedChanged(sender As Object, e As EventArgs) Handles UsbNetworkCheckBox.Click


        UsbNetworkCheckBox.Checked = True
        ' State 3 matches no case in getCkBoxes, so the other boxes are left as they were.
        selectedLicenseing = 3
        getCkBoxes()
    End Sub



    Private Sub Button1_Click_1(ByVal a As Object, ByVal e As EventArgs) Handles LeftButton.Click

        GetVals = False
        Me.Hide()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles RightButton.Click

        GetVals = True
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Declared As Object, so If GetVals relies on late-bound conversion to Boolean.
    ''' </summary>
    Public GetVals As Object = True
    Public val As Integer = 1


    ''' <summary>
    ''' Ignores the incoming value: always stores MsgBoxResult.Retry (4) into the caller's variable
    ''' and returns it.
    ''' </summary>
    Public Shared Function GoToNew(ByRef MyVal As Integer) As Integer

        MyVal = MsgBoxResult.Retry

        Return MyVal


    End Function

End Class
