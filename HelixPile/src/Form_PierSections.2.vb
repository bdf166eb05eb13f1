Partial Public Class Form_PierSections
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Working copy of the sections that this form edits. Every handler indexes it with
    ''' SectionList.SelectedIndex, so its order has to match the entries of the list box.
    ''' </summary>
    Public PierSectionstemp As New PierSectionlist
    ''' <summary>
    ''' While False, a change of SectionTypeBox only switches the tab page and keeps the section
    ''' object as it is; the constructor sets it True once the combo boxes are filled.
    ''' </summary>
    Public UserChanges As Boolean = False

    Public Sub New()

        InitializeComponent()
        ' A fixed one-pixel tab strip hides the headers, so pages change only through
        ' SectionTypeBox.
        Me.SectionTabControl.ItemSize = New Size(0, 1)
        Me.SectionTabControl.SizeMode = TabSizeMode.Fixed
        ' Agregar cualquier inicialización después de la llamada a InitializeComponent().
        Dim a1 As Integer
        ConcreteChoiceBox.Items.Clear()
        ConcreteComboBox.Items.Clear()
        a1 = 0
        ' Both concrete boxes receive the names in list order, so a selected index equals a
        ' position in AppState.ConcreteMaterials.concretes; the steel loop below does the same for
        ' the steel boxes.
        Do While a1 <= AppState.ConcreteMaterials.concretes.Count() - 1
            ConcreteChoiceBox.Items.Add(AppState.ConcreteMaterials.concretes.Item(a1).Name)
            ConcreteComboBox.Items.Add(AppState.ConcreteMaterials.concretes.Item(a1).Name)
            a1 = a1 + 1
        Loop

        a1 = 0
        SteelChoiceBox.Items.Clear()
        ProfileBox.Items.Clear()
        Do While a1 <= AppState.SteelMaterials.steels.Count() - 1
            SteelChoiceBox.Items.Add(AppState.SteelMaterials.steels.Item(a1).Name)
            ProfileBox.Items.Add(AppState.SteelMaterials.steels.Item(a1).Name)
            a1 = a1 + 1
        Loop
        ' Raises SelectedIndexChanged, which loads the first section into the editors.
        SectionList.SelectedIndex = 0
        UserChanges = True
    End Sub


    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles SectionPreview.Paint
        If SectionList.SelectedIndex <> -1 Then PierSectionstemp.Sections(SectionList.SelectedIndex).Draw(SectionPreview, e.Graphics)
    End Sub

    Private Sub ListBox1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SectionList.SelectedIndexChanged
        SectionDetailsBox.Text = PierSectionstemp.Sections(SectionList.SelectedIndex).Description

        If PierSectionstemp.Sections(SectionList.SelectedIndex).Type = "circular" Then
            ' The flag is lowered around this programmatic selection so that the type handler only
            ' turns the tab and does not rebuild the section being loaded.
            UserChanges = False
            SectionTypeBox.SelectedIndex = 0
            UserChanges = True
            loadCircularSection(PierSectionstemp.Sections(SectionList.SelectedIndex))
        ElseIf PierSectionstemp.Sections(SectionList.SelectedIndex).Type = "huecorectangular" Then
            UserChanges = False
            SectionTypeBox.SelectedIndex = 2
            UserChanges = True
            loadRectangularHollowSection(PierSectionstemp.Sections(SectionList.SelectedIndex))
        End If


        PierSectionstemp.Sections(SectionList.SelectedIndex).Draw(SectionPreview, SectionPreview.CreateGraphics)
    End Sub

    Private Sub CMB_ectiontype_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SectionTypeBox.SelectedIndexChanged
        SectionTabControl.SelectTab(SectionTypeBox.SelectedIndex)
        If UserChanges = True Then
            ChangeOfSectionType()
            GraphicsUpdate()
        End If
    End Sub

End Class
