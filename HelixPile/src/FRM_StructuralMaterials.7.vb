Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds a material to the category of the active tab. Tabs 0 to 4 each grow a material array
    ''' and its parallel index array by one slot, and tab 5 appends to the GFRP lists. List item i
    ''' is kept matched to array element i, so the new list entry lands at the same position as the
    ''' new array element and is then selected.
    ''' </summary>
    Private Sub BTNNew_Click(sender As Object, e As EventArgs) Handles NewMaterialButton.Click
        Dim IP As Integer = Me.MainTabs.SelectedIndex
        Select Case IP
            Case 1
                ' Worked case: an upper bound of 3 gives ID 4. Both arrays are resized to five
                ' elements with ReDim Preserve, which keeps the first four entries. The new slot
                ' is seeded from element ID - 1, so the array must already hold at least one
                ' material.
                Dim ID As Integer = Me._concreteMaterials.GetUpperBound(0)
                ID += 1
                ReDim Preserve Me._concreteIndices(ID)
                ReDim Preserve Me._concreteMaterials(ID)

                ' The new slot in the index array gets -1, and that array is grown to the same
                ' length as the material array.
                Me._concreteIndices(ID) = -1
                Me._concreteMaterials(ID) = Me._concreteMaterials(ID - 1)
                Me._concreteMaterials(ID).Name = "Material.Rebar." & ID
                Me.ConcreteList.Items.Add(Me._concreteMaterials(ID).Name)
                Me.ConcreteList.SelectedIndex = ID

            Case 2
                Dim ID As Integer = Me._rebarMaterials.GetUpperBound(0)
                ID += 1
                ReDim Preserve Me._rebarMaterials(ID)
                ReDim Preserve Me._rebarIndices(ID)
                Me._rebarIndices(ID) = -1
                Me._rebarMaterials(ID) = Me._rebarMaterials(ID - 1)
                Me._rebarMaterials(ID).Name = "Material.Steel." & ID
                Me.RebarList.Items.Add(Me._rebarMaterials(ID).Name)
                Me.RebarList.SelectedIndex = ID

            Case 0
                Dim ID As Integer = Me._steelMaterials.GetUpperBound(0)
                ID += 1
                ReDim Preserve Me._steelMaterials(ID)
                ReDim Preserve Me._steelIndices(ID)
                Me._steelIndices(ID) = -1
                Me._steelMaterials(ID) = Me._steelMaterials(ID - 1)
                Me._steelMaterials(ID).Name = "Material.Concrete." & ID
                Me.SteelList.Items.Add(Me._steelMaterials(ID).Name)
                Me.SteelList.SelectedIndex = ID

            Case 3
                Dim ID As Integer = Me._secondaryMaterials.GetUpperBound(0)
                ID += 1
                ReDim Preserve Me._secondaryMaterials(ID)
                ReDim Preserve Me._resultIndexes(ID)
                Me._resultIndexes(ID) = -1
                Me._secondaryMaterials(ID) = Me._secondaryMaterials(ID - 1)
                Me._secondaryMaterials(ID).Name = "Material.GFRP." & ID
                Me.SecondaryList.Items.Add(Me._secondaryMaterials(ID).Name)
                Me.SecondaryList.SelectedIndex = ID
            Case 4
                Dim ID As Integer = Me._otherMaterials.GetUpperBound(0)
                ID += 1
                ReDim Preserve Me._otherMaterials(ID)
                ReDim Preserve Me._otherIndices(ID)
                Me._otherIndices(ID) = -1
                Me._otherMaterials(ID) = Me._otherMaterials(ID - 1)
                Me._otherMaterials(ID).Name = "Material.Wood." & ID
                Me.OtherList.Items.Add(Me._otherMaterials(ID).Name)
                ' For OtherList this raises LST_Wood_SelectedIndexChanged, which loads the new
                ' entry into the timber panel.
                Me.OtherList.SelectedIndex = ID
            Case 5
                ' The new index is the count before adding. For example, with two laminates the
                ' new one gets index 2 and name suffix 2. Unlike the other tabs, the laminate
                ' starts from SetStandardASTM_D7957 for the project's unit system rather than from
                ' the previous entry, and the index list stores the position itself instead of -1.
                Dim INewMaterialID As Integer = Me._gfrpMaterials.Count
                Dim NewMaterial As New MaterialLibrary.Laminate
                NewMaterial.SetStandardASTM_D7957(CountryLookup.GeneralInfo().UnitSystem)
                NewMaterial.Name = "Material.GFRP.Composite." & INewMaterialID
                Me._gfrpIndices.Add(INewMaterialID)
                Me._gfrpMaterials.Add(NewMaterial)
                Me.GfrpList.Items.Add(Me._gfrpMaterials(INewMaterialID).Name)
                Me.GfrpList.SelectedIndex = INewMaterialID


        End Select
    End Sub

    ''' <summary>
    ''' Removes the selected material of the active tab at the same position from its material
    ''' array, its index array and its list, so the three stay aligned. It then selects the first
    ''' entry.
    ''' </summary>
    Private Sub BTNdelete_Click(sender As Object, e As EventArgs) Handles DeleteMaterialButton.Click
        Dim ID As Integer
        Dim IP As Integer = Me.MainTabs.SelectedIndex
        Select Case IP
            Case 1
                ID = Me.ConcreteList.SelectedIndex
                ' An upper bound above 0 means at least two entries exist, so the last remaining
                ' material of a category cannot be deleted. With one entry the click does nothing.
                If Me._concreteMaterials.GetUpperBound(0) > 0 Then
                    Call MaterialRoutines.Delete_Material(Me._concreteMaterials, ID)
                    Call GeometryHelpers.Array_RemoveItem(Me._concreteIndices, ID)
                    Me.ConcreteList.Items.RemoveAt(ID)
                    Me.ConcreteList.SelectedIndex = 0
                End If
            Case 2
                ID = Me.RebarList.SelectedIndex
                If Me._rebarMaterials.GetUpperBound(0) > 0 Then
                    Call MaterialRoutines.Delete_Material(Me._rebarMaterials, ID)
                    Call GeometryHelpers.Array_RemoveItem(Me._rebarIndices, ID)
                    Me.RebarList.Items.RemoveAt(ID)
                    Me.RebarList.SelectedIndex = 0
                End If

            Case 0
                ID = Me.SteelList.SelectedIndex
                If Me._steelMaterials.GetUpperBound(0) > 0 Then
                    Call MaterialRoutines.Delete_Material(Me._steelMaterials, ID)
                    Call GeometryHelpers.Array_RemoveItem(Me._steelIndices, ID)
                    Me.SteelList.Items.RemoveAt(ID)
                    Me.SteelList.SelectedIndex = 0
                End If

            Case 3
                ID = Me.SecondaryList.SelectedIndex
                If Me._secondaryMaterials.GetUpperBound(0) > 0 Then
                    Call MaterialRoutines.Delete_Material(Me._secondaryMaterials, ID)
                    Call GeometryHelpers.Array_RemoveItem(Me._resultIndexes, ID)
                    Me.SecondaryList.Items.RemoveAt(ID)
                    Me.SecondaryList.SelectedIndex = 0
                End If
            Case 4
                ID = Me.OtherList.SelectedIndex
                If Me._otherMaterials.GetUpperBound(0) > 0 Then
                    Call MaterialRoutines.Delete_Material(Me._otherMaterials, ID)
                    Call GeometryHelpers.Array_RemoveItem(Me._otherIndices, ID)
                    Me.OtherList.Items.RemoveAt(ID)
                    Me.OtherList.SelectedIndex = 0
                End If
            Case 5
                ID = Me.GfrpList.SelectedIndex
                ' Count - 1 > 0 applies the same rule to the GFRP lists: deletion needs at least
                ' two laminates.
                If Me._gfrpMaterials.Count - 1 > 0 Then
                    Me._gfrpMaterials.RemoveAt(ID)
                    Me._gfrpIndices.RemoveAt(ID)
                    Me.GfrpList.Items.RemoveAt(ID)
                    Me.GfrpList.SelectedIndex = 0
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Copies unit strings from the project info into the unit labels. Thirteen labels take
    ''' Solvent, three take Sealant, and the section grid headers are built from Finish and
    ''' Hardener.
    ''' </summary>
    Private Sub UpdateMyUnits(ByRef a As ProjectInfoHelper.ProjectInfo2)
        Me.FctpUnitLabel.Text = a.Solvent
        Me.CustomNameLabel.Text = a.Solvent
        Me.ConcreteDensityLabel.Text = a.Solvent
        Me.ConcreteStrengthLabel.Text = a.Solvent
        Me.ErebarUnitLabel.Text = a.Solvent
        Me.ErebarSymbolLabel.Text = a.Solvent
        Me.RebarYieldLabel.Text = a.Solvent
        Me.ConcreteUnitLabel.Text = a.Solvent
        Me.FvuWoodLabel.Text = a.Solvent
        Me.TimberUnitLabelA.Text = a.Solvent
        Me.EwoodSymbolLabel.Text = a.Solvent
        Me.EwoodUnitLabel.Text = a.Solvent
        Me.FcuWoodLabel.Text = a.Solvent
        Me.FctpValueLabel.Text = a.Sealant
        Me.ConcreteCodeLabel.Text = a.Sealant
        Me.SteelSectionLabel.Text = a.Sealant

        Me.SectionGrid.Columns(0).HeaderText = "α [1/EL]" & a.Finish
        ' Columns 1 to 3 each get a fixed prefix followed by the Hardener text exactly as given.
        Me.SectionGrid.Columns(1).HeaderText = "fy [" + a.Hardener
        Me.SectionGrid.Columns(2).HeaderText = "fy [" + a.Hardener
        Me.SectionGrid.Columns(3).HeaderText = "Gy [" + a.Hardener

    End Sub

    Private Sub PAN_CONC_Paint(sender As Object, e As PaintEventArgs)

    End Sub


    ''' <summary>
    ''' Any failure is swallowed, for example SelectedIndex -1 after the list is cleared, and the
    ''' timber panel then keeps its previous values.
    ''' </summary>
    Private Sub LST_Wood_SelectedIndexChanged(sender As Object, e As EventArgs) Handles OtherList.SelectedIndexChanged
        Try
            Dim ID As Integer = Me.OtherList.SelectedIndex
            Me.Update_WOOD_Panel(Me._otherMaterials(ID))
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Fills the timber text boxes from one material, turning numbers into text by implicit
    ''' conversion. FtuWoodTextBox shows only Stresses(0).
    ''' </summary>
    Private Sub Update_WOOD_Panel(ByRef Mat As MaterialRoutines.Material)
        Me.TimberNameBox.Text = Mat.Name
        Me.FbuWoodInput.Text = Mat.CompressiveStrength
        Me.FbuWoodTextBox.Text = Mat.BaseStrength
        Me.FtuWoodTextBox.Text = Mat.Stresses(0)
        Me.FvuWoodTextBox.Text = Mat.ShearStrength
        Me.TimberGBox.Text = Mat.UnitWeight
        Me.EwoodTextBox.Text = Mat.ElasticModulus
    End Sub


    ''' <summary>
    ''' Reloads the grade combo for the chosen concrete standard, then selects its first grade. The
    ''' steps sit in separate Try blocks, so the selection is still tried after a failed reload. On
    ''' an empty combo, setting SelectedIndex to 0 throws and the error is ignored.
    ''' </summary>
    Private Sub CBX_ConcStandard_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConcreteStandardBox.SelectedIndexChanged
        Try
            Dim ID As Integer = Me.ConcreteStandardBox.SelectedIndex
            Call MaterialRoutines.ConcreteMaterials_ReadDataBaseList(Me.ConcreteGradeBox, ID)
        Catch ex As Exception

        End Try
        Try
            Me.ConcreteGradeBox.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    Private Sub InitFormLocale()

        Call FormLocalizer.InitFormLocale(Me)

    End Sub

    ''' <summary>
    ''' Uses the same two-step pattern, driven by ConcreteUnits: its index chooses which
    ''' reinforcement database list fills RebarComboBox, and the first entry is then selected.
    ''' </summary>
    Private Sub CBX_RebarStandard_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConcreteUnits.SelectedIndexChanged
        Try
            Dim ID As Integer = Me.ConcreteUnits.SelectedIndex
            Call MaterialRoutines.ReinforcementMaterials_ReadDataBaseList(Me.RebarComboBox, ID)
        Catch ex As Exception

        End Try
        Try
            Me.RebarComboBox.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Looks up the material named by the combo text in the reinforcement database for the current
    ''' ConcreteUnits index. When found, it is appended to the rebar arrays and list and shown in
    ''' the rebar panel.
    ''' </summary>
    Private Sub BTN_Add_RebarSteel_Click(sender As Object, e As EventArgs) Handles AddRebarSteelButton.Click
        Dim Name As String, ID As Integer, IP As Integer
        Dim NewMaterial As MaterialRoutines.Material
        Dim IFound As Boolean
        Try
            IP = Me.RebarComboBox.SelectedIndex
        Catch ex As Exception
            IP = 0
        End Try
        If IP < 0 Then IP = 0

        ' NewMaterial is reset before the lookup so it holds defined values even if the lookup
        ' fails or throws.
        Call MaterialRoutines.ResetMat(NewMaterial)
        Try
            Name = Me.RebarComboBox.Text
            IFound = MaterialRoutines.ReinforcementMaterials_GetFromDataBase(Name, Me.ConcreteUnits.SelectedIndex, CountryLookup.Project3D.GeneralInfo, NewMaterial)
        Catch ex As Exception
            ' A lookup error is shown to the user and then treated as not found, so nothing is
            ' added.
            MsgBox(ex.ToString, MsgBoxStyle.Exclamation)
            IFound = False
        End Try

        Try
            If IFound = True Then
                ID = Me._rebarMaterials.GetUpperBound(0)
                ID += 1
                ReDim Preserve Me._rebarMaterials(ID)
                ReDim Preserve Me._rebarIndices(ID)
                ' The added entry's index slot is -1, as with the New button. The material is
                ' filled through Copy_Material, and the list selection is left unchanged.
                Me._rebarIndices(ID) = -1
                Call MaterialRoutines.Copy_Material(NewMaterial, Me._rebarMaterials(ID))
                Me.RebarList.Items.Add(Me._rebarMaterials(ID).Name)
                Call Update_REB_Panel(Me._rebarMaterials(ID))
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_TIMBER_DEFAULT_Click(sender As Object, e As EventArgs) Handles TimberDefaultButton.Click
        ' DefaultTimberMaterials rewrites the timber array for the project's unit system, so the
        ' index array is resized to the new upper bound. ReDim Preserve keeps existing indices and
        ' fills any added slots with 0, not -1.
        Call MaterialRoutines.DefaultTimberMaterials(Me._otherMaterials, CountryLookup.Project3D.GeneralInfo.UnitSystem)
        ReDim Preserve Me._otherIndices(Me._otherMaterials.GetUpperBound(0))
        ' The list is rebuilt from the array before entry 0 is selected, which refreshes the panel
        ' through LST_Wood_SelectedIndexChanged.
        Call Update_LST_Mat(Me.OtherList, Me._otherMaterials)
        Me.OtherList.SelectedIndex = 0
    End Sub

    Public Sub Form_loading(sender As Object, e As EventArgs) Handles MyBase.Load
    End Sub

    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
    End Sub

    Private Sub LST_GFRP_SelectedIndexChanged(sender As Object, e As EventArgs) Handles GfrpList.SelectedIndexChanged
        Dim ID As Integer = Me.GfrpList.SelectedIndex
        ' SelectedIndex is -1 while the list has no selection, and Me._gfrpMaterials(-1) would
        ' throw.
        If ID < 0 Then Exit Sub
        Call UpdateGRPMmat(Me._gfrpMaterials(ID))
    End Sub

    ''' <summary>
    ''' Rebuilds the ply grid with one row per ply in Plies order, so grid row i holds Plies(i).
    ''' CellValidated and UserDeletingRow rely on that match.
    ''' </summary>
    Private Sub UpdateGRPMmat(ByRef a As MaterialLibrary.Laminate)
        Me.GfrpNameBox.Text = a.Name
        Me.GfrpEBox.Text = a.ElasticModulus
        Me.GfrpGrid.Rows.Clear()
        Dim i As Integer = -1
        For Each R In a.Plies
            Me.GfrpGrid.Rows.Add()
            i += 1
            Me.GfrpGrid.Item(0, i).Value = R.Thickness
            Me.GfrpGrid.Item(1, i).Value = R.Angle
        Next
    End Sub

    Private Sub TXT_GFRP_Name_Validated(sender As Object, e As EventArgs) Handles GfrpNameBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim Name As String = sender.Text
        Dim ID As Integer = Me.GfrpList.SelectedIndex
        ' An empty name falls back to a default built from the list position; position 3 gives
        ' "Material.GFRP Composite.3". The list item text is then replaced to match.
        If Name = "" Then Name = "Material.GFRP Composite." & ID
        Me._gfrpMaterials(ID).Name = Name
        Me.GfrpList.Items.Item(ID) = Name
    End Sub

    ''' <summary>
    ''' Runs only when TXT_GFRP_E_Validating did not cancel, so the entry has passed
    ''' ValidatePositiveNumber before it is stored in the selected laminate.
    ''' </summary>
    Private Sub TXT_EGfrp_Validated(sender As Object, e As EventArgs) Handles GfrpEBox.Validated
        Me.ValidationErrors.SetError(sender, "")
        Dim A As String = sender.Text
        Dim ID As Integer = Me.GfrpList.SelectedIndex
        Me._gfrpMaterials(ID).ElasticModulus = sender.Value
    End Sub

    ''' <summary>
    ''' ValidatePositiveNumber signals bad input by throwing. Cancelling keeps focus in the box, and
    ''' the error provider shows the message until the Validated handler clears it.
    ''' </summary>
    Private Sub TXT_GFRP_E_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles GfrpEBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ValidationErrors.SetError(sender, ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' When the user adds a grid row, a matching ply is appended: a CopyTo of the last ply with
    ''' doubled thickness, so a last thickness of 1.5 gives 3. At least one ply must exist, because
    ''' Plies(N - 1) is read.
    ''' </summary>
    Private Sub DGV_GFRP_AddRow(sender As Object, e As DataGridViewRowEventArgs) Handles GfrpGrid.UserAddedRow
        Dim ID As Integer = Me.GfrpList.SelectedIndex
        Dim N As Integer = Me._gfrpMaterials(ID).Plies.Count
        Dim NewLayer As New MaterialLibrary.Ply
        Me._gfrpMaterials(ID).Plies(N - 1).CopyTo(NewLayer)
        NewLayer.Thickness = 2 * Me._gfrpMaterials(ID).Plies(N - 1).Thickness
        Me._gfrpMaterials(ID).Plies.Add(NewLayer)

    End Sub


    ''' <summary>
    ''' Writes one ply into grid row b and numbers its row header. An invalid row index is ignored.
    ''' </summary>
    Private Sub Update_GFRP_Row(ByRef a As MaterialLibrary.Ply, b As Integer)
        Try
            Me.GfrpGrid.Rows(b).HeaderCell.Value = b.ToString()
            Me.GfrpGrid.Item(0, b).Value = a.Thickness
            Me.GfrpGrid.Item(1, b).Value = a.Angle
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' In column 0, empty text becomes "0.00". In column 1, a value below Tol (8) cancels the edit,
    ''' so 5 is refused and 8 is accepted. The Throw only jumps to the empty Catch after Cancel is
    ''' set. A cell with no value makes ToString throw, and the check is skipped.
    ''' </summary>
    Private Sub DGV_GFRP_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles GfrpGrid.CellValidating
        Dim ID, ID2 As Integer
        Dim str As String
        Dim Tol As Double = 8
        Try
            ID = e.ColumnIndex
            ID2 = e.RowIndex
            str = sender(ID, ID2).Value.ToString
            Select Case ID
                Case 0

                    If str = "" Then str = "0.00"
                    Me.GfrpGrid(ID, ID2).Value = str

                Case 1
                    If CDbl(str) < Tol Then
                        e.Cancel = True
                        Throw New Exception
                    End If
            End Select
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Stores the committed cell into the ply at the same row index of the selected laminate. Text
    ''' that CDbl cannot parse throws and leaves the ply unchanged.
    ''' </summary>
    Private Sub DGV_GFRP_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles GfrpGrid.CellValidated
        Dim ID, ID2 As Integer
        Dim str As String
        Dim MatID As Integer = Me.GfrpList.SelectedIndex
        Try
            ID = e.ColumnIndex
            ID2 = e.RowIndex
            str = sender(ID, ID2).Value.ToString
            Select Case ID
                Case 0
                    Me._gfrpMaterials(MatID).Plies(ID2).Thickness = CDbl(str)
                Case 1
                    Me._gfrpMaterials(MatID).Plies(ID2).Angle = CDbl(str)

            End Select

        Catch
        End Try

    End Sub

    Private Sub DGV_GFRP_UserDeletingRow(sender As Object, e As DataGridViewRowCancelEventArgs) Handles GfrpGrid.UserDeletingRow
        Dim ID As Integer
        Dim MatID As Integer = Me.GfrpList.SelectedIndex
        Dim I As Integer
        Try
            I = sender.Rows.Count - 1
            If I <= 1 Then e.Cancel = True : Exit Sub


            ID = e.Row.Index
            Me._gfrpMaterials(MatID).Plies.RemoveAt(ID)


        Catch
        End Try
    End Sub
End Class
