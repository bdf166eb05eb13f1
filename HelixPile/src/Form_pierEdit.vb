''' <summary>
''' A dialog that edits the section layout of a Bent in a grid. The constructor fills the combo
''' columns and loads one row per stored section from the passed object. OK turns the rows back into
''' a PierSectionEvolution and passes it, with a length taken from the first row, to
''' modifyPierProperties. The section IDs saved on OK and read on load are positions in column 3's
''' item list, so that list must be filled before rows are loaded.
''' </summary>
Public Class Form_pierEdit

    Private column As Bent

    Sub New(ByRef column As Bent)
        ' This call is required by the designer.
        Call InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.column = column
        ' Tab headers are shrunk to one pixel high and fixed in size, so the visible page is
        ' chosen only in code.
        Me.PierTabs.ItemSize = New System.Drawing.Size(0, 1)
        Me.PierTabs.SizeMode = TabSizeMode.Fixed
        Me.PierTabs.SelectTab(0)
        Dim sectionColumn As DataGridViewComboBoxColumn
        sectionColumn = SectionsGrid.Columns(3)
        ' Items are added in the order of NonHelicalSections, so an item's index equals that
        ' section's position in the list.
        For i = 0 To CountryLookup.NonHelicalSections.Count - 1
            sectionColumn.Items.Add(CountryLookup.NonHelicalSections(i).ID)
        Next
        ' Column 2 offers only "CE30", which every row is given.
        sectionColumn = SectionsGrid.Columns(2)
        sectionColumn.Items.Add("CE30")

        LoadPierToForm(column)
    End Sub

    Private Sub Ok_Click(a As Object, b As EventArgs) Handles OkButton.Click
        ' The length comes from row 0 alone as end minus start: for example, 0 and 12 give 12. At
        ' least one row must exist.
        Dim pierLength As Double = Me.SectionsGrid.Rows(0).Cells(1).Value - Me.SectionsGrid.Rows(0).Cells(0).Value
        Dim evol As New PierSectionEvolution()
        For i As Integer = 0 To Me.SectionsGrid.Rows.Count - 1
            evol.StartLocations.Add(SectionsGrid.Rows(i).Cells(0).Value)
            evol.EndLocations.Add(SectionsGrid.Rows(i).Cells(1).Value)
            Dim sectionColumn As DataGridViewComboBoxColumn
            sectionColumn = SectionsGrid.Columns(3)
            ' This stores the selected value's index in column 3's items rather than the value
            ' itself. A value that is not in the list gives -1.
            evol.sectionIds.Add(sectionColumn.Items.IndexOf(SectionsGrid.Rows(i).Cells(3).Value))
        Next
        column.modifyPierProperties(evol, pierLength)
        Me.Close()
    End Sub

    Private Sub Cancel_Click(a As Object, b As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click_1(a As Object, b As EventArgs) Handles AddRowButton.Click
        ' A new row spans 0 to the bent's Length, with no section chosen.
        Me.SectionsGrid.Rows.Add(New String() {0, column.Length, "CE30", ""})
    End Sub

    Private Sub Button2_Click(a As Object, b As EventArgs) Handles RemoveRowButton.Click
        For Each cell In SectionsGrid.SelectedCells
            If cell.Selected Then
                SectionsGrid.Rows.RemoveAt(cell.RowIndex)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Because pier is typed Object, its members are resolved late, at run time.
    ''' </summary>
    Public Sub LoadPierToForm(ByRef pier As Object)
        For i = 0 To pier.sectionEvolution.sectionIds.Count - 1
            Dim list As System.Windows.Forms.DataGridViewComboBoxCell.ObjectCollection = DirectCast(Me.SectionsGrid.Columns(3), DataGridViewComboBoxColumn).Items
            Dim k = pier.sectionEvolution.sectionIds(i)
            ' Each stored ID is used as an index into column 3's items, the reverse of the lookup
            ' in Ok_Click.
            Dim sectionName = list(k)
            ' Both locations are offset by a value read through two nested late-bound property
            ' gets on pier.
            Me.SectionsGrid.Rows.Add(New String() {
                pier.sectionEvolution.StartLocations(i) - CallByName(CallByName(pier, TextDecoder.Decode("", 63467), CallType.Get), TextDecoder.Decode("", 58139), CallType.Get),
                pier.sectionEvolution.EndLocations(i) - CallByName(CallByName(pier, TextDecoder.Decode("", 63467), CallType.Get), TextDecoder.Decode("", 58139), CallType.Get),
                "CE30",
                sectionName})
        Next
    End Sub

    Private Sub editPierSections_Click(a As Object, b As EventArgs) Handles EditSectionsButton.Click
        Dim sectionsEditor As New FRM_ConcreteSectionsNew(1, 0)

        Dim sectionColumn As DataGridViewComboBoxColumn
        sectionColumn = SectionsGrid.Columns(3)
        ' The items become GenerateName() texts instead of IDs. They are added in the same order,
        ' so indexes still line up with NonHelicalSections.
        sectionColumn.Items.Clear()
        For i = 0 To CountryLookup.NonHelicalSections.Count - 1
            sectionColumn.Items.Add(CountryLookup.NonHelicalSections(i).GenerateName())
        Next
    End Sub

    Private Sub pierlength_TextChanged(a As Object, b As EventArgs)

    End Sub
End Class
