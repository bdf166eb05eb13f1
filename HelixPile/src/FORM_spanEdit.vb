' Edits one BridgeSpan. The constructor copies the span's prismatic flag, start and end continuity
' and section layout into combo boxes and a grid, and fills the section lists from
' AppState.DeckSections. OK writes these values back to the span. A prismatic span keeps one
' section index through modifySection. A non-prismatic span rebuilds SectionEvolution from the
' grid rows and then runs CalculatesParabolaData. Section indices are positions in the name lists,
' so those lists must follow DeckSections order, which is why editing sections reloads both lists.
Imports System.Globalization.NumberStyles

Public Class Form_spanEdit

    Private span As BridgeSpan

    Public Sub New(ByRef span As BridgeSpan)

        ' Chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()

        ' Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata InitializeComponent().
        Me.span = span
        ' A fixed item height of 1 hides the tab headers, so pages change only through
        ' PrismaticBox.
        Me.SectionTabs.ItemSize = New Size(0, 1)
        Me.SectionTabs.SizeMode = TabSizeMode.Fixed


        ' In all three boxes index 0 means true and index 1 means false, and Ok_Click reads them
        ' the same way. Setting PrismaticBox also fires its handler, which shows the matching
        ' page.
        If span.Prismatic Then
            Me.PrismaticBox.SelectedIndex = 0
        Else
            Me.PrismaticBox.SelectedIndex = 1
        End If

        If span.contineousEnd Then
            Me.EndContinuityBox.SelectedIndex = 0
        Else
            Me.EndContinuityBox.SelectedIndex = 1
        End If

        If span.contineousStart Then
            Me.StartContinuityBox.SelectedIndex = 0
        Else
            Me.StartContinuityBox.SelectedIndex = 1
        End If


        ' Grid columns are position, type to next, and section name. The name column is filled in
        ' DeckSections order.
        Dim sectionNames As DataGridViewComboBoxColumn = PagesGrid.Columns(2)

        For i = 0 To AppState.DeckSections.sections.Count - 1
            Me.PrismaticSectionBox.Items.Add(AppState.DeckSections.sections(i).name)
            sectionNames.Items.Add(AppState.DeckSections.sections(i).name)
        Next

        Dim check As DataGridViewComboBoxColumn = PagesGrid.Columns(1)
        check.Items.Add("Yes")
        check.Items.Add("No")


        If span.Prismatic Then
            ' Count is used as a Boolean: if any ids are stored, the first one is selected,
            ' otherwise the first section is.
            If span.SectionEvolution.sectionIds.Count Then
                Me.PrismaticSectionBox.SelectedIndex = span.SectionEvolution.sectionIds(0)
            Else
                Me.PrismaticSectionBox.SelectedIndex = 0
            End If
        Else
            ' This runs after the name lists are filled because it looks up names by stored index.
            loadNonPrismaticSpanToForm(span)
        End If


    End Sub

    Private Sub prismatic_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PrismaticBox.SelectedIndexChanged
        If Me.PrismaticBox.SelectedIndex = 0 Then
            ' Prismatic (index 0) shows page 1 with the single section box. Non-prismatic shows
            ' page 0 with the grid.
            SectionTabs.SelectTab(1)
        Else
            SectionTabs.SelectTab(0)
        End If
    End Sub

    Private Sub Ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        Me.span.contineousEnd = EndContinuityBox.SelectedIndex = 0
        Me.span.contineousStart = StartContinuityBox.SelectedIndex = 0

        If Me.PrismaticBox.SelectedIndex = 0 Then
            Me.span.Prismatic = True
        ElseIf Me.PrismaticBox.SelectedIndex = 1 Then
            Me.span.Prismatic = False
        End If

        If Me.span.Prismatic Then
            ' -1 means no section is selected. The form then stays open and shows a message.
            If PrismaticSectionBox.SelectedIndex > -1 Then
                Me.span.modifySection(PrismaticSectionBox.SelectedIndex)
                Me.Close()
            Else
                MsgBox("Select section!")
            End If
        Else

            If CheckLengthInputConsistency() Then

                ' The evolution is cleared first, so it is rebuilt only from the grid rows, in row
                ' order.
                Me.span.SectionEvolution.clear()

                For r = 0 To PagesGrid.Rows.Count - 1

                    Me.span.SectionEvolution.Positions.Add(PagesGrid.Rows(r).Cells(0).Value)
                    Me.span.SectionEvolution.TypeToNext.Add(PagesGrid.Rows(r).Cells(1).Value)
                    Dim sectionNames As DataGridViewComboBoxColumn = PagesGrid.Columns(2)

                    ' IndexOf turns the chosen name back into its DeckSections index. A name not
                    ' in the list gives -1.
                    Me.span.SectionEvolution.sectionIds.Add(sectionNames.Items.IndexOf(PagesGrid.Rows(r).Cells(2).Value))

                Next

                Me.span.SectionEvolution.CalculatesParabolaData()
                Me.Close()
            End If
        End If

    End Sub

    Private Sub Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles AddRowButton.Click
        PagesGrid.Rows.Add(New String() {0, "Prismatic", ""})
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles EditSectionsButton.Click
        Dim frm As New Form_SpanSections()
        frm.ShowDialog()
        Dim sectionNames As DataGridViewComboBoxColumn = PagesGrid.Columns(2)
        ' The dialog may have changed DeckSections, so both lists are rebuilt from it. Values
        ' already in grid cells are left as they are.
        sectionNames.Items.Clear()
        Me.PrismaticSectionBox.Items.Clear()

        For i = 0 To AppState.DeckSections.sections.Count - 1
            Me.PrismaticSectionBox.Items.Add(AppState.DeckSections.sections(i).name)
            sectionNames.Items.Add(AppState.DeckSections.sections(i).name)
        Next

    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles RemoveRowButton.Click
        ' The row of each selected cell is removed.
        For Each sel In Me.PagesGrid.SelectedCells
            If sel.selected() Then
                PagesGrid.Rows.RemoveAt(sel.rowindex())
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True only if the first row equals StartPosition, the last row equals EndPosition and
    ''' every middle row lies strictly between them. For a span from 0 to 30, rows 0, 12, 30 pass,
    ''' but rows 0, 30, 30 fail because the middle 30 is not below 30. A failed middle row returns
    ''' False with no message. A failed end shows its own message and then the range message.
    ''' </summary>
    Public Function CheckLengthInputConsistency()
        ' Verifica che la lunghetza della soluzione parabolica
        ' sia equivalente a quella della campata
        If PagesGrid.Rows(0).Cells(0).Value = Me.span.StartPosition Then
            If PagesGrid.Rows(PagesGrid.Rows.Count - 1).Cells(0).Value = Me.span.EndPosition Then
                For r = 1 To PagesGrid.Rows.Count - 2
                    If Not (PagesGrid.Rows(r).Cells(0).Value > Me.span.StartPosition And PagesGrid.Rows(r).Cells(0).Value < Me.span.EndPosition) Then
                        Return False
                    End If

                Next
                Return True

            Else
                MsgBox("error: total length of section evolution" & Me.span.EndPosition, 27)
            End If
        Else
            MsgBox("error: starting section length" & Me.span.StartPosition, 27)
        End If

        MsgBox("Section evolution   must lye between:" & Me.span.StartPosition & " and " & Me.span.EndPosition, 27)
        Return False
    End Function

    ''' <summary>
    ''' Each stored section id is turned into a name through column 2's items, so the grid rows
    ''' follow the stored order.
    ''' </summary>
    Sub loadNonPrismaticSpanToForm(ByRef span As BridgeSpan)
        For r = 0 To span.SectionEvolution.sectionIds.Count - 1
            Dim sectionNames As DataGridViewComboBoxColumn = PagesGrid.Columns(2)

            Dim price As Object = sectionNames.Items.Item(span.SectionEvolution.sectionIds.Item(r))
            PagesGrid.Rows.Add(New String() {span.SectionEvolution.Positions.Item(r), span.SectionEvolution.TypeToNext.Item(r), price})

        Next
        Me.span.SectionEvolution.CalculatesParabolaData()
    End Sub
End Class
