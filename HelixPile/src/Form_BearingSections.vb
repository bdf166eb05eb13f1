''' <summary>
''' Edits the application's bearing list through a working copy that the constructor takes from
''' AppState.bearingList with copyMe and lists by name. Choosing a list entry shows its name and,
''' for "Elastic" bearings, its dimensions and stiffnesses. Each text box's Validated handler checks
''' the input and writes it into the copy, then calls updatePoints. OK installs the copy as
''' AppState.bearingList, and Cancel only closes, so edits never reach the shared list unless OK is
''' pressed. UserChanges separates code-driven changes of the type box from user choices, which
''' rebuild the bearing.
''' </summary>
Public Class Form_BearingSections
    Public Bearingstemp As New BearingList

    ''' <summary>
    ''' While False, a change of SectionTypeBox only switches the tab and does not replace the
    ''' selected bearing.
    ''' </summary>
    Public UserChanges As Boolean = False
    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie die Initialisierung nach dem InitializeComponent()-Aufruf hinzu.
        PropertyTabs.ItemSize = New Drawing.Size(0, 1)
        PropertyTabs.SizeMode = TabSizeMode.Fixed

        ' All later edits go to this copy until OK assigns it back.
        Bearingstemp = AppState.bearingList.copyMe()
        For i = 0 To AppState.bearingList.bearings.Count - 1
            SectionListBox.Items.Add(AppState.bearingList.bearings(i).Name)
        Next
        ' Selecting index 0 raises SelectedIndexChanged, which loads the first bearing; an empty
        ' list makes this assignment throw.
        SectionListBox.SelectedIndex = 0

        UserChanges = True
    End Sub
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles SectionPicture.Paint

        Dim index = SectionListBox.SelectedIndex


    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SectionListBox.SelectedIndexChanged

        SectionNameBox.Text = Bearingstemp.bearings(SectionListBox.SelectedIndex).Name

        ' Only "Elastic" bearings update the type box and fields; other types leave the previous
        ' values on screen.
        If Bearingstemp.bearings(SectionListBox.SelectedIndex).spring_type = "Elastic" Then
            ' The flag is cleared so that setting the type box in code does not run
            ' ChangeOfSectionType and reset the loaded bearing.
            UserChanges = False
            SectionTypeBox.SelectedIndex = 0
            UserChanges = True
            Call loadElasticBearing(Bearingstemp.bearings(SectionListBox.SelectedIndex))
        End If

    End Sub

    Private Sub CMB_ectiontype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SectionTypeBox.SelectedIndexChanged
        PropertyTabs.SelectTab(SectionTypeBox.SelectedIndex)
        If UserChanges = True Then
            Call ChangeOfSectionType()
        End If


    End Sub

    Public Sub ChangeOfSectionType()
        If SectionTypeBox.SelectedIndex = 0 Then
            ' The replacement keeps only the name, so every other property of the previous bearing
            ' is lost.
            Bearingstemp.bearings(SectionListBox.SelectedIndex) = New ElastomericBearing(Bearingstemp.bearings(SectionListBox.SelectedIndex).Name)
            Call loadElasticBearing(Bearingstemp.bearings(SectionListBox.SelectedIndex))
        End If

    End Sub
    Private Sub TXT_sectionName_Validated(sender As Object, e As EventArgs) Handles SectionNameBox.Validated
        Dim doublename As Boolean = False
        For i = 0 To Bearingstemp.bearings.Count - 1
            ' VB evaluates "i = SelectedIndex = False" left to right as (i = SelectedIndex) =
            ' False, which skips the selected entry itself. With names a and b, b selected and "a"
            ' typed, i = 0 matches and marks a duplicate.
            If SectionNameBox.Text = Bearingstemp.bearings(i).Name And i = SectionListBox.SelectedIndex = False Then doublename = True
        Next
        If doublename = False Then
            Bearingstemp.bearings(SectionListBox.SelectedIndex).Name = SectionNameBox.Text
        Else
            MsgBox("double section name is not allowed")
            ' A rejected name is reverted to the stored one.
            SectionNameBox.Text = Bearingstemp.bearings(SectionListBox.SelectedIndex).Name
        End If


    End Sub

    Private Sub ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        AppState.bearingList = Bearingstemp
        Me.Close()
    End Sub

    Private Sub cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        ' Closing without assignment discards every change made in the copy.
        Me.Close()
    End Sub


    Private Sub addsection_Click(sender As Object, e As EventArgs) Handles AddSectionButton.Click
        ' The suffix is the count before adding, so a list of three bearings gets "bearing_3".
        Bearingstemp.bearings.Add(New ElastomericBearing("bearing_" & Bearingstemp.bearings.Count))

        Call updateListBox(Bearingstemp.bearings.Count - 1)
    End Sub

    Private Sub deletesection_Click(sender As Object, e As EventArgs) Handles DeleteSectionButton.Click
        ' At least one bearing must remain, because updateListBox(0) and the selection handlers
        ' index the selected entry.
        If Bearingstemp.bearings.Count = 1 Then
            MsgBox("Delete section not possible. List contains no sections")
            Exit Sub
        End If
        Bearingstemp.bearings.RemoveAt(SectionListBox.SelectedIndex)
        Call updateListBox(0)
    End Sub

    ''' <summary>
    ''' Rebuilds the names from the copy; assigning SelectedIndex raises the selection handler,
    ''' which reloads that bearing's fields.
    ''' </summary>
    Public Sub updateListBox(index)
        SectionListBox.Items.Clear()
        For i = 0 To Bearingstemp.bearings.Count - 1
            SectionListBox.Items.Add(Bearingstemp.bearings(i).Name)
        Next
        SectionListBox.SelectedIndex = index
    End Sub
    ''' <summary>
    ''' The parameter is untyped, so the members are resolved at run time; LY is shown in
    ''' ElasticParam1Box.
    ''' </summary>
    Public Sub loadElasticBearing(bearing)
        ElasticHBox.Text = bearing.Height
        ElasticLxBox.Text = bearing.LX
        ElasticParam1Box.Text = bearing.LY
        ElasticKxBox.Text = bearing.Ax.kx
        ElasticKyBox.Text = bearing.Ax.ky
        ElasticKzBox.Text = bearing.Ax.KZ


    End Sub

    ''' <summary>
    ''' Runs when focus leaves the box. The text is converted for the comparison, so "0" or "-2" is
    ''' rejected and the bearing keeps its old height while the box keeps the entered text.
    ''' </summary>
    Private Sub Elastic_H_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElasticHBox.Validated

        If IsNumeric(ElasticHBox.Text) Then
            If ElasticHBox.Text > 0.000001 Then
                Bearingstemp.bearings(SectionListBox.SelectedIndex).Height = ElasticHBox.Text
                Bearingstemp.bearings(SectionListBox.SelectedIndex).updatePoints()
            Else
                MsgBox("H > 0m!")
                Exit Sub
            End If
        Else
            MsgBox("Please enter numeric value for the Height H!")
            Exit Sub
        End If
    End Sub
    Private Sub Elastic_LX_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElasticLxBox.Validated

        If IsNumeric(ElasticLxBox.Text) Then
            If ElasticLxBox.Text > 0.000001 Then
                Bearingstemp.bearings(SectionListBox.SelectedIndex).LX = ElasticLxBox.Text
                Bearingstemp.bearings(SectionListBox.SelectedIndex).updatePoints()
            Else
                MsgBox("LX > 0m!")
                Exit Sub
            End If
        Else
            MsgBox("Please enter numeric value for the length LX!")
            Exit Sub
        End If
    End Sub

    Private Sub Elastic_kx_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElasticKxBox.Validated

        If IsNumeric(ElasticKxBox.Text) Then
            If ElasticKxBox.Text > 0.000001 Then
                ' The whole Ax object is replaced, built from the entered value and 0, before
                ' updatePoints refreshes the bearing.
                Bearingstemp.bearings(SectionListBox.SelectedIndex).Ax = New UniaxialElasticLORNETIA(ElasticKxBox.Text, 0)
                Bearingstemp.bearings(SectionListBox.SelectedIndex).updatePoints()
            Else
                MsgBox("kx > 0kN/m!")
                Exit Sub
            End If
        Else
            MsgBox("Please enter numeric stiffness value for kx!")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' Follows the same check-and-replace pattern as the kx handler.
    ''' </summary>
    Private Sub Elastic_ky_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElasticKyBox.Validated

        If IsNumeric(ElasticKyBox.Text) Then
            If ElasticKyBox.Text > 0.000001 Then
                Bearingstemp.bearings(SectionListBox.SelectedIndex).Ax = New UniaxialElasticLORNETIA(ElasticKyBox.Text, 0)
                Bearingstemp.bearings(SectionListBox.SelectedIndex).updatePoints()
            Else
                MsgBox("ky > 0kN/m!")
                Exit Sub
            End If
        Else
            MsgBox("Please enter numeric stiffness value for ky!")
            Exit Sub
        End If
    End Sub
    ''' <summary>
    ''' A value of 0.000001 or below is rejected with a message and Ax stays unchanged.
    ''' </summary>
    Private Sub Elastic_kz_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ElasticKzBox.Validated

        If IsNumeric(ElasticKzBox.Text) Then
            If ElasticKzBox.Text > 0.000001 Then
                Bearingstemp.bearings(SectionListBox.SelectedIndex).Ax = New UniaxialElasticLORNETIA(ElasticKzBox.Text, 0)
                Bearingstemp.bearings(SectionListBox.SelectedIndex).updatePoints()
            Else
                MsgBox("kz > 0kN/m!")
                Exit Sub
            End If
        Else
            MsgBox("Please enter numeric stiffness value for kz!")
            Exit Sub
        End If
    End Sub

End Class
