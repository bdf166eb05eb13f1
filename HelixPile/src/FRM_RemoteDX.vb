''' <summary>
''' Modal dialog that collects a user name, password and activation code into a DXremoteCheck passed
''' by reference, and keeps an editable set of saved entries. The constructor fills the controls
''' from that object, builds three index-aligned lists from ACtList, reads the license mode from a
''' settings file, then blocks in ShowDialog. OK and Cancel only hide the form and set getVals.
''' After an OK, the constructor writes the trimmed fields, the mapped license mode and a rebuilt
''' ACtList back. Selecting in the combo loads an entry by indexselection; text changes write it
''' back only when Fix is False and Changing is True.
''' </summary>
Public Class FRM_RemoteDX
  Public getVals As Boolean
  Public StoreB As Boolean
  Public showpassword As Boolean = True
  Public showActivationCode As Boolean = True
  Public licensingOption As Integer = 1
  Public ApplicationKill As Boolean = True
  Public NetWorkCheck As Boolean = True
  Public Usernames As New List(Of String)
  Public Passwords As New List(Of String)
  Public ActivCodes As New List(Of String)
  ''' <summary>
  ''' Index shared by the combo box and the three lists; -1 means nothing chosen yet, which blocks
  ''' updateusers.
  ''' </summary>
  Public indexselection As Integer = -1
  ''' <summary>
  ''' Cleared while SelectedIndexChanged fills the fields, so the resulting TextChanged events do
  ''' not write those values back.
  ''' </summary>
  Public Changing As Boolean = True
  Public ACtList As List(Of List(Of String))
  ''' <summary>
  ''' False only while the remove handler runs, so updateusers stores edits only during a removal.
  ''' </summary>
  Private Fix As Boolean = True
  Private LicensingOptionsOnline As Integer
  Private isOnlineLicense As Boolean

  Friend Sub New(ByRef a As MOD_DeepEXcloud.DXremoteCheck, Optional b As String = "")
    InitializeComponent()



    ' updatefrm must set ACtList and the controls before get_Data reads them.
    updatefrm(a)
    get_Data()
    initialiselicensemode()
    If My.Computer.Keyboard.CapsLock = True Then
      If My.Computer.Keyboard.CapsLock = False Then

        SelectLicenseButton.Visible = False
      End If
    Else
      SelectLicenseButton.Visible = True
    End If
    If b = "DeepGIS" Then
      SelectLicenseButton.Visible = False
    End If


    FooterLabel.Text = b

    ' For example mode 0 becomes option 1, which LicensingOptions maps back to 0.
    licensingOption = LicensingOptionsToNew(a.LicenseMode)
    ' Returns once an OK or Cancel click hides the form; getVals tells which.
    ShowDialog()

    If getVals = True Then
      a.UserName = UserNameComboBox.Text
      ' Every leading and trailing M is dropped, so MMabcM becomes abc; the password and code are
      ' treated the same way.
      a.UserName = a.UserName.TrimStart("M"c)
      a.UserName = a.UserName.TrimEnd("M"c)

      a.Pass = PasswordTextBox.Text
      a.Pass = a.Pass.TrimStart("M"c)
      a.Pass = a.Pass.TrimEnd("M"c)

      a.actCode = ActivationCodeTextBox.Text
      a.actCode = a.actCode.TrimStart("M"c)
      a.actCode = a.actCode.TrimEnd("M"c)

      a.LicenseMode = LicensingOptions()
      StoreB = False

      changelist()

    End If


  End Sub


  ''' <summary>
  ''' Writes one row per index as user name, password, code, including the empty entry at index 0;
  ''' ACtList is cleared in place, so it must already hold a.EncrList.
  ''' </summary>
  Private Sub changelist()
    ACtList.Clear()
    For i = 0 To ActivCodes.Count - 1
      Dim tem As New List(Of String)
      tem.Add(Usernames(i))
      tem.Add(Passwords(i))
      tem.Add(ActivCodes(i))
      ACtList.Add(tem)
    Next
  End Sub


  Private Sub updatefrm(ByRef a As MOD_DeepEXcloud.DXremoteCheck)

    If a.UserName <> "" Then
      UserNameComboBox.Text = a.UserName
    End If
    If a.Pass <> "" Then
      PasswordTextBox.Text = a.Pass
    End If
    If a.actCode <> "" Then
      ActivationCodeTextBox.Text = a.actCode
    End If
    If a.EncrList IsNot Nothing Then
      ACtList = a.EncrList
    End If

  End Sub

  Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
    getVals = False
    Me.Hide()
  End Sub

  Private Sub Button2_Click(sender As Object, e As EventArgs) Handles OkButton.Click
    getVals = True
    ApplicationKill = False
    Me.Hide()
  End Sub


  Private Sub Button5_Click(sender As Object, e As EventArgs) Handles TogglePasswordButton.Click
    If showpassword = True Then
      ' showpassword True means the text is readable; this click masks it and swaps the image, the
      ' next unmasks it.
      PasswordTextBox.PasswordChar = Chr(172)
      TogglePasswordButton.BackgroundImage = ShowEyeButton.BackgroundImage
      showpassword = False
    Else
      PasswordTextBox.PasswordChar = ""
      TogglePasswordButton.BackgroundImage = HideEyeButton.BackgroundImage
      showpassword = True
    End If
  End Sub

  Private Sub BTN_ICON_HIDEACTIV_Click_1(sender As Object, e As EventArgs) Handles ToggleActivationCodeButton.Click
    If showActivationCode = True Then
      ActivationCodeTextBox.PasswordChar = Chr(172)

      ToggleActivationCodeButton.BackgroundImage = ShowEyeButton.BackgroundImage
      showActivationCode = False
    Else
      ActivationCodeTextBox.PasswordChar = ""
      ToggleActivationCodeButton.BackgroundImage = HideEyeButton.BackgroundImage

      showActivationCode = True
    End If
  End Sub


  ''' <summary>
  ''' Maps option to mode: 0 to 2, 1 to 0, 2 to 3; other values fall through and return Nothing.
  ''' </summary>
  Private Function LicensingOptions()
    Select Case licensingOption

      Case 0
        Return 2
      Case 1
        Return 0
      Case 2
        Return 3
    End Select

  End Function

  ''' <summary>
  ''' Maps mode to option: 0 and 3 to 1, 1 to 0, 2 to 3; others return Nothing, which becomes 0 in
  ''' an Integer.
  ''' </summary>
  Private Function LicensingOptionsToNew(ByRef a As Integer)


    Select Case a
      Case 0
        Return 1
      Case 1
        Return 0
      Case 2
        Return 3
      Case 3
        Return 1


    End Select

  End Function

  Private Sub initialiselicensemode()
    ' Only the first line is read and converted implicitly to an Integer. A value of 3 means not
    ' online, and anything else, including 0 when the file is missing, means online.
    Dim A As String = GetDeepEXDocumentsFolder() & "\" & My.Resources.Settings_txt
    Dim B As Integer = 33

    If My.Computer.FileSystem.FileExists(A) Then
      FileClose(B)
      FileOpen(B, A, OpenMode.Input)
      Dim Table As String = LineInput(B)
      LicensingOptionsOnline = Table
      FileClose(B)
    End If

    If LicensingOptionsOnline = 3 Then
      isOnlineLicense = False
    Else
      isOnlineLicense = True

    End If


  End Sub

  Private Sub ButtonLicMethSelct(ByVal sender As System.Object, ByVal e As EventArgs) Handles SelectLicenseButton.Click

    Dim A As String = GetDeepEXDocumentsFolder() & "\" & My.Resources.LicenseSession_txt
    Dim B As Integer = 33

    If My.Computer.FileSystem.FileExists(A) Then
      FileClose(B)
      FileOpen(B, A, OpenMode.Input)
      Dim Table As String = LineInput(B)
      LicensingOptionsOnline = Table
      FileClose(B)
    End If

    ' The mapped option, not the raw choice, overwrites the session file. isOnlineLicense still
    ' follows the raw choice.
    LicensingOptionsOnline = FRM_LicenseSelection.GoToNew(LicensingOptionsOnline)
    licensingOption = LicensingOptionsToNew(LicensingOptionsOnline)
    FileOpen(B, A, OpenMode.Output)
    PrintLine(B, licensingOption)
    FileClose(B)


    If LicensingOptionsOnline = 3 Then
      isOnlineLicense = False
    Else
      isOnlineLicense = True

    End If

  End Sub

  Private Sub ComB_UserName_SelectedIndexChanged(sender As Object, e As EventArgs) Handles UserNameComboBox.SelectedIndexChanged

    Changing = False

    ' Add New appends an empty item and an empty slot in all three lists, keeping them aligned,
    ' then selects it, which re-enters this handler.
    If UserNameComboBox.Text = "Add New" Then

      UserNameComboBox.Items.Add("")

      Usernames.Add("")
      Passwords.Add("")
      ActivCodes.Add("")

      UserNameComboBox.SelectedIndex = UserNameComboBox.Items.Count - 1
      PasswordTextBox.Text = ""
      ActivationCodeTextBox.Text = ""
      indexselection = UserNameComboBox.SelectedIndex
    Else

      ' Only a real change of index reloads the fields; an index past Usernames is ignored.
      If indexselection <> UserNameComboBox.SelectedIndex Then

        indexselection = UserNameComboBox.SelectedIndex

        If UserNameComboBox.SelectedIndex < Usernames.Count Then


          UserNameComboBox.Text = Usernames(indexselection)
          PasswordTextBox.Text = Passwords(indexselection)
          ActivationCodeTextBox.Text = ActivCodes(indexselection)

        End If
      End If
    End If
    Changing = True

  End Sub
  Private Sub get_Data()

    ' Index 0 of every list is an empty entry with no row in ACtList.
    Usernames.Add("")
    Passwords.Add("")
    ActivCodes.Add("")

    ' Row 0 is skipped; each further row gives the name from column 1, the password from column 0
    ' and the code from column 3.
    If ACtList IsNot Nothing AndAlso ACtList.Count > 1 Then
      For i = 1 To ACtList.Count - 1
        UserNameComboBox.Items.Add(ACtList(i)(1))

        Usernames.Add(ACtList(i)(1))
        Passwords.Add(ACtList(i)(0))
        ActivCodes.Add(ACtList(i)(3))


      Next
    Else
      ' With no saved rows, the values updatefrm placed in the controls become the only stored
      ' entry.
      UserNameComboBox.Items.Add(UserNameComboBox.Text)
      Usernames.Add(UserNameComboBox.Text)
      Passwords.Add(PasswordTextBox.Text)
      ActivCodes.Add(ActivationCodeTextBox.Text)
    End If


    ' This fires SelectedIndexChanged, which sets indexselection to 0 and loads the empty index-0
    ' entry.
    UserNameComboBox.SelectedIndex = 0

  End Sub

  ''' <summary>
  ''' Wired to MouseClick, so a typed name is stored only on a click or when another field changes.
  ''' </summary>
  Private Sub TXT_UserName_TextChanged(sender As Object, e As EventArgs) Handles UserNameComboBox.MouseClick
    updateusers()
  End Sub

  Private Sub TXT_ActCode_TextChanged(sender As Object, e As EventArgs) Handles ActivationCodeTextBox.TextChanged
    updateusers()
  End Sub

  Private Sub TXT_Pass_TextChanged(sender As Object, e As EventArgs) Handles PasswordTextBox.TextChanged
    updateusers()
  End Sub


  Private Sub updateusers()
    If Not Fix Then
      If indexselection > -1 And Changing = True Then
        If indexselection < Usernames.Count Then

          ' Empty text never overwrites a stored value, and Add New is never stored as a name.
          If UserNameComboBox.Text <> "" And UserNameComboBox.Text <> "Add New" Then

            UserNameComboBox.Items.Item(indexselection) = UserNameComboBox.Text

            Usernames(indexselection) = UserNameComboBox.Text

          End If

          If PasswordTextBox.Text <> "" Then
            Passwords(indexselection) = PasswordTextBox.Text
          End If
          If ActivationCodeTextBox.Text <> "" Then
            ActivCodes(indexselection) = ActivationCodeTextBox.Text
          End If

        End If

      End If
    End If


  End Sub

  Private Sub BTN_ICON_HIDEACTIV_Click(sender As Object, e As EventArgs) Handles ToggleActivationCodeButton.Click

  End Sub

  Private Sub BTN_ICON_HIDEPASS_Click(sender As Object, e As EventArgs) Handles TogglePasswordButton.Click

  End Sub

  Private Sub Button1_Click(sender As Object, e As EventArgs) Handles RemoveUserButton.Click
    Fix = False
    If UserNameComboBox.Items.Count > 0 Then
      ' A single item is blanked rather than removed, so index 0 stays valid.
      If UserNameComboBox.Items.Count = 1 Then
        UserNameComboBox.Items.Item(0) = ""
        Usernames(0) = ""
        Passwords(0) = ""
        ActivCodes(0) = ""
        indexselection = 0
        UserNameComboBox.SelectedIndex = 0
      ElseIf indexselection = UserNameComboBox.Items.Count - 1 Then


        ' For example, with three items and index 2, entry 2 is removed and entry 1 is shown.
        UserNameComboBox.Items.RemoveAt(indexselection)
        Passwords.RemoveAt(indexselection)
        Usernames.RemoveAt(indexselection)
        ActivCodes.RemoveAt(indexselection)
        indexselection = indexselection - 1

        UserNameComboBox.Text = Usernames(indexselection)
        PasswordTextBox.Text = Passwords(indexselection)
        ActivationCodeTextBox.Text = ActivCodes(indexselection)

      ElseIf indexselection > 0 Then
        ' The following entry slides into this index and is shown. With indexselection 0 and
        ' several items, nothing is removed.
        UserNameComboBox.Items.RemoveAt(indexselection)
        Passwords.RemoveAt(indexselection)
        Usernames.RemoveAt(indexselection)
        ActivCodes.RemoveAt(indexselection)

        UserNameComboBox.Text = Usernames(indexselection)
        PasswordTextBox.Text = Passwords(indexselection)
        ActivationCodeTextBox.Text = ActivCodes(indexselection)


      End If
    End If
    Fix = True
  End Sub

End Class
