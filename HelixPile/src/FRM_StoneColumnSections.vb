' A modal dialog edits a working copy of a list of stone columns. The constructor clones each
' caller column into L, fills the combo boxes from the project's sleeves and geotextiles,
' preselects a column and blocks in ShowDialog. The handlers write every edit into the entry of L
' at ColumnList.SelectedIndex, so L and ColumnList must stay aligned item for item. Only when OK
' set GetVALS does the constructor replace the caller's list with clones of L. Option Compare Text
' makes the StrComp duplicate-name check ignore case.
Option Compare Text
Public Class FRM_StoneColumnSections
    Public GetVALS As Boolean
    Dim L As New List(Of StoneColumnCalculator.StoneColumn)
    Friend Sub New(ByRef SOILS As List(Of StoneColumnCalculator.StoneColumn), ByRef kz As Integer)
        Me.InitializeComponent()

        'FillMaterialList
        For Each sl In SOILS
            ' Cloning keeps edits away from the caller's objects until OK is pressed.
            L.Add(sl.clone)
            ColumnList.Items.Add(sl.Name)
            ColumnList.Enabled = True
        Next
        '************
        For i = 1 To CountryLookup.Project3D.Sleeves.Count - 1
            SoilComboBox.Items.Add(CountryLookup.Project3D.Sleeves(i).Name)
        Next
        UpdateGTlist(CountryLookup.Project3D.GeoTextiles, GeosyntheticComboBox)
        ProjectNameLabel.Text = CountryLookup.Project3D.GeneralInfo.pan
        JInfoLabel.Text = CountryLookup.Project3D.GeneralInfo.b & "-" & CountryLookup.Project3D.GeneralInfo.pan
        '*************
        If kz > SOILS.Count - 1 Then kz = SOILS.Count - 1
        If kz >= 0 Then ColumnList.SelectedIndex = kz
        '***************
        Me.ShowDialog()

        '******
        If GetVALS = True Then
            SOILS.Clear()
            For Each sl In L
                SOILS.Add(sl.clone)
            Next
        End If
    End Sub
    Private Sub CBX_JMODE_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles JModeComboBox.SelectedIndexChanged
        Select Case JModeComboBox.SelectedIndex
            Case 0
                JPanel.Visible = True
            Case 1
                JPanel.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' Only the committed user choice is stored; the SelectedIndexChanged handler above also fires
    ''' when UpdateFRM sets the index, and it only toggles the panel.
    ''' </summary>
    Private Sub CBX_JMODE_SelectionCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles JModeComboBox.SelectionChangeCommitted
        Dim k As Integer = ColumnList.SelectedIndex
        If k < 0 Then Exit Sub
        L.Item(k).J_MODE = Me.JModeComboBox.SelectedIndex
    End Sub
    Private Sub UpdateGTlist(ByRef Geosynthetics As List(Of ReinforcementLists.GeoTextile), ByRef cbx As ComboBox)
        cbx.Items.Clear()
        ' Item 0 is a placeholder, so combo index = geotextile list index + 1.
        cbx.Items.Add("Define Geosynthetic")
        For Each gt In Geosynthetics
            cbx.Items.Add(gt.Name)
        Next
    End Sub
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTNOk.Click
        ' Cancel leaves GetVALS False, so the caller's list is left untouched.
        GetVALS = True
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTNCancel.Click
        Me.Hide()
    End Sub
    Private Sub BTN_EDIT_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTN_EDIT.Click
        Dim k As Integer = ColumnList.SelectedIndex
        If k < 0 Then Exit Sub

        Dim Ts As Integer = GeosyntheticComboBox.SelectedIndex
        ' After the geotextile dialog, the combo is rebuilt and the column's tag is looked up
        ' again, because the list may have changed.
        Dim Form = New FRM_Geotextiles(Ts, UnitConversions.SelectedLoadCase, UnitConversions.SelectedLoadCase)
        If Form.GetValues = True Then
            UpdateGTlist(CountryLookup.Project3D.GeoTextiles, GeosyntheticComboBox)
            Dim I As Integer = ReinforcementLists.GeoTextile.ReturnIndexFromTag(L.Item(k).GeosyntheticTag, CountryLookup.Project3D.GeoTextiles)
            If I < 0 Then
                L.Item(k).GeosyntheticTag = ""
            Else
                ' The matched geotextile's J value is copied into the column's Area and shown in
                ' the J box.
                L.Item(k).Area = CountryLookup.Project3D.GeoTextiles.Item(I).J
                JTextBox.Text = CStr(L.Item(k).Area)
            End If
            ' A lookup result of -1 selects item 0, the placeholder.
            GeosyntheticComboBox.SelectedIndex = I + 1
        End If


    End Sub
    Private Sub CBX_SOIL_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles SoilComboBox.SelectionChangeCommitted
        Dim k As Integer = ColumnList.SelectedIndex
        If k < 0 Then Exit Sub
        ' The column keeps exactly one soil index; combo item 0 gives SoilIndex 1, which is
        ' Sleeves(1).
        L.Item(k).Zone.SoilIndex = New List(Of Integer)
        Dim nsoil = SoilComboBox.SelectedIndex + 1
        L.Item(k).Zone.SoilIndex.Add(nsoil)
        ' The first stage property is created with OCR 1 and stage 0 if missing; otherwise only
        ' its soil index is changed.
        If L.Item(k).Zone.StageProperties.Count = 0 Then
            L.Item(k).Zone.StageProperties.Add(New SoilModel.StageProperty With {.OCR = 1.0, .MyStage = 0, .SoilIndex = nsoil})
        Else
            L.Item(k).Zone.StageProperties.Item(0).SoilIndex = nsoil
        End If
    End Sub
    ''' <summary>
    ''' Missing soil data is defaulted on the column in L itself, so SoilComboBox.SelectedIndex is
    ''' at least 0.
    ''' </summary>
    Private Sub UpdateFRM(ByRef s As StoneColumnCalculator.StoneColumn)
        NameTextBox.Text = s.Name
        DepthTextBox.Text = CStr(s.Diameter)
        JTextBox.Text = CStr(s.Area)
        If s.Zone.SoilIndex.Count = 0 Then s.Zone.SoilIndex.Add(1)
        If s.Zone.StageProperties.Count = 0 Then
            s.Zone.StageProperties.Add(New SoilModel.StageProperty With {.OCR = 1.0, .MyStage = 0, .SoilIndex = 1})
        End If
        SoilComboBox.SelectedIndex = s.Zone.SoilIndex.Item(0) - 1
        Dim I As Integer = ReinforcementLists.GeoTextile.ReturnIndexFromTag(s.GeosyntheticTag, CountryLookup.Project3D.GeoTextiles)
        ' Shifting by one skips the placeholder; a lookup result of -1 selects item 0.
        I = I + 1
        GeosyntheticComboBox.SelectedIndex = I
        JModeComboBox.SelectedIndex = s.J_MODE
        StrengthModeComboBox.SelectedIndex = s.GeosyntheticStrengthMode
    End Sub
    Private Sub CBX_GEOSYNTHETIC_SelectionCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles GeosyntheticComboBox.SelectionChangeCommitted
        Dim k As Integer = ColumnList.SelectedIndex
        If k < 0 Then Exit Sub
        Dim I As Integer = GeosyntheticComboBox.SelectedIndex
        ' Index 0 (placeholder) becomes -1 and clears the tag; index 2 stores the TAG of
        ' GeoTextiles(1).
        I = I - 1
        If I < 0 Then
            L.Item(k).GeosyntheticTag = ""
        Else
            L.Item(k).GeosyntheticTag = CountryLookup.Project3D.GeoTextiles.Item(I).TAG
        End If
    End Sub
    Private Sub LST_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ColumnList.SelectedIndexChanged
        Dim k As Integer = Me.ColumnList.SelectedIndex
        If k < 0 Then
            DetailsGroup.Enabled = False
        Else
            DetailsGroup.Enabled = True
            ' Reloading every control from the entry in L keeps the form showing the selected
            ' column.
            UpdateFRM(L.Item(k))
        End If
    End Sub
    Private Sub TXT_j_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles JTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim S As String = sender.Text
        Dim k As Integer = ColumnList.SelectedIndex
        ' The text is assigned straight to Area and converted implicitly to that property's type.
        L.Item(k).Area = sender.Text
    End Sub
    Private Sub TXT_D_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles DepthTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim S As String = sender.Text
        Dim k As Integer = ColumnList.SelectedIndex
        ' The depth box feeds the Diameter property.
        L.Item(k).Diameter = sender.Text
    End Sub
    Private Sub TXT_name_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles NameTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim Name As String = sender.Text
        Dim k As Integer = ColumnList.SelectedIndex
        Dim S As String
        Try
            For i = 0 To ColumnList.Items.Count - 1
                S = CStr(ColumnList.Items.Item(i))
                ' Every other entry is compared with the new name; a match jumps to the Catch,
                ' which shows the message and leaves the name unchanged.
                If i <> k AndAlso StrComp(Name, S) = 0 Then Throw New Exception("This Name is in use")
            Next
            ' Replacing the item can change the selection, so index k is selected again, which
            ' reloads the form from L.
            ColumnList.Items.Item(k) = Name
            ColumnList.SelectedIndex = k
            NameTextBox.Text = Name
            L.Item(k).Name = Name
        Catch ex As Exception
            InputErrorProvider.SetError(sender, ex.Message)
        End Try

    End Sub
    Private Sub RBTN_New1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTNNew.Click
        ' The default name is taken from the count, so with 3 columns the new one is
        ' "StoneColumn4".
        Dim _soil = New StoneColumnCalculator.StoneColumn With {.Name = "StoneColumn" & CStr(L.Count + 1)}
        L.Add(_soil)
        ColumnList.Items.Add(_soil.Name)
        ' Selecting the new item fires LST_SelectedIndexChanged, which fills the form and applies
        ' UpdateFRM's defaults.
        ColumnList.SelectedIndex = ColumnList.Items.Count - 1
    End Sub
    Private Sub RBTN_Delete1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTNDelete.Click
        Dim k As Integer = Me.ColumnList.SelectedIndex
        If k < 0 Then Exit Sub
        ' The same index is removed from L and ColumnList to keep them aligned.
        L.RemoveAt(k)
        ColumnList.Items.RemoveAt(k)
        If ColumnList.Items.Count = 0 Then ColumnList.Enabled = False
    End Sub
    Private Sub CBX_StrengthMode_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles StrengthModeComboBox.SelectionChangeCommitted
        Dim k As Integer = ColumnList.SelectedIndex
        If k >= 0 Then
            Dim Mode = StrengthModeComboBox.SelectedIndex
            ' The combo index is stored directly as the strength mode, and UpdateFRM reads it back
            ' as the index.
            L.Item(k).GeosyntheticStrengthMode = Mode
        End If
    End Sub
End Class
