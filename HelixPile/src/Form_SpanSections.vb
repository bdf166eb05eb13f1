''' <summary>
''' Edits the deck sections in a working list, sections, that starts from
''' AppState.DeckSections.copyMe and is assigned back to AppState.DeckSections only when OK is
''' clicked; Cancel just closes. Choosing an entry in SectionListBox loads a box girder's fields
''' into the text boxes. Each field's Validated handler checks its own value, copies every box back
''' into the section through LoadBoxSectionToTemp, calls reloadproperties and redraws. Adding and
''' deleting change sections and then rebuild the list box through updateListBox, whose selection
''' change reloads the editors. list_index starts with each loaded section's original position and
''' gets -1 for every added row.
''' </summary>
Public Class Form_SpanSections
    'All calculations are done on tmpObjects (type object)
    'Any comparison is done using "string"
    'Immediate return is done only on fixed, safe data such as materials or property combo
    'For text change events, return is marked in main event of the object

    Dim sections As New SpanSectionlist
    ''' <summary>
    ''' Starts as 0 to n-1 for the loaded sections; AddSection appends -1 and DeleteSection writes 0
    ''' at the deleted position instead of removing it, so its length is not reduced by a delete.
    ''' </summary>
    Dim list_index As New List(Of Integer)

    Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        UpdateMaterialList(MaterialComboBox, CountryLookup.Project3D.Concrete)

        ' A fixed one-pixel tab strip hides the headers; ActionTypeComboBox selects the page.
        ShapeTabControl.ItemSize = New Size(0, 1)
        ShapeTabControl.SizeMode = TabSizeMode.Fixed

        sections = AppState.DeckSections.copyMe

        'Load data to boxes
        For i = 0 To AppState.DeckSections.sections.Count - 1
            SectionListBox.Items.Add(AppState.DeckSections.sections.Item(i).name)
            list_index.Add(i)
        Next

        ' Raises SelectedIndexChanged, which fills the editors from the first section; at least
        ' one section must exist in AppState.DeckSections for this index to be valid.
        SectionListBox.SelectedIndex = 0

    End Sub

#Region "basics"
    Private Sub ListBox1_SelectedIndexChanged(a As Object, b As EventArgs) Handles SectionListBox.SelectedIndexChanged

        If SectionListBox.SelectedIndex > -1 Then
            SectionNameTextBox.Text = sections.sections(SectionListBox.SelectedIndex).name
            ' Type is compared as a string. Only BoxGirder sections are drawn and loaded; any
            ' other type only switches to the second page, and the editors keep the previous
            ' section's values.
            If sections.sections(SectionListBox.SelectedIndex).type = "BoxGirder" Then
                ActionTypeComboBox.SelectedIndex = 0
                ' Drawing through CreateGraphics is not kept; the Paint handler draws the same
                ' section again on every repaint.
                sections.sections(SectionListBox.SelectedIndex).Draw2DSection(SectionPreview, SectionPreview.CreateGraphics)
                LoadBoxSectionToForm(sections.sections(SectionListBox.SelectedIndex))
            Else
                ActionTypeComboBox.SelectedIndex = 1

            End If
        End If

    End Sub

    Private Sub CMB_ectiontype_SelectedIndexChanged(a As Object, b As EventArgs) Handles ActionTypeComboBox.SelectedIndexChanged
        ShapeTabControl.SelectTab(ActionTypeComboBox.SelectedIndex)
    End Sub

    Private Sub TXT_sectionName_Validated(a As Object, b As EventArgs) Handles SectionNameTextBox.Validated
        'Check whether name already exist
        Dim IsZero As Boolean = True
        For i As Integer = 0 To sections.sections.Count - 1
            ' The selected row is skipped so an unchanged name passes; any other equal name causes
            ' the box to be reset to the stored name.
            If SectionNameTextBox.Text = sections.sections.Item(i).name And i <> SectionListBox.SelectedIndex Then
                IsZero = False
            End If
        Next

        If IsZero = False Then
            MsgBox("Nazwa sekcji musi być inna od pozostałych!", MsgBoxStyle.Critical)
            SectionNameTextBox.Text = sections.sections(SectionListBox.SelectedIndex).name
        Else
            sections.sections.Item(SectionListBox.SelectedIndex).name = SectionNameTextBox.Text
        End If
        ' The list row is set from the box after the check, so it always shows the stored name:
        ' either the accepted new text or the restored old one.
        SectionListBox.Items.Item(SectionListBox.SelectedIndex) = SectionNameTextBox.Text
    End Sub

    Private Sub cancel_Click(a As Object, b As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub ok_Click(a As Object, b As EventArgs) Handles OkButton.Click
        ' Only here does the working list replace AppState.DeckSections; closing any other way
        ' makes no assignment.
        AppState.DeckSections = sections
        Me.Close()
    End Sub

#End Region

#Region "Update sections"

    ''' <summary>
    ''' section is late-bound, so each property name is resolved at run time.
    ''' </summary>
    Public Sub LoadBoxSectionToForm(ByRef section As Object)
        'Object must be of type:
        'DeckSection.BoxGirderSection

        HeightTextBox.Text = section.H
        OverallWidthTextBox.Text = section.wo
        Width1TextBox.Text = section.w1
        BottomWidthTextBox.Text = section.wb
        UpperFlangeTextBox.Text = section.tfu
        LowerFlangeTextBox.Text = section.tfb
        WebThicknessTextBox.Text = section.tw
        CellCountTextBox.Text = section.Ncells
        InnerThicknessTextBox.Text = section.ti

        ' The text boxes must be filled before MaterialComboBox: changing its index can raise
        ' SelectedValueChanged, whose handler copies every box into the section, so they must
        ' already hold this section's values. A stored index beyond the list falls back to entry
        ' 0. For example, with three materials an Fc_type of 5 shows entry 0, and that handler may
        ' then store 0.
        If section.Fc_type < MaterialComboBox.Items.Count Then
            MaterialComboBox.SelectedIndex = section.Fc_type
            ConcreteComboBox.Text = CountryLookup.Concrete(section.Fc_type).CompressiveStrength
        Else
            MaterialComboBox.SelectedIndex = 0
            ConcreteComboBox.Text = CountryLookup.Concrete(0).CompressiveStrength
        End If

    End Sub

    ''' <summary>
    ''' Copies all nine boxes and the material index into section in one go, so every handler that
    ''' calls it also stores whatever the other boxes currently hold; Nsockets is reset to 0 each
    ''' time.
    ''' </summary>
    Public Sub LoadBoxSectionToTemp(ByRef section As Object)

        'WIDTHS
        section.H = HeightTextBox.Text
        section.wo = OverallWidthTextBox.Text
        section.w1 = Width1TextBox.Text
        section.wb = BottomWidthTextBox.Text
        section.tfu = UpperFlangeTextBox.Text
        section.tfb = LowerFlangeTextBox.Text
        section.tw = WebThicknessTextBox.Text
        section.Ncells = CellCountTextBox.Text
        section.ti = InnerThicknessTextBox.Text
        section.Fc_type = MaterialComboBox.SelectedIndex

        ' ConcreteComboBox only displays the compressive strength of the chosen material; it is
        ' not read back into the section.
        ConcreteComboBox.Text = CountryLookup.Concrete(section.Fc_type).CompressiveStrength

        'SOCKETS
        section.Nsockets = 0

    End Sub

    ''' <summary>
    ''' Runs on each material change, including those made by LoadBoxSectionToForm, and redraws
    ''' nothing.
    ''' </summary>
    Private Sub Box_cbx_TextChanged(a As Object, b As EventArgs) Handles MaterialComboBox.SelectedValueChanged
        LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

        sections.sections(SectionListBox.SelectedIndex).reloadproperties()
    End Sub

    Private Sub Box_Ncells_TextChanged(a As Object, b As EventArgs) Handles CellCountTextBox.Validated

        If IsNumeric(CellCountTextBox.Text) Then
            ' The cell count bound is inclusive: 8 is accepted here, while every other field needs
            ' more than 8.
            If CDbl(CellCountTextBox.Text) >= 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()

            Else
                MsgBox("Musi być co najmniej 8 komórek!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub Box_ti_TextChanged(a As Object, b As EventArgs) Handles InnerThicknessTextBox.Validated

        If IsNumeric(InnerThicknessTextBox.Text) Then
            ' Same pattern as the other fields: numeric check, strict bound above 8, copy all
            ' boxes, reloadproperties, redraw. Rejected text stays in the box and is not stored
            ' until another handler copies the boxes.
            If CDbl(InnerThicknessTextBox.Text) > 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()

            Else
                MsgBox("Musi być maksymalnie 8 cent!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub Box_w1_Validated(a As Object, b As EventArgs) Handles Width1TextBox.Validated
        If IsNumeric(Width1TextBox.Text) Then
            If CDbl(Width1TextBox.Text) > 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()

            Else
                MsgBox("Musi być być powyżej 8 mm!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Box_wo_Validated(a As Object, b As EventArgs) Handles OverallWidthTextBox.Validated
        If IsNumeric(OverallWidthTextBox.Text) Then
            If CDbl(OverallWidthTextBox.Text) > 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()

            Else
                MsgBox("Musi być być powyżej 8 mm!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Box_wb_Validated(a As Object, b As EventArgs) Handles BottomWidthTextBox.Validated
        If IsNumeric(BottomWidthTextBox.Text) Then
            If CDbl(BottomWidthTextBox.Text) > 8 Then
                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()
            Else
                MsgBox("Musi być być powyżej 8 mm!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Box_H_Validated(a As Object, b As EventArgs) Handles HeightTextBox.Validated
        If IsNumeric(HeightTextBox.Text) Then
            If CDbl(HeightTextBox.Text) > 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()

            Else
                MsgBox("Musi być być powyżej 8 mm!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Box_tfb_Validated(a As Object, b As EventArgs) Handles LowerFlangeTextBox.Validated
        If IsNumeric(LowerFlangeTextBox.Text) Then
            If CDbl(LowerFlangeTextBox.Text) > 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()
            Else
                MsgBox("Musi być być powyżej 8 mm!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If

    End Sub

    Private Sub Box_tw_Validated(a As Object, b As EventArgs) Handles WebThicknessTextBox.Validated
        If IsNumeric(WebThicknessTextBox.Text) Then
            If CDbl(WebThicknessTextBox.Text) > 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()
            Else
                MsgBox("Musi być być powyżej 8 mm!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If
    End Sub

    Private Sub Box_tfu_Validated(a As Object, b As EventArgs) Handles UpperFlangeTextBox.Validated
        If IsNumeric(UpperFlangeTextBox.Text) Then
            If CDbl(UpperFlangeTextBox.Text) > 8 Then

                LoadBoxSectionToTemp(sections.sections(SectionListBox.SelectedIndex))

                sections.sections(SectionListBox.SelectedIndex).reloadproperties()
                GraphicsUpdate()
            Else
                MsgBox("Musi być być powyżej 8 mm!", MsgBoxStyle.Critical)
            End If
        Else
            MsgBox("Nieprawidłowa wartość", MsgBoxStyle.Critical)
        End If
    End Sub

    ''' <summary>
    ''' Redraws the selected section on every repaint using the Graphics supplied by the event.
    ''' </summary>
    Private Sub PictureBox1_Paint(a As Object, b As PaintEventArgs) Handles SectionPreview.Paint
        If SectionListBox.SelectedIndex <> -1 Then
            sections.sections(SectionListBox.SelectedIndex).Draw2DSection(SectionPreview, b.Graphics)
        End If
    End Sub


    Public Sub GraphicsUpdate()
        If SectionListBox.SelectedIndex <> -1 Then
            sections.sections(SectionListBox.SelectedIndex).Draw2DSection(SectionPreview, SectionPreview.CreateGraphics)
        End If
    End Sub

#End Region

    Private Sub AddSection_Click(a As Object, b As EventArgs) Handles AddSectionButton.Click
        'Add new section
        sections.sections.Add(New boxgirderSection("Przęsło " & sections.sections.Count.ToString))
        updateListBox(sections.sections.Count - 1)
        ' -1 marks a row that has no position in AppState.DeckSections.
        list_index.Add(-1)
    End Sub

    Private Sub DeleteSection_Click(a As Object, b As EventArgs) Handles DeleteSectionButton.Click

        'Delete section
        If sections.sections.Count = 1 Then
            MsgBox("Konstrukcja musi mieć przynajmniej 1 sekcję", MsgBoxStyle.Critical)
        Else
            sections.sections.RemoveAt(SectionListBox.SelectedIndex)
            ' SectionListBox still holds its old rows here, so SelectedIndex still points at the
            ' removed position; updateListBox runs only afterwards.
            list_index.Item(SectionListBox.SelectedIndex) = 0
            updateListBox(0)
        End If
    End Sub

    ''' <summary>
    ''' Clears and refills the rows from sections in order, then selects index, which raises
    ''' SelectedIndexChanged and reloads the editors; index is untyped.
    ''' </summary>
    Sub updateListBox(ByVal index)


        SectionListBox.Items.Clear()

        'Add loaded section to list
        For i As Integer = 0 To sections.sections.Count - 1
            SectionListBox.Items.Add(sections.sections(i).name)
        Next

        SectionListBox.SelectedIndex = index
    End Sub

End Class
