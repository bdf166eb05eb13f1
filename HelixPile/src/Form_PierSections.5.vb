Imports System.Windows.Forms.DataVisualization.Charting

Imports GMap.NET
Imports GMap.NET.MapProviders
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers

Partial Public Class Form_PierSections
    Inherits System.Windows.Forms.Form

    Private Sub recHo_dlong_TextChanged(sender As Object, e As EventArgs) Handles DLongValueTextBox.Validated

        ' Named TextChanged but wired to Validated, so it runs once when focus leaves the box.
        If IsNumeric(DLongValueTextBox.Text) Then

            ' The text is compared with 8 after conversion to a number, so 8 itself is rejected
            ' and 10 is stored; CalculateLORNETIA then recomputes before the redraw. The spacing
            ' and transverse handlers below use the same bound.
            If DLongValueTextBox.Text > 8 Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).LongitudinalDiameter = DLongValueTextBox.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).CalculateLORNETIA()


                GraphicsUpdate()
            Else
                MsgBox("The Minimum diameter is 8", MsgBoxStyle.OkOnly)
            End If
        Else
            MsgBox("Invalied Dimension", MsgBoxStyle.OkOnly)
        End If
    End Sub
    Private Sub recHo_s_TextChanged(sender As Object, e As EventArgs) Handles STextBox2.Validated

        If IsNumeric(STextBox2.Text) Then

            If STextBox2.Text > 8 Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).sSpacing = STextBox2.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).CalculateLORNETIA()

                GraphicsUpdate()
            Else
                MsgBox("The Minimum diameter is 8", MsgBoxStyle.OkOnly)
            End If
        Else
            MsgBox("Invalied Dimension", MsgBoxStyle.OkOnly)
        End If
    End Sub
    Private Sub recHo_Dtran_TextChanged(sender As Object, e As EventArgs) Handles DTranTextBox.Validated

        If IsNumeric(DTranTextBox.Text) Then

            If DTranTextBox.Text > 8 Then
                PierSectionstemp.Sections(SectionList.SelectedIndex).TransverseDiametere = DTranTextBox.Text
                PierSectionstemp.Sections(SectionList.SelectedIndex).CalculateLORNETIA()

                GraphicsUpdate()
            Else
                MsgBox("The Minimum diameter is 8", MsgBoxStyle.OkOnly)
            End If
        Else
            MsgBox("Invalied Dimension", MsgBoxStyle.OkOnly)
        End If
    End Sub
    Private Sub recHo_Concrete_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ConcreteComboBox.SelectedIndexChanged

        ' Unlike the circular grade boxes, these write on SelectedIndexChanged, so a programmatic
        ' selection also stores and recomputes; no redraw follows.
        PierSectionstemp.Sections(SectionList.SelectedIndex).Fc = ConcreteComboBox.SelectedIndex
        PierSectionstemp.Sections(SectionList.SelectedIndex).CalculateLORNETIA()


    End Sub
    Private Sub recHo_Steel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ProfileBox.SelectedIndexChanged

        PierSectionstemp.Sections(SectionList.SelectedIndex).Fy = ProfileBox.SelectedIndex
        PierSectionstemp.Sections(SectionList.SelectedIndex).CalculateLORNETIA()

    End Sub

    Private Sub addsection_Click(sender As Object, e As EventArgs) Handles AddSectionButton.Click
        ' A new circular section goes to the end, named from the count before adding: with three
        ' sections it is Section3.
        PierSectionstemp.Sections.Add(New ConcreteCircularLORNETIA("Section" & PierSectionstemp.Sections.Count))
        updateListBox(PierSectionstemp.Sections.Count - 1)
    End Sub

    Private Sub deletesection_Click(sender As Object, e As EventArgs) Handles DeleteSectionButton.Click

        ' Deletion is refused when it would leave the list empty; otherwise the selected section
        ' is removed and the selection returns to the first entry.
        If PierSectionstemp.Sections.Count = 1 Then
            MsgBox("Not valid Action")
        Else
            PierSectionstemp.Sections.RemoveAt(SectionList.SelectedIndex)
            updateListBox(0)
        End If

    End Sub
    Public Sub updateListBox(index)
        ' Rebuilds all entries from PierSectionstemp, then selects index, which raises
        ' SelectedIndexChanged and loads that section into the editors. index is untyped, so any
        ' value convertible to an Integer is accepted.
        SectionList.Items.Clear()

        For i = 0 To PierSectionstemp.Sections.Count - 1 Step 1

            SectionList.Items.Add(PierSectionstemp.Sections(i).Name)
        Next
        SectionList.SelectedIndex = index
    End Sub
End Class
