''' <summary>
''' Edits a CapBeam's section layout in a grid where each row holds a start, an end and a section
''' name picked from a combo column filled from CountryLookup.NonHelicalSections. The constructor
''' hides the tab headers, fills the combo lists and loads rows from the beam. OK rebuilds a
''' PierSectionEvolution from the rows, sets the beam's node y values and passes the evolution to
''' modifyProperties. Cancel only closes the dialog.
''' </summary>
Public Class Form_capEdit
    Dim s As CapBeam

    Public Sub New(ByRef capbeam As CapBeam)

        ' This call is required by the designer.
        Me.InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.s = capbeam
        ' A one-pixel item height in Fixed mode makes the tab headers practically invisible, so
        ' the page is chosen only by code.
        Me.MainTabs.ItemSize = New Size(0, 1)
        Me.MainTabs.SizeMode = TabSizeMode.Fixed
        Me.MainTabs.SelectTab(0)

        Dim secc As DataGridViewComboBoxColumn = PierGrid.Columns(3)
        For i = 0 To CountryLookup.NonHelicalSections().Count - 1
            secc.Items.Add(CountryLookup.NonHelicalSections(i).name())
        Next

        secc = PierGrid.Columns(2)
        secc.Items.Add("Seleccione una seccion")

        LoadPierToForm(capbeam)
    End Sub

    Private Sub Ok_Click(a As Object, b As EventArgs) Handles OkButton.Click
        ' Row 0 is read here and again below, so OK needs at least one row in the grid.
        Dim alturamodif As Double = Me.PierGrid.Rows(0).Cells(1).Value - Me.PierGrid.Rows(0).Cells(0).Value

        Dim secevol As New PierSectionEvolution()

        For i = 0 To Me.PierGrid.Rows.Count - 1
            secevol.StartLocations.Add(Me.PierGrid.Rows(i).Cells(0).Value)
            secevol.EndLocations.Add(Me.PierGrid.Rows(i).Cells(1).Value)

            Dim col2 As DataGridViewComboBoxColumn = PierGrid.Columns(3)
            ' The stored id is the position of the chosen name in column 3's items, which matches
            ' the NonHelicalSections order; a value not found in the list gives -1.
            secevol.sectionIds.Add(col2.Items.IndexOf(PierGrid.Rows(i).Cells(3).Value))
            s.startingNode.y = Me.PierGrid.Rows(i).Cells(0).Value
        Next

        ' After the loop, the start comes from the first row and the end from the last row.
        s.startingNode.y = Me.PierGrid.Rows(0).Cells(0).Value
        s.FinalNode.y = Me.PierGrid.Rows(Me.PierGrid.Rows.Count - 1).Cells(1).Value

        s.modifyProperties(secevol)
        Me.Close()

    End Sub

    Private Sub Cancel_Click(a As Object, b As EventArgs) Handles CancelButton.Click
        Me.Close()

    End Sub


    Private Sub Button1_Click_1(a As Object, b As EventArgs) Handles AddRowButton.Click
        Me.PierGrid.Rows.Add(New String() {0, -s.startingNode.y, s.startingNode.y, "", ""})
    End Sub

    Private Sub Button2_Click(a As Object, b As EventArgs) Handles DeleteRowButton.Click
        For Each item In Me.PierGrid.SelectedCells
            If item.Selected Then
                Me.PierGrid.Rows.RemoveAt(item.RowIndex)
            End If
        Next
    End Sub

    Sub LoadPierToForm(ByRef cap As CapBeam)

        For i = 0 To cap.SectionEvolution.sectionIds.Count - 1
            ' Each stored id indexes back into column 3's items, and every loaded row takes its
            ' start and end from the beam's two nodes.
            Dim comboitem = (CType(Me.PierGrid.Columns(3), DataGridViewComboBoxColumn)).Items(cap.SectionEvolution.sectionIds(i))
            Me.PierGrid.Rows.Add(New String() {cap.startingNode.y, cap.FinalNode.y, "", comboitem})
        Next

    End Sub

    Private Sub editPierSections_Click(a As Object, b As EventArgs) Handles EditSectionsButton.Click
        Dim frmSec As New FRM_ConcreteSectionsNew(1, 0)
        Dim secc As DataGridViewComboBoxColumn = PierGrid.Columns(3)
        ' Clearing before refilling keeps names from being listed twice.
        secc.Items.Clear()
        For i = 0 To CountryLookup.NonHelicalSections().Count - 1
            secc.Items.Add(CountryLookup.NonHelicalSections(i).name())
        Next

    End Sub
End Class
