' Edits a project's list of piers on a working list built from copyMe of each entry in
' PierComponents.Piers, so changes reach PierComponents.Piers only when OK replaces its contents,
' and Cancel leaves it as it was. The list box picks one working pier. LoadPierToForm fills the
' check boxes and column grid from that pier, and loadFormToPier writes them back whenever a check
' box or grid cell changes. The loadingPier flag stops that write-back while the form is being
' filled. Buttons open further dialogs on parts of the selected working pier, among them
' Form_PierToDeckConnection, which replaces that pier's pierDeckConnection with a bearing grid
' built from five inputs.
Partial Class Form_pierComponentEdit

    ''' <summary>
    ''' Commits the session: the shared list is emptied and refilled with copyMe of every working
    ''' pier, in list order, so added, deleted, renamed or reordered piers all take effect here.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles BTNOk.Click
        PierComponents.Piers.Clear()
        For i = 0 To piercomponentsTemp.Count - 1
            PierComponents.Piers.Add(piercomponentsTemp(i).copyMe)
        Next
        Me.Close()
    End Sub
    ''' <summary>
    ''' SelectedInd must be a valid index into PierComponents.Piers (0 to Count - 1); -1 or a larger
    ''' value makes the SelectedIndex assignment or the indexing below throw.
    ''' </summary>
    Public Sub New(ByRef SelectedInd As Integer)

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        For i = 0 To PierComponents.Piers.Count - 1
            piercomponentsTemp.Add(PierComponents.Piers(i).copyMe)
        Next
        For i = 0 To piercomponentsTemp.Count - 1
            LSB_piercomponents.Items.Add(piercomponentsTemp(i).name)
        Next

        ' Setting SelectedIndex raises SelectedIndexChanged, which also fills TXT_sectionName and
        ' loads the pier; the explicit load below then runs on the same pier.
        LSB_piercomponents.SelectedIndex = SelectedInd
        LoadPierToForm(piercomponentsTemp(LSB_piercomponents.SelectedIndex))
    End Sub
    Private piercomponentsTemp As New List(Of Pier)
    ''' <summary>
    ''' True only inside LoadPierToForm, where setting the check boxes fires their CheckedChanged
    ''' handlers; loadFormToPier checks it so half-loaded controls are not written back into the
    ''' pier.
    ''' </summary>
    Private loadingPier As Boolean

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles BTNCancel.Click
        Me.Close()
    End Sub

    Private Sub BTN_editCapBeam_Click(sender As Object, e As EventArgs) Handles BTN_editCapBeam.Click
        Dim frm As Form_capEdit
        ' The cap dialog gets the capbeam of the working pier, not of the stored one, so its edits
        ' are kept only if OK is pressed here.
        frm = New Form_capEdit(piercomponentsTemp(LSB_piercomponents.SelectedIndex).capbeam)
        frm.ShowDialog()

    End Sub

    Private Sub BTN_editCommonFoundation_Click(sender As Object, e As EventArgs) Handles BTN_editCommonFoundation.Click
        Dim frm As FootingDesignForm
        frm = New FootingDesignForm(1, piercomponentsTemp(LSB_piercomponents.SelectedIndex).commonfoundation, MOD_3D_Project.Project3D.DesignSections(nDesignSection).Geometry.UnitSystem, MOD_3D_Project.Project3D.DesignSections(nDesignSection).CurrentStage, False, -1, -1, -1, nDesignSection)

    End Sub

    Private Sub CHBX_AlignWithDeck_CheckedChanged(sender As Object, e As EventArgs) Handles CHBX_AlignWithDeck.CheckedChanged
        If CHBX_AlignWithDeck.Checked Then
            LBL_angle.Enabled = False
            TXB_pierangle.Enabled = False
        Else
            LBL_angle.Enabled = True
            TXB_pierangle.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Besides toggling its edit button, each check box change is written straight into the
    ''' selected working pier.
    ''' </summary>
    Private Sub CHBX_hasCapBeam_CheckedChanged(sender As Object, e As EventArgs) Handles CHBX_hasCapBeam.CheckedChanged
        If CHBX_hasCapBeam.Checked Then
            BTN_editCapBeam.Enabled = True
        Else
            BTN_editCapBeam.Enabled = False
        End If
        loadFormToPier()
    End Sub

    Private Sub CHBX_commonFoundation_CheckedChanged(sender As Object, e As EventArgs) Handles CHBX_commonFoundation.CheckedChanged
        If CHBX_commonFoundation.Checked Then
            BTN_editCommonFoundation.Enabled = True
            LBL_boring.Enabled = True
            CBX_CommonBoring.Enabled = True
        Else
            BTN_editCommonFoundation.Enabled = False
            LBL_boring.Enabled = False
            CBX_CommonBoring.Enabled = False
        End If
        loadFormToPier()
    End Sub

    ''' <summary>
    ''' Only column 0 holds a coordinate, so only it is checked; a non-numeric entry becomes 0
    ''' before loadFormToPier copies the grid into the bents.
    ''' </summary>
    Private Sub DGV_columns_CellValidate(sender As Object, e As DataGridViewCellEventArgs) Handles DGV_columns.CellValidated
        If e.ColumnIndex = 0 Then
            validateCoordinate(DGV_columns, e.RowIndex, e.ColumnIndex)
        End If
        loadFormToPier()
    End Sub

    Private Sub DGV_columns_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles DGV_columns.CellContentClick
        Dim senderGrid = DirectCast(sender, DataGridView)

        ' RowIndex > -1 skips clicks on the header row; column 1 edits the bent of the clicked row
        ' and column 2 uses the foundation at the same row index, so Bents and Bentfoundations
        ' must line up row for row with the grid.
        If TypeOf senderGrid.Columns(e.ColumnIndex) Is DataGridViewButtonColumn AndAlso e.RowIndex > -1 Then
            If e.ColumnIndex = 1 Then
                Dim frm As Form_pierEdit
                frm = New Form_pierEdit(piercomponentsTemp(LSB_piercomponents.SelectedIndex).Bents(e.RowIndex))
                frm.ShowDialog()
            ElseIf e.ColumnIndex = 2 Then
                Dim frm As FootingDesignForm
                frm = New FootingDesignForm(1, piercomponentsTemp(LSB_piercomponents.SelectedIndex).Bentfoundations(e.RowIndex), MOD_3D_Project.Project3D.DesignSections(nDesignSection).Geometry.UnitSystem, MOD_3D_Project.Project3D.DesignSections(nDesignSection).CurrentStage, False, -1, -1, -1, nDesignSection)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the form back into the selected working pier; grid row i is written to
    ''' Bents(i).startpoint.y, so the grid must have no more rows than the pier has bents.
    ''' </summary>
    Sub loadFormToPier()
        If loadingPier Then Exit Sub
        piercomponentsTemp(LSB_piercomponents.SelectedIndex).isfixed = CHBX_fixedFoundation.Checked
        piercomponentsTemp(LSB_piercomponents.SelectedIndex).hascapbeam = CHBX_hasCapBeam.Checked
        piercomponentsTemp(LSB_piercomponents.SelectedIndex).hasCommonFoundation = CHBX_commonFoundation.Checked
        piercomponentsTemp(LSB_piercomponents.SelectedIndex).alignedWithDeck = CHBX_AlignWithDeck.Checked
        For i = 0 To DGV_columns.RowCount - 1
            piercomponentsTemp(LSB_piercomponents.SelectedIndex).Bents(i).startpoint.y = DGV_columns.Rows(i).Cells(0).Value
        Next
    End Sub
    ''' <summary>
    ''' Fills the controls from one pier and sets the enabled state of each dependent control,
    ''' because the CheckedChanged handlers that would do it are called while loadingPier is set.
    ''' </summary>
    Sub LoadPierToForm(Pier As Pier)
        loadingPier = True
        CHBX_fixedFoundation.Checked = Pier.isfixed
        CHBX_hasCapBeam.Checked = Pier.hascapbeam
        If CHBX_hasCapBeam.Checked Then
            BTN_editCapBeam.Enabled = True
        Else
            BTN_editCapBeam.Enabled = False
        End If
        CHBX_commonFoundation.Checked = Pier.hasCommonFoundation
        If CHBX_commonFoundation.Checked Then
            BTN_editCommonFoundation.Enabled = True
            LBL_boring.Enabled = True
            CBX_CommonBoring.Enabled = True
        Else
            BTN_editCommonFoundation.Enabled = False
            LBL_boring.Enabled = False
            CBX_CommonBoring.Enabled = False
        End If
        CHBX_AlignWithDeck.Checked = Pier.alignedWithDeck
        If CHBX_AlignWithDeck.Checked Then
            LBL_angle.Enabled = False
            TXB_pierangle.Enabled = False
        Else
            LBL_angle.Enabled = True
            TXB_pierangle.Enabled = True
            ' The angle text is filled only when the pier is not aligned with the deck; otherwise
            ' the box keeps whatever it showed before.
            TXB_pierangle.Text = Pier.DifferentAngle
        End If
        ' The grid is rebuilt from scratch, one row per bent: the y coordinate, then the captions
        ' of the two edit buttons.
        DGV_columns.Rows.Clear()
        For i = 0 To Pier.Bents.Count - 1
            DGV_columns.Rows.Add(New String() {Pier.Bents(i).startpoint.y, "edit", "edit"})
        Next
        loadingPier = False

    End Sub

    Private Sub BTN_editPierDeckConn_Click(sender As Object, e As EventArgs) Handles BTN_editPierDeckConn.Click
        Dim frm As Form_PierToDeckConnection
        frm = New Form_PierToDeckConnection(piercomponentsTemp(LSB_piercomponents.SelectedIndex))
        frm.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs when the name box is validated, not on each keystroke. Example: with piers "P1" and
    ''' "P2" and "P2" selected, typing "P1" shows the error and puts "P2" back in the box.
    ''' </summary>
    Private Sub TXT_sectionName_TextChanged(sender As Object, e As EventArgs) Handles TXT_sectionName.Validated
        Dim nameOK As Boolean = True
        For i = 0 To piercomponentsTemp.Count - 1
            ' The selected pier is skipped, so keeping its own name unchanged is accepted.
            If TXT_sectionName.Text = piercomponentsTemp(i).name And i <> LSB_piercomponents.SelectedIndex Then
                nameOK = False
            End If
        Next
        If Not nameOK Then
            MsgBox("Name exists on another section!", MsgBoxStyle.Critical)
            TXT_sectionName.Text = piercomponentsTemp(LSB_piercomponents.SelectedIndex).name
        Else
            piercomponentsTemp(LSB_piercomponents.SelectedIndex).name = TXT_sectionName.Text
        End If
        ' Runs in both branches, so the list entry always matches the box, whether the box holds
        ' the accepted name or the restored one.
        LSB_piercomponents.Items(LSB_piercomponents.SelectedIndex) = TXT_sectionName.Text
    End Sub

    Private Sub addpiercopy_Click(sender As Object, e As EventArgs) Handles addpiercopy.Click
        If LSB_piercomponents.SelectedIndex > -1 Then
            ' The copy is appended while SelectedIndex still points at the source, so the next
            ' line reads the source's name; for example "P1" gives "P1copy".
            piercomponentsTemp.Add(piercomponentsTemp(LSB_piercomponents.SelectedIndex).copyMe)
            piercomponentsTemp(piercomponentsTemp.Count - 1).name = piercomponentsTemp(LSB_piercomponents.SelectedIndex).name & "copy"
            updateListBox(piercomponentsTemp.Count - 1)
        Else
            MsgBox("select a pier component to copy.")
        End If

    End Sub

    Private Sub AddSection_Click(sender As Object, e As EventArgs) Handles AddSection.Click
        ' The number is the count before the add; with three piers the new one is named "new
        ' Pier3".
        piercomponentsTemp.Add(New Pier("new Pier" & piercomponentsTemp.Count))
        updateListBox(piercomponentsTemp.Count - 1)
    End Sub

    Private Sub DeleteSection_Click(sender As Object, e As EventArgs) Handles DeleteSection.Click
        ' Refusing to delete the last pier keeps the list non-empty, so index 0 stays valid for
        ' the reselect below.
        If piercomponentsTemp.Count = 1 Then
            MsgBox("Section list cannot be empty!", MsgBoxStyle.Critical)
            Exit Sub
        End If
        piercomponentsTemp.RemoveAt(LSB_piercomponents.SelectedIndex)
        updateListBox(0)
    End Sub
    ''' <summary>
    ''' Rebuilds the list box from the working list and selects index, which raises
    ''' SelectedIndexChanged and loads that pier into the form.
    ''' </summary>
    Sub updateListBox(index As Object)
        ' Clearing the items also resets SelectedIndex to -1, which the SelectedIndexChanged
        ' handler ignores.
        LSB_piercomponents.Items.Clear()
        For i = 0 To piercomponentsTemp.Count - 1
            LSB_piercomponents.Items.Add(piercomponentsTemp(i).name)
        Next
        LSB_piercomponents.SelectedIndex = index
    End Sub

    Private Sub LSB_piercomponents_SelectedIndexChanged(sender As Object, e As EventArgs) Handles LSB_piercomponents.SelectedIndexChanged
        If LSB_piercomponents.SelectedIndex > -1 Then
            TXT_sectionName.Text = piercomponentsTemp(LSB_piercomponents.SelectedIndex).name
            LoadPierToForm(piercomponentsTemp(LSB_piercomponents.SelectedIndex))
        End If

    End Sub

    Private Sub CHBX_fixedFoundation_CheckedChanged(sender As Object, e As EventArgs) Handles CHBX_fixedFoundation.CheckedChanged
        loadFormToPier()
    End Sub

    Private Sub BTN_addColumn_Click(sender As Object, e As EventArgs) Handles BTN_addColumn.Click
        If DGV_columns.SelectedCells.Count < 1 Then
            ' With no selected cell, a new bent built from fixed arguments is added.
            piercomponentsTemp(LSB_piercomponents.SelectedIndex).Bents.Add(New Bent(New pointLornetia(0, 0, 0, 0), 10, 0))
        Else
            ' Only the first selected cell counts: its row's bent is copied and the loop exits, so
            ' selecting several cells still adds one bent.
            For Each cell In DGV_columns.SelectedCells
                piercomponentsTemp(LSB_piercomponents.SelectedIndex).Bents.Add(piercomponentsTemp(LSB_piercomponents.SelectedIndex).Bents(cell.RowIndex).copyMe)
                Exit For
            Next
        End If
        DGV_columns.Rows.Add(New String() {0, "edit", "edit"})
        ' Reloading rebuilds the grid from Bents, so the row added just above is replaced by one
        ' row per bent.
        LoadPierToForm(piercomponentsTemp(LSB_piercomponents.SelectedIndex))

    End Sub

    Private Sub BTN_deleteColumn_Click(sender As Object, e As EventArgs) Handles BTN_deleteColumn.Click
        ' Each selected cell removes the bent at its row and the matching grid row, keeping the
        ' two in step.
        For Each cell In DGV_columns.SelectedCells
            If cell.Selected Then
                piercomponentsTemp(LSB_piercomponents.SelectedIndex).Bents.RemoveAt(cell.RowIndex)
                DGV_columns.Rows.RemoveAt(cell.RowIndex)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Replaces a non-numeric cell with 0, so the later copy into a bent's y coordinate always gets
    ''' a number.
    ''' </summary>
    Sub validateCoordinate(dgv As DataGridView, row As Integer, column As Integer)
        If Not IsNumeric(dgv.Rows(row).Cells(column).Value) Then
            MsgBox("A numeric value is required", MsgBoxStyle.Critical)
            dgv.Rows(row).Cells(column).Value = 0
        End If
    End Sub
End Class

''' <summary>
''' The bearings between a pier and the deck (the pier's pierDeckConnection): a grid of Nx by Ny bearings
''' of one type at spacings Sx, Sy, turned with the pier, as the abutment's deck connection window sets its own.
''' </summary>
Public Class Form_PierToDeckConnection
    Inherits Form

    ''' <summary>
    ''' The pier this dialog edits; the field itself is never reassigned, but OK replaces the
    ''' connection it holds.
    ''' </summary>
    Private ReadOnly pier As Pier
    Private ReadOnly BearingComboBox As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList}
    Private ReadOnly NxTextBox As New TextBox
    Private ReadOnly NyTextBox As New TextBox
    Private ReadOnly SxTextBox As New TextBox
    Private ReadOnly SyTextBox As New TextBox
    Private WithEvents OkButton As New Button With {.Text = "OK"}
    ''' <summary>
    ''' Given a name of its own because Form already has a CancelButton property, which the
    ''' constructor sets to this button.
    ''' </summary>
    Private WithEvents CancelButton1 As New Button With {.Text = "Cancel"}

    Public Sub New(ByRef pier As Object)
        MyBase.New()
        Me.pier = pier
        Me.Text = "Pier to deck connection"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Me.ClientSize = New Size(300, 210)
        ' Controls and captions pair up by position: row i sits 30 pixels below row i - 1, and its
        ' label is 3 pixels lower than its control. For example, Ny (i = 2) has its label at y 73
        ' and its box at y 70.
        Dim rows As New List(Of Control) From {BearingComboBox, NxTextBox, NyTextBox, SxTextBox, SyTextBox}
        Dim labels() As String = {"Bearing", "Nx", "Ny", "Sx", "Sy"}
        For i = 0 To rows.Count - 1
            Me.Controls.Add(New Label With {.Text = labels(i), .Location = New Point(10, 13 + 30 * i), .AutoSize = True})
            rows(i).Location = New Point(90, 10 + 30 * i)
            rows(i).Width = 190
            Me.Controls.Add(rows(i))
        Next
        OkButton.Location = New Point(110, 170)
        CancelButton1.Location = New Point(200, 170)
        Me.Controls.Add(OkButton)
        Me.Controls.Add(CancelButton1)
        ' Enter triggers OK and Esc triggers Cancel.
        Me.AcceptButton = OkButton
        Me.CancelButton = CancelButton1

        ' Items are added in the order of AppState.bearingList.bearings, so a combo index is also
        ' the bearing's index and is stored as bearid.
        For k = 0 To AppState.bearingList.bearings.Count - 1
            BearingComboBox.Items.Add(AppState.bearingList.bearings(k).bearingType)
        Next
        ' Without a connection the fields start at 1 by 2 bearings with spacings 0 and 1, and the
        ' first bearing is chosen if any exist.
        If IsNothing(Me.pier.pierDeckConnection) Then
            If BearingComboBox.Items.Count > 0 Then BearingComboBox.SelectedIndex = 0
            NxTextBox.Text = 1
            NyTextBox.Text = 2
            SxTextBox.Text = 0
            SyTextBox.Text = 1
        Else
            With Me.pier.pierDeckConnection
                ' A bearid past the end of the bearing list leaves no selection, so OK is refused
                ' until a bearing is picked.
                If .bearid < BearingComboBox.Items.Count Then BearingComboBox.SelectedIndex = .bearid
                NxTextBox.Text = .GridCountX
                NyTextBox.Text = .GridCountY
                SxTextBox.Text = .SpacingX
                SyTextBox.Text = .SpacingY
            End With
        End If
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' All four fields must pass IsNumeric and a bearing must be selected; Nx and Ny must also
        ' be whole numbers, since Convert.ToInt32 parses their text directly.
        If IsNumeric(NxTextBox.Text) And IsNumeric(NyTextBox.Text) And IsNumeric(SxTextBox.Text) And IsNumeric(SyTextBox.Text) And
            BearingComboBox.SelectedIndex > -1 Then
            ' A new connection object replaces any earlier one. The last argument is the pier's Z
            ' rotation with its sign flipped: a pier turned by 30 gives -30.
            pier.pierDeckConnection = New ContineousPierToDeckConnection(
                Convert.ToDouble(Convert.ToDecimal(SxTextBox.Text)),
                Convert.ToDouble(Convert.ToDecimal(SyTextBox.Text)),
                Convert.ToInt32(NxTextBox.Text),
                Convert.ToInt32(NyTextBox.Text),
                BearingComboBox.SelectedIndex,
                -pier.startpoint.RotationZ)
            ' Marks the connection as set from this dialog.
            pier.pierDeckConnection.predefined = True
            Me.Close()
        Else
            MsgBox("The input data entered are improper.")
        End If
    End Sub

    ''' <summary>
    ''' Closes without touching pierDeckConnection, so the pier keeps the connection it had before.
    ''' </summary>
    Private Sub CancelButton1_Click(sender As Object, e As EventArgs) Handles CancelButton1.Click
        Me.Close()
    End Sub
End Class
