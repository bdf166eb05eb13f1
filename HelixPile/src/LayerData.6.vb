Partial Public Class LayerData
    Inherits Form

    ''' <summary>
    ''' Sets the shared VoiceCommands.EnableTracing flag from one resource value when the form
    ''' loads. The VisibleChanged handler sets it again from a different resource value when the
    ''' form is hidden, so the flag follows the form's lifetime.
    ''' </summary>
    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load
        'Update global option
        VoiceCommands.EnableTracing = BinaryResources.GetInt(0) <> 0
    End Sub


    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        ' Only the hide transition writes the flag. Showing the form again leaves the value from
        ' load in place, because Load fires only once.
        If Me.Visible = False Then
            'Update global option
            VoiceCommands.EnableTracing = BinaryResources.GetInt(1) <> 0
        End If
    End Sub



    ''' <summary>
    ''' Runs on Validated, not on selection change, so the SPT choice is stored only after focus
    ''' leaves the combo. Nothing is written while the option box is unchecked.
    ''' </summary>
    Private Sub CBX_SPT_SelectedValue(sender As Object, e As System.EventArgs) Handles SptCombo.Validated
        Dim borind As Integer
        If OptionCheckBox.Checked = True Then
            ' Both the list-box position and the combo position are shifted by a resource offset
            ' to map into _boringList and the stored SPTindex. Changing one offset without the
            ' other would pair borings with the wrong SPT.
            borind = BoringListBox.SelectedIndex + BinaryResources.GetInt(0)
            _boringList(borind).SPTindex = SptCombo.SelectedIndex - BinaryResources.GetInt(0)
        End If
    End Sub

    Private Sub BTN_CPT_Click(sender As Object, e As System.EventArgs) Handles CptButton.Click
        'CPTs here.
        Dim iniCPTI As Integer = CptCombo.SelectedIndex 'current cpt selected
        Dim IniCPT As Integer = -1
        If CountryLookup.Project3D.CptRecords IsNot Nothing Then
            IniCPT = CptCombo.SelectedIndex - BinaryResources.GetInt(0)
        End If
        Dim initialBoringCount As Integer = _boringList.Count 'current borings count
        ' Replaces the shared project borings with the local edits so CptForm sees them. The local
        ' list is refilled from the project after the form closes, which carries any borings the
        ' form added back into this form.
        CountryLookup.Project3D.Borings.Clear()
        CountryLookup.Project3D.Borings.AddRange(_boringList)

        Dim cpt_out As Integer
        Dim F As New CptForm(IniCPT)


        ' The CPT combo is rebuilt and reselected only when the form reports accepted values.
        ' Otherwise it keeps its items.
        If F.GetvaluesB = True Then
            UpdateCPTrecs(CountryLookup.Project3D.CptRecords, CptCombo)
            If IniCPT < BinaryResources.GetInt(1) And CountryLookup.Project3D.CptRecords.Count > BinaryResources.GetInt(1) Then
                'pick the first cpt
                CptCombo.SelectedIndex = BinaryResources.GetInt(0)
            Else
                'give the previously selected cpt
                iniCPTI = Math.Max(BinaryResources.GetInt(1), iniCPTI) 'make sure >=0
                iniCPTI = Math.Min(iniCPTI, CountryLookup.Project3D.CptRecords.Count) 'make sure <= count
                CptCombo.SelectedIndex = iniCPTI
            End If

        End If

        cpt_out = BoringListBox.SelectedIndex
        ' The boring count saved before the form opened is compared with the count afterwards.
        ' This tells whether the selection index must shift to stay on the same boring.
        If CountryLookup.Project3D.Borings.Count > initialBoringCount Then
            cpt_out += BinaryResources.GetInt(0)    'add one if one is added to the database
        End If

        _boringList.Clear()
        _boringList.AddRange(CountryLookup.Project3D.Borings)
        ' Any exception while filling the profile column is swallowed. The column may stay partly
        ' filled, but the boring list is still refreshed below.
        Try
            ProfileColumn.Items.Clear()

            For i As Integer = BinaryResources.GetInt(0) To CountryLookup.Project3D.SuProfiles.Count - BinaryResources.GetInt(0)
                ProfileColumn.Items.Add(CountryLookup.Project3D.SuProfiles(i).Name)
            Next
        Catch ex As Exception
            'do nothing
        End Try
        ' The list must be rebuilt before the selection is restored, because cpt_out indexes the
        ' rebuilt list.
        UpdateBoringList(_boringList)
        BoringListBox.SelectedIndex = cpt_out

    End Sub



    Private Sub BTN_SuProfiles_Click(sender As Object, e As System.EventArgs) Handles SuProfilesButton.Click
        Dim SuProList As New List(Of String)
        Dim Suids As New List(Of String)

        ' With no profiles, the user is asked first. One answer aborts. Otherwise FRM_SuProfile is
        ' given the project's profile list, and the count is checked again afterwards.
        If CountryLookup.Project3D.SuProfiles.Count = 0 Then
            If MsgBox(TextDecoder.Decode("", 63380), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 59756)) = BinaryResources.GetInt(18) Then
                Exit Sub
            Else
                Dim F As Integer = BinaryResources.GetInt(1)
                Dim F2 As New FRM_SuProfile(CountryLookup.Project3D.SuProfiles, F)
            End If

        End If

        If CountryLookup.Project3D.SuProfiles.Count <> 0 Then
            ' Names and tags go into parallel lists, so entry i of each describes the same profile
            ' in the selection dialog.
            For Each sup As ProfileStore.Profile In CountryLookup.Project3D.SuProfiles
                SuProList.Add(sup.Name)
                Suids.Add(sup.TAG)
            Next

            Dim F3 As New FRM_SelectMultipleStrings(SuProList, Suids, _boringNames)
            If F3.GetVals = True Then
                UpdateSuTagLabel(_boringNames)

            End If
        End If
    End Sub
    ''' <summary>
    ''' The label is first reset to its default text, which remains for a null or empty list.
    ''' Otherwise each tag is looked up in the project profiles, and tags with no match add nothing.
    ''' </summary>
    Private Sub UpdateSuTagLabel(ByRef SuprofileTags As List(Of String))
        'it should update the label with the names

        Me.SuLabel.Text = TextDecoder.Decode("", 62197)

        If SuprofileTags Is Nothing Then Exit Sub

        If SuprofileTags.Count = 0 Then Exit Sub

        SuLabel.Text = ""

        ' stringindex counts matched tags from -1. The comparison below uses that count to decide
        ' which names get a leading separator, so separators fall only between names.
        Dim stringindex As Integer = -1
        'Loop through the tags.  ideally these should always be the right tags?
        For Each tag As String In SuprofileTags
            Dim index As Integer = ProfileStore.Profile.ReturnIndexFromTag(tag, CountryLookup.Project3D.SuProfiles)
            If index >= BinaryResources.GetInt(1) Then
                stringindex += BinaryResources.GetInt(0)
                If stringindex > BinaryResources.GetInt(1) Then
                    SuLabel.Text += ", "
                End If
                SuLabel.Text += CountryLookup.Project3D.SuProfiles(index).Name
            End If
            'Use the tag to find the su profile with that tag and then add the name to the label

        Next

    End Sub

End Class
