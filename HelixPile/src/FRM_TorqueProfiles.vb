''' <summary>
''' Lets the user edit a working copy of the shared torque factor profile table and writes it back
''' only when confirmed. The constructor copies every entry of CodeTables.TorqueFactorProfiles into
''' ProfilesBU, records each copy's starting position in RecNums, fills the list and then shows
''' itself modally. Selecting a list entry fills the name box and grid, and grid edits and the add,
''' insert and delete buttons write into the selected copy. After OK, the copies replace the shared
''' table and each design section's profile index is translated through RecNums. LckMe marks grid
''' refills done by code so CellValidated ignores them.
''' </summary>
Public Class FRM_TorqueProfiles
    ''' <summary>
    ''' Set only by the OK button; the constructor reads it after ShowDialog returns to decide
    ''' whether to commit the copies.
    ''' </summary>
    Public GetValues As Boolean
    Private ProfilesBU As CodeTables.TorqueFactorProfile()
    ''' <summary>
    ''' Parallel to ProfilesBU: entry i holds the index the profile had in the shared table when the
    ''' form opened, or -1 for a profile added here; add and delete keep both arrays aligned.
    ''' </summary>
    Private RecNums As Integer()
    ''' <summary>
    ''' True while UpdateSPTgrid or DGV2_AddRow set cell values, so those writes are not fed back
    ''' into the profile.
    ''' </summary>
    Private LckMe As Boolean = False

    Public Sub New(ByRef nSEC As Integer, ByRef iRec As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Dim NU As Integer
        Dim i As Integer
        If CodeTables.TorqueFactorProfiles IsNot Nothing Then
            ' An empty array gives an upper bound of -1, which skips the copy and leaves
            ' ProfilesBU Nothing.
            NU = CodeTables.TorqueFactorProfiles.GetUpperBound(0)
            If NU >= 0 Then
                ReDim RecNums(NU)
                ReDim ProfilesBU(NU)
                For i = 0 To CodeTables.TorqueFactorProfiles.GetUpperBound(0)
                    RecNums(i) = i
                    ProfilesBU(i) = New CodeTables.TorqueFactorProfile
                    ' Each working entry is a new object filled through CopyTo, so edits go to
                    ' ProfilesBU rather than to the shared entries.
                    CodeTables.TorqueFactorProfiles(i).CopyTo(ProfilesBU(i))
                    ProfileList.Items.Add(CodeTables.TorqueFactorProfiles(i).Name)
                Next
                ' Setting SelectedIndex raises SelectedIndexChanged, which fills the name box and
                ' grid; a negative iRec such as -1 selects the first profile.
                ProfileList.SelectedIndex = Math.Max(iRec, 0)
            End If
        End If
        ' With no profiles the editing controls start disabled, leaving Add as the way to begin.
        EnableBoxes(ProfilesBU)

        FirstValueColumn.HeaderText = FirstValueColumn.HeaderText & " [" & CountryLookup.GeneralInfo().d & "]"
        SecondValueColumn.HeaderText = SecondValueColumn.HeaderText & " [" & CountryLookup.GeneralInfo().pan & "]"

        ' The OK and Cancel handlers only hide the form, so ShowDialog returns here in both cases.
        ShowDialog()
        If GetValues Then
            If ProfilesBU IsNot Nothing Then
                NU = ProfilesBU.GetUpperBound(0)
                ReDim CodeTables.TorqueFactorProfiles(NU)
                For i = 0 To NU
                    CodeTables.TorqueFactorProfiles(i) = New CodeTables.TorqueFactorProfile
                    ProfilesBU(i).CopyTo(CodeTables.TorqueFactorProfiles(i))
                Next
            Else
                ' All profiles were deleted, so RecNums is cleared and every section that
                ' references a profile is reset to -1.
                CodeTables.TorqueFactorProfiles = Nothing
                RecNums = Nothing
            End If
            Dim DS() As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections()
            ' Example: RecNums {0, 2, -1} after deleting original profile 1 and adding one; a
            ' section pointing at 2 becomes 1, and one pointing at 1 becomes -1.
            ExamineDSforTPROFILE(DS, RecNums)
        End If
    End Sub

    ''' <summary>Shows a torque factor profile: its name, then its diameters and factors.</summary>
    Private Sub UpdateSPT(ByRef a As CodeTables.TorqueFactorProfile)
        NameTextBox.Text = a.Name
        UpdateSPTgrid(a)
    End Sub

    ''' <summary>
    ''' Rebuilds the grid rows from the profile's Diameters and Factors with LckMe held. If Clear
    ''' throws while rows remain, those rows are reused and only missing ones are added. Any error
    ''' in the loop, such as Diameters being Nothing after Delete All, stops filling silently.
    ''' </summary>
    Private Sub UpdateSPTgrid(ByRef a As CodeTables.TorqueFactorProfile)
        Dim i As Integer, mychanged As Boolean = False
        LckMe = True
        Try
            ProfileGrid.Rows.Clear()
        Catch ex As Exception
            If ProfileGrid.Rows.Count > 0 Then mychanged = True
        End Try
        Dim j As Integer
        Try
            For i = 0 To a.Diameters.GetUpperBound(0)
                j = ProfileGrid.Rows.Count - 1
                If Not mychanged Or i > j Then ProfileGrid.Rows.Add()
                ProfileGrid.Item(0, i).Value = a.Diameters(i)
                ProfileGrid.Item(1, i).Value = a.Factors(i)
            Next
        Catch ex As Exception

        End Try
        LckMe = False
    End Sub

    Private Sub BTNok_Click(a As Object, b As EventArgs) Handles OkButton.Click
        GetValues = True
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(a As Object, b As EventArgs)
        Me.Hide()
    End Sub

    ''' <summary>
    ''' From the second profile on, the new entry starts as a copy of the previous one cut to its
    ''' first point; RecNums gets -1 because it has no original position. Example: i = 2 names it
    ''' "Torque Profile 3".
    ''' </summary>
    Private Sub RBTN_Add_Click(a As Object, b As EventArgs) Handles AddButton.Click
        Dim i As Integer = -1
        If ProfilesBU IsNot Nothing Then i = ProfilesBU.GetUpperBound(0)
        i += 1
        ReDim Preserve ProfilesBU(i)
        ProfilesBU(i) = New CodeTables.TorqueFactorProfile
        ReDim Preserve RecNums(i)
        RecNums(i) = -1
        If i > 0 Then
            ProfilesBU(i - 1).CopyTo(ProfilesBU(i))
            ReDim Preserve ProfilesBU(i).Diameters(0)
            ReDim Preserve ProfilesBU(i).Factors(0)
        End If
        ProfilesBU(i).Name = "Torque Profile " & i + 1
        ProfileList.Items.Add(ProfilesBU(i).Name)
        ' Selecting the new entry triggers the redraw of the name box and grid.
        ProfileList.SelectedIndex = i
        EnableBoxes(ProfilesBU)
    End Sub

    Private Sub RBTN_Delete_Click(a As Object, b As EventArgs) Handles DeleteButton.Click
        If ProfilesBU Is Nothing Then Exit Sub
        Dim i As Integer = ProfileList.SelectedIndex
        ProfilesBU(0).RemoveAt(i, ProfilesBU)
        ProfileList.Items.RemoveAt(i)
        ' RecNums is trimmed at the same index so it stays parallel to ProfilesBU.
        GeometryHelpers.Array_RemoveItem(RecNums, i)
        EnableBoxes(ProfilesBU)
        If ProfilesBU Is Nothing Then Exit Sub
        ' Deleting entry 0 selects the new entry 0; deleting entry 3 selects entry 2.
        i = Math.Max(i - 1, 0)
        ProfileList.SelectedIndex = i
    End Sub

    ''' <summary>
    ''' The four controls are enabled exactly when the array is not Nothing; AddButton is not
    ''' touched, so a profile can always be added.
    ''' </summary>
    Private Sub EnableBoxes(ByRef a As CodeTables.TorqueFactorProfile())
        Dim LMB As Boolean = True
        If a Is Nothing Then LMB = False
        NameGroup.Enabled = LMB
        GridGroup.Enabled = LMB
        ProfileList.Enabled = LMB
        DeleteButton.Enabled = LMB
    End Sub

    Private Sub BTN_DeleteLayer_Click(a As Object, b As EventArgs) Handles DeleteLayerButton.Click
        Dim k As Integer = ProfileGrid.CurrentRow.Index
        Dim j As Integer = ProfileList.SelectedIndex
        Dim NR As Integer = ProfileGrid.Rows.Count
        Try
            ' An upper bound above 1 means at least three points before deletion: with three
            ' points one is removed, and with two the message shows.
            If NR > 1 And k >= 0 And ProfilesBU(j).Diameters.GetUpperBound(0) > 1 Then
                ProfileGrid.Rows.RemoveAt(k)
                ' The profile is reloaded from the remaining grid rows and then redrawn so both
                ' agree.
                GetBoringFromDG(ProfilesBU(j), ProfileGrid)
                UpdateSPTgrid(ProfilesBU(j))
            Else
                MsgBox("Can't delete all layers.", MsgBoxStyle.OkOnly, "Error")
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTNinsert_Click(a As Object, b As EventArgs) Handles InsertButton.Click
        Dim k As Integer = ProfileGrid.CurrentRow.Index
        Dim j As Integer = ProfileList.SelectedIndex
        Dim NR As Integer = ProfileGrid.Rows.Count
        ' k is clamped to the range from 0 to the last point index.
        k = Math.Max(0, k)
        k = Math.Min(k, ProfilesBU(j).Diameters.GetUpperBound(0))
        Dim supPos As Double = Nothing, Infpos As Double
        If k = 0 Then
            Infpos = ProfileGrid.Item(0, 0).Value
            If supPos = Infpos Then Exit Sub
        Else
            ' For k > 0 the new point averages rows k-1 and k in each column, e.g. column 0 values
            ' 0.3 and 0.5 give 0.4, and column 1 values 10 and 8 give 9.
            supPos = 0.5 * (CDbl(ProfileGrid.Item(0, k - 1).Value) + CDbl(ProfileGrid.Item(0, k).Value))
            Infpos = 0.5 * (CDbl(ProfileGrid.Item(1, k - 1).Value) + CDbl(ProfileGrid.Item(1, k).Value))
            Dim tmp As Integer = ProfileGrid.Rows.Count
            If k < tmp - 1 Then
                ProfilesBU(j).InsertPoint(k, supPos, Infpos)
            Else
                ' At the last row the arrays are instead extended by one empty slot after the end.
                k += 1
                ReDim Preserve ProfilesBU(j).Diameters(k)
                ReDim Preserve ProfilesBU(j).Factors(k)
            End If
        End If
        ' For k = 0 nothing is changed, so no redraw is needed.
        If Not k = 0 Then UpdateSPTgrid(ProfilesBU(j))
    End Sub

    Private Sub DGV2_CellValidating(a As Object, b As DataGridViewCellValidatingEventArgs) Handles ProfileGrid.CellValidating
        Dim k As Integer
        Try
            k = ProfileList.SelectedIndex
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Copies an edited cell into the selected profile. Column 0 text goes through CDbl first, so
    ''' non-numeric input throws and the catch writes the stored value back into the cell. A
    ''' diameter edit redraws the grid, and LckMe keeps that redraw from re-entering here.
    ''' </summary>
    Private Sub DGV2_CellValidated(a As Object, b As DataGridViewCellEventArgs) Handles ProfileGrid.CellValidated
        If LckMe Then Exit Sub
        Dim J As Integer, I As Integer, k As Integer, L As String
        Try
            k = ProfileList.SelectedIndex
            J = b.ColumnIndex
            I = b.RowIndex
            L = a(J, I).Value.ToString
            Select Case J
                Case 0
                    Dim D As Double = CDbl(L)
                    ProfilesBU(k).Diameters(I) = L
                    UpdateSPTgrid(ProfilesBU(k))
                Case 1
                    ProfilesBU(k).Factors(I) = L
            End Select
            I = I

        Catch ex As Exception
            Try
                Select Case J
                    Case 0
                        L = ProfilesBU(k).Diameters(I)
                    Case 1
                        L = ProfilesBU(k).Factors(I)
                End Select
                ProfileGrid.Item(J, I).Value = L
            Catch ex1 As Exception

            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Rows.Count includes the empty new-row placeholder, so Rows.Count - 2 is the index of the row
    ''' the user just added. That slot copies the previous point, and the grid shows the diameter
    ''' raised by dpos: 0.06, or 0.2 when UnitSystem exceeds 1. Example: 0.3 is shown as 0.36. With
    ''' no previous point, the index i - 1 is -1, the copy throws and is skipped.
    ''' </summary>
    Private Sub DGV2_AddRow(a As Object, b As DataGridViewRowEventArgs) Handles ProfileGrid.UserAddedRow
        Dim A1 As Integer = b.Row.Index
        Dim k As Integer = ProfileList.SelectedIndex
        Dim A2 As Integer = ProfileGrid.Rows.Count
        A2 -= 2
        Dim i As Integer
        Dim dpos As Double = 0.06
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then dpos = 0.2
        Try
            ReDim Preserve ProfilesBU(k).Diameters(A2)
            ReDim Preserve ProfilesBU(k).Factors(A2)
            LckMe = True
            Try
                i = A2
                ProfilesBU(k).Diameters(i) = ProfilesBU(k).Diameters(i - 1)
                ProfilesBU(k).Factors(i) = ProfilesBU(k).Factors(i - 1)
                ProfileGrid.Item(0, i).Value = ProfilesBU(k).Diameters(i) + dpos
                ProfileGrid.Item(1, i).Value = ProfilesBU(k).Factors(i)
            Catch ex As Exception

            End Try
        Catch ex As Exception
        End Try
        LckMe = False
    End Sub

    Private Sub DGV2_UserDeletingRow(a As Object, b As DataGridViewRowCancelEventArgs) Handles ProfileGrid.UserDeletingRow
        Dim A1 As Integer = b.Row.Index
        Dim k As Integer = ProfileList.SelectedIndex
        Dim NR As Integer = ProfileGrid.Rows.Count
        ' The handler removes the row itself and reloads the profile from the grid; it cancels
        ' when a single row remains.
        If NR > 1 Then
            ProfileGrid.Rows.RemoveAt(A1)
            GetBoringFromDG(ProfilesBU(k), ProfileGrid)
        Else
            b.Cancel = True
        End If
    End Sub

    Private Sub DGV2_UserDeletedRow(a As Object, b As DataGridViewRowEventArgs) Handles ProfileGrid.UserDeletedRow
        Dim A1 As Integer = b.Row.Index
        Dim k As Integer = ProfileList.SelectedIndex
        Dim NR As Integer = ProfileGrid.Rows.Count
        ' Rows.Count is never negative, so the grid is always redrawn after a user deletion.
        If NR >= 0 Then UpdateSPTgrid(ProfilesBU(k))
    End Sub

    Private Sub GetBoringFromDG(ByRef a As CodeTables.TorqueFactorProfile, ByRef b As DataGridView)
        Try
            ' The new-row placeholder is excluded: 4 rows with a placeholder give m = 2, so three
            ' points. An error midway leaves the arrays partly updated.
            Dim i As Integer, m As Integer = b.Rows.Count - 1
            If b.Rows(m).IsNewRow Then m = m - 1
            ReDim Preserve a.Diameters(m)
            ReDim Preserve a.Factors(m)
            For i = 0 To m
                a.Diameters(i) = b(0, i).Value
                a.Factors(i) = b(1, i).Value
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TXTName_Validated(a As Object, b As EventArgs) Handles NameTextBox.Validated
        ValidationErrors.SetError(a, "")
        Dim i As Integer = ProfileList.SelectedIndex
        Dim TMPstring As String = a.Text
        ProfilesBU(i).Name = TMPstring
        ' The list entry is renamed to match, keeping list text and the profile's Name in step.
        ProfileList.Items(ProfileList.SelectedIndex) = ProfilesBU(i).Name
    End Sub

    Private Sub TXTName_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles NameTextBox.Validating
        Dim myException As Exception
        Try
            If a.Text <> "" = False Then a.Text = vbNullString
        Catch ex As Exception
            ' Any exception cancels focus change and shows its message on the box;
            ' TXTName_Validated clears it.
            myException = ex
            b.Cancel = True
            ValidationErrors.SetError(a, myException.Message)
        End Try
    End Sub

    Private Sub BoringList_SelectedIndexChanged(a As Object, b As EventArgs) Handles ProfileList.SelectedIndexChanged
        Dim B1 As Integer = ProfileList.SelectedIndex
        ' A cleared selection (-1) is shown as the first profile.
        B1 = Math.Max(ProfileList.SelectedIndex, 0)
        UpdateSPT(ProfilesBU(B1))
    End Sub

    ''' <summary>
    ''' Walks every stage of every design section and translates LoadTestIndex through a, the same
    ''' way the TPROFILE overloads translate TorqueFactorProfile.
    ''' </summary>
    Private Sub ExamineDSforLST(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef a() As Integer)
        Dim i As Integer
        For i = 0 To DS.GetUpperBound(0)
            ExamineDSforLST(DS(i), a)
        Next
    End Sub

    Private Sub ExamineDSforLST(ByRef DS As SummaryTableBuilder.DesignSection, ByRef a() As Integer)
        Dim [iS] As Integer
        For [iS] = 0 To DS.Stages().Count - 1
            ExamineDSforLST(DS.Stages([iS]), a)
        Next
    End Sub

    Private Sub ExamineDSforLST(ByRef DS As StageListHelpers.StageSettings, ByRef a() As Integer)
        Dim i As Integer
        ' A negative index means no selection and is left as it is.
        If DS.LoadTestIndex < 0 Then Exit Sub
        If a Is Nothing Then
            DS.LoadTestIndex = -1
            Exit Sub
        End If
        For i = 0 To a.GetUpperBound(0)
            If a(i) = DS.LoadTestIndex Then
                DS.LoadTestIndex = i
                Exit Sub
            End If
        Next
        DS.LoadTestIndex = -1
    End Sub

    Private Sub ExamineDSforTPROFILE(ByRef DS() As SummaryTableBuilder.DesignSection, ByRef a() As Integer)
        Dim i As Integer
        For i = 0 To DS.GetUpperBound(0)
            ExamineDSforTPROFILE(DS(i), a)
        Next
    End Sub

    ''' <summary>
    ''' Finds the position whose original index equals the section's stored one and stores that
    ''' position instead.
    ''' </summary>
    Private Sub ExamineDSforTPROFILE(ByRef DS As SummaryTableBuilder.DesignSection, ByRef a() As Integer)
        Dim i As Integer
        If DS.TorqueFactorProfile < 0 Then Exit Sub
        If a Is Nothing Then
            DS.TorqueFactorProfile = -1
            Exit Sub
        End If
        For i = 0 To a.GetUpperBound(0)
            If a(i) = DS.TorqueFactorProfile Then
                DS.TorqueFactorProfile = i
                Exit Sub
            End If
        Next
        ' No match means the referenced profile was deleted, so the reference is cleared to -1.
        DS.TorqueFactorProfile = -1
    End Sub

    ''' <summary>
    ''' Clears the selected profile's points and the grid; the profile itself stays in the list.
    ''' </summary>
    Private Sub BTN_DeleteAll_Click(a As Object, b As EventArgs) Handles DeleteAllButton.Click
        Dim i As Integer = ProfileList.SelectedIndex
        ProfilesBU(i).Diameters = Nothing
        ProfilesBU(i).Factors = Nothing
        ProfileGrid.Rows.Clear()
    End Sub

    ''' <summary>
    ''' GetValues stays False, so the constructor discards the working copies.
    ''' </summary>
    Private Sub BTNcancel_Click_1(a As Object, b As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

End Class
