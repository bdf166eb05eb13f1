''' <summary>
''' A modal dialog for editing a list of profiles, each holding a name, a soil choice and a grid of
''' points with elevation, Su and OCR values. The constructor fills the form from a cloned working
''' list, then blocks in ShowDialog. After OK, it passes a clone of the edited list back through the
''' ByRef argument. Otherwise it restores the shared ProfileStore.Profile.ProfileCounter saved on
''' entry. Selecting a list item loads that profile into the controls, and each edit handler writes
''' back to the profile at the selected list index.
''' </summary>
Public Class FRM_SuProfile

    ''' <summary>
    ''' Set True only by the OK button; the constructor reads it after ShowDialog returns to decide
    ''' whether the edits are handed back.
    ''' </summary>
    Public getVals As Boolean
    ''' <summary>
    ''' Working list whose indexes must match ProfileListBox items one to one; the add, import and
    ''' delete handlers change both together.
    ''' </summary>
    Dim _SuProfiles As New List(Of ProfileStore.Profile)
    ''' <summary>
    ''' Saved so that a session ended without OK leaves the shared counter at its value on entry.
    ''' </summary>
    Private _savedProfileCounter As Integer

    ''' <summary>
    ''' Ekranın açılmasını ayarlar
    ''' </summary>
    ''' <param name="Su"></param>
    ''' <param name="CamInd"></param>
    Friend Sub New(ByRef Su As List(Of ProfileStore.Profile),
            ByRef CamInd As Integer)

        ' Bu çağrı, Windows Form Tasarımcısı için gereklidir.
        InitializeComponent()

        'Form açılması
        _savedProfileCounter = ProfileStore.Profile.ProfileCounter
        ' All editing happens on this list; the caller's list is only replaced after OK.
        _SuProfiles = ProfileStore.Profile.CloneList(Su)
        UpdateSoilComb(SoilComboBox)
        For j = 0 To Su.Count - 1
            ' Items are added in the same order as the working list, so list index j names
            ' _SuProfiles(j).
            ProfileListBox.Items.Add(Su(j).Name)
        Next

        ' DV is the elevation step for new grid rows: 60 by default and 11 when the unit system is
        ' above 1.
        If CountryLookup.Project3D.GeneralInfo.UnitSystem > 1 Then DV = 11

        'grid başlıklarına birim ekleme
        ElevationColumn.HeaderText = ElevationColumn.HeaderText & " [" & CountryLookup.Project3D.GeneralInfo.LengthUnit & "]"
        SuColumn.HeaderText = SuColumn.HeaderText & " [" & CountryLookup.Project3D.GeneralInfo.StressUnit & "]"

        ' A non-negative CamInd selects that profile; otherwise the first profile is selected if
        ' any exist. Setting SelectedIndex raises LST_SelectedIndexChanged, which loads the
        ' details.
        If CamInd >= 0 Then
            If Su.Count > 0 Then
                ProfileListBox.SelectedIndex = CamInd
            End If
        Else
            If _SuProfiles.Count > 0 Then
                ProfileListBox.SelectedIndex = 0
            End If

        End If

        ' OK hides the form, which ends the modal loop and returns here.
        ShowDialog()
        If getVals = True Then
            ' Assigns a new list to the ByRef argument, replacing the caller's reference.
            Su = ProfileStore.Profile.CloneList(_SuProfiles)

        Else
            ProfileStore.Profile.ProfileCounter = _savedProfileCounter
        End If

    End Sub
    ''' <summary>
    ''' Item 0 is a fixed homogeneous-soil entry, and project profiles follow from index 1.
    ''' Profile.SoilIndex stores this combo index.
    ''' </summary>
    Private Sub UpdateSoilComb(ByRef Comb As ComboBox)
        Comb.Items.Add("Homojen Zemin")
        For j = 1 To CountryLookup.Project3D.SuProfiles.Count - 1
            Comb.Items.Add(CountryLookup.Project3D.SuProfiles(j).Name)
        Next
    End Sub

    Private Sub UpdateFRM(ByRef a As ProfileStore.Profile)

        NameTextBox.Text = a.Name
        SoilComboBox.SelectedIndex = a.SoilIndex
        updateSuDGV(a, PointsGrid)

    End Sub

    Private TRG_updateSuDGV As Boolean
    Dim DV As Double = 60

    ''' <summary>
    ''' While the flag is set, the cell and row handlers ignore the programmatic Rows.Add, so grid
    ''' row i mirrors Points(i).
    ''' </summary>
    Private Sub updateSuDGV(ByRef a As ProfileStore.Profile, ByRef b As DataGridView)
        TRG_updateSuDGV = True
        b.Rows.Clear()
        Dim i As Integer = -1
        For Each qi As ProfileStore.ProfilePoint In a.Points
            i += 1
            b.Rows.Add()
            UpdateDGVrow(b, i, qi)
        Next

        TRG_updateSuDGV = False
    End Sub

    ''' <summary>
    ''' Column order 0 Elevation, 1 Su, 2 OCR must match the Select Case in DGV_CellValidated.
    ''' </summary>
    Private Sub UpdateDGVrow(ByRef a As DataGridView, ByRef b As Integer, ByRef c As ProfileStore.ProfilePoint)
        a(0, b).Value = c.Elevation
        a(1, b).Value = c.SuValue
        a(2, b).Value = c.OCR
    End Sub
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        getVals = True
        Me.Hide()
    End Sub

#Region "Kil Profilleri Yönetimi"
    'Yeni kil profili eklenmesi
    Private Sub RBTN_New1_Click(sender As Object, e As EventArgs) Handles NewProfileButton.Click
        'yeni bir kesit tanımlanması
        Dim img As New ProfileStore.Profile(True)

        ProfileListBox.Enabled = True

        'listeye yeni bir kesit eklenmesi
        _SuProfiles.Add(img)
        ' The number is the count after adding, so a third profile becomes "Kil Profili #3".
        img.Name = "Kil Profili #" & _SuProfiles.Count
        ProfileListBox.Items.Add(img.Name)
        ProfileListBox.SelectedIndex = ProfileListBox.Items.Count - 1
    End Sub
    'seçili profilin silinmesi
    Private Sub RBTN_Delete1_Click(sender As Object, e As EventArgs) Handles DeleteProfileButton.Click
        If ProfileListBox.SelectedIndex >= 0 Then
            Dim j As Integer = ProfileListBox.SelectedIndex
            ' Removing at the same index in both lists keeps them aligned.
            _SuProfiles.RemoveAt(j)
            ProfileListBox.Items.RemoveAt(j)
        End If
        If _SuProfiles.Count = 0 Then
            ProfileListBox.Enabled = False
            DetailsGroup.Enabled = False

        End If
    End Sub

    Private Sub TXT_Name_Validated(sender As Object, e As EventArgs) Handles NameTextBox.Validated
        If TRG_updateSuDGV = True Then Exit Sub
        Dim j = ProfileListBox.SelectedIndex
        If j >= 0 Then
            ' Also refreshes the list text so the list shows the new name.
            _SuProfiles(j).Name = sender.text
            ProfileListBox.Items(j) = _SuProfiles(j).Name
        End If

    End Sub

    Private Sub CBX_SoiLIndx(sender As Object, e As EventArgs) Handles SoilComboBox.SelectionChangeCommitted
        If TRG_updateSuDGV = True Then Exit Sub
        Dim j = ProfileListBox.SelectedIndex
        If j >= 0 Then
            _SuProfiles(j).SoilIndex = SoilComboBox.SelectedIndex
        End If
    End Sub

    Private Sub BTN_Import_Click(sender As Object, e As EventArgs) Handles ImportProfileButton.Click
        If ProfileListBox.SelectedIndex >= 0 Then
            Dim img As New ProfileStore.Profile(True)
            _SuProfiles.Add(img)
            img.Name = "Kil Profili #" & _SuProfiles.Count
            Dim J1 = ProfileListBox.SelectedIndex
            ' J1 is still the previously selected profile, because the new one was appended at the
            ' end. Only its points are copied; name and soil stay new.
            img.Points = ProfileStore.ProfilePoint.CloneList(_SuProfiles(J1).Points)
            ProfileListBox.Items.Add(img.Name)
            ProfileListBox.SelectedIndex = ProfileListBox.Items.Count - 1
        End If

    End Sub

    'Kil profili seçilmesi
    Private Sub LST_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProfileListBox.SelectedIndexChanged
        If ProfileListBox.SelectedIndex >= 0 Then
            DetailsGroup.Enabled = True
            Call UpdateFRM(_SuProfiles(ProfileListBox.SelectedIndex))
        Else
            DetailsGroup.Enabled = False
        End If
    End Sub
    Private Sub DGV_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles PointsGrid.CellValidated
        If TRG_updateSuDGV = True Then Exit Sub
        Dim memInd As Integer = ProfileListBox.SelectedIndex
        If memInd < 0 Then Exit Sub
        Dim rwInd As Integer = e.RowIndex
        Try
            Select Case e.ColumnIndex
                Case 0
                    ' The Try swallows conversion errors, so a bad entry leaves the stored point
                    ' unchanged.
                    _SuProfiles(memInd).Points(rwInd).Elevation = PointsGrid.Item(0, rwInd).Value
                Case 1
                    _SuProfiles(memInd).Points(rwInd).SuValue = PointsGrid.Item(1, rwInd).Value
                Case 2
                    _SuProfiles(memInd).Points(rwInd).OCR = PointsGrid.Item(2, rwInd).Value
            End Select
        Catch ex As Exception

        End Try
    End Sub

    'seçili kot satırının silinmesi
    Private Sub DGV_UserDeletedRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles PointsGrid.UserDeletingRow
        If TRG_updateSuDGV = True Then Exit Sub
        Dim memInd As Integer = ProfileListBox.SelectedIndex
        If memInd < 0 Then Exit Sub

        'DGV indeksi
        Dim j As Integer = e.Row.Index
        'boş alan bir satır ise ... 
        If PointsGrid.Rows(j).IsNewRow = True Then

        Else
            ' The placeholder new row has no point behind it, so only real rows remove Points at
            ' the same index.
            _SuProfiles(memInd).Points.RemoveAt(j)
        End If

    End Sub

    Private Sub DGV_UserAddedRow(sender As Object, e As DataGridViewRowEventArgs) Handles PointsGrid.UserAddedRow
        If TRG_updateSuDGV = True Then Exit Sub
        Dim memInd As Integer = ProfileListBox.SelectedIndex
        If memInd < 0 Then Exit Sub

        ' A new point gets OCR 9 and an elevation DV below the last point. For example, last point
        ' -10 with DV 60 gives -70. In an empty profile the elevation keeps its default.
        Dim LiD As New ProfileStore.ProfilePoint
        LiD.OCR = 9
        Dim i As Integer
        If _SuProfiles(memInd).Points.Count > 0 Then
            i = _SuProfiles(memInd).Points.Count - 1
            LiD.Elevation = _SuProfiles(memInd).Points(i).Elevation - DV
        End If

        _SuProfiles(memInd).Points.Add(LiD)

        i = _SuProfiles(memInd).Points.Count - 1
        ' Writes the defaults into the grid row the user just added.
        UpdateDGVrow(PointsGrid, i, _SuProfiles(memInd).Points(i))

    End Sub

#End Region
    Private Sub BTN_MOVE_Click(sender As Object, e As EventArgs) Handles MoveButton.Click
        'Kil profili seçilmesi
        Dim J = ProfileListBox.SelectedIndex
        Dim newZ As Double
        If J >= 0 AndAlso
            Double.TryParse(MoveTextBox.Text, newZ) Then
            ' The grid is rebuilt from the profile after Move so it shows the stored values.
            _SuProfiles(J).Move(newZ)
            updateSuDGV(_SuProfiles(J), PointsGrid)

        End If
    End Sub
End Class
