' Collects pile-cap settings from the user in a modal dialog and, only when OK was pressed, turns
' them into a footing on a design section. Each constructor fills unit labels and defaults, loads
' the pile-section lists, picks first choices, then blocks in ShowDialog; OK sets GetVals and
' hides the form, which ends the dialog, so the constructor resumes and calls LaunchWiz. Change
' handlers on the radios, checkboxes and shape combo show or hide the input panels that apply.
' LaunchWiz reads every box, passes them to DS.PileCapWizard and places the returned footing into
' DS.Footings.
Partial Public Class FRM_PileCapWiz
    Public GetVals As Boolean
    ''' <summary>
    ''' Shows the Pile Cap Wizard and applies the result to a design section
    ''' </summary>
    ''' <param name="DSindx"> The index of the design section to be edited</param>
    ''' <param name="OptAddAsNew"> True: the footings of the design section are replaced by the new footing, False: the footing at FTindx is updated when there is more than one footing</param>
    ''' <param name="FTindx"> index of the footing being updated</param>
    Public Sub New(ByRef DSindx As Integer, OptAddAsNew As Boolean, ByRef FTindx As Integer)
        InitializeComponent()
        ' The shared project info supplies the unit text written onto the labels.
        Dim gi As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo
        UpdateUnits(gi)
        RegularRadio.Checked = True
        ShapeCombo.SelectedIndex = 0
        ' The combos must be filled before their SelectedIndex is set to 0 below, since index 0 is
        ' out of range on an empty combo.
        UpdatePileSecs()
        HelicalPileCombo.SelectedIndex = 0
        RegularPileCombo.SelectedIndex = 0
        UseDsPileCheck.Checked = True
        ' Execution stays here until OK or Cancel hides the form; GetVals is False unless OK was
        ' clicked.
        ShowDialog()
        If GetVals Then
            ' This overload looks the section up by DSindx and then follows the same path as the
            ' one that receives the section directly.
            Dim DS As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections(DSindx)
            LaunchWiz(DS, OptAddAsNew, FTindx)
        End If
    End Sub

    Friend Sub New(ByRef DS As SummaryTableBuilder.DesignSection, OptAddAsNew As Boolean, ByRef FTindx As Integer)
        InitializeComponent()
        Dim gi As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo
        UpdateUnits(gi)
        RegularRadio.Checked = True
        ShapeCombo.SelectedIndex = 0
        UpdatePileSecs()
        HelicalPileCombo.SelectedIndex = 0
        RegularPileCombo.SelectedIndex = 0
        UseDsPileCheck.Checked = True
        ShowDialog()
        If GetVals Then
            LaunchWiz(DS, OptAddAsNew, FTindx)
        End If
    End Sub

    Friend Sub New(ByRef DS As SummaryTableBuilder.DesignSection, OptAddAsNew As Boolean, ByRef FTindx As Integer, ByRef w As Double, ByRef d As Double, ByRef Gage1 As Double, ByRef D1 As Double)
        InitializeComponent()
        Dim gi As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo
        UpdateUnits(gi)
        ' These boxes are filled after UpdateUnits, so the caller's w and d replace the defaults
        ' UpdateUnits may have put in the top-row boxes.
        TopRowStartBox.Text = CStr(w)
        TopRowEndBox.Text = CStr(d)
        CapWidthBox.Text = CStr(Gage1)
        CapDepthBox.Text = CStr(D1)
        RegularRadio.Checked = True
        ShapeCombo.SelectedIndex = 0
        UpdatePileSecs()
        HelicalPileCombo.SelectedIndex = 0
        RegularPileCombo.SelectedIndex = 0
        UseDsPileCheck.Checked = True
        ShowDialog()
        If GetVals Then
            LaunchWiz(DS, OptAddAsNew, FTindx)
        End If
    End Sub
    ''' <summary>
    ''' Updates the UI Units
    ''' </summary>
    Private Sub UpdateUnits(ByRef gi As ProjectInfoHelper.ProjectInfo2)
        ' Every unit label gets the same gi.Panel text.
        CapRightLabel.Text = gi.Panel
        CapBottomLabel.Text = gi.Panel
        CapRightUnitLabel.Text = gi.Panel
        PileDiameterLabel.Text = gi.Panel
        CapTopUnitLabel.Text = gi.Panel
        TopRowEndLabel.Text = gi.Panel
        TopRowEndUnitLabel.Text = gi.Panel
        SecondRowUnitLabel.Text = gi.Panel
        ThirdRowUnitLabel.Text = gi.Panel
        ' When UnitSystem is not 1, default values are written into the top-row, cap-top,
        ' second-row and third-row boxes; otherwise the boxes keep their designer text.
        If CountryLookup.GeneralInfo.UnitSystem <> 1 Then
            TopRowStartBox.Text = CStr(NumericConstants.GetInt(21))
            TopRowEndBox.Text = CStr(NumericConstants.GetInt(21))
            CapTopBox.Text = CStr(1)
            SecondRowBox.Text = CStr(NumericConstants.GetInt(16))
            ThirdRowBox.Text = CStr(1)
        End If
    End Sub
    ''' <summary>
    ''' Updates the Pile Sections by listing all available Pile Sections defined for the pile clusters
    ''' </summary>
    Private Sub UpdatePileSecs()
        'Update choices for pile Sections
        Dim i As Integer
        ' The helical list is skipped when HelicalAnchors is Nothing, while NonHelicalSections and
        ' StoneColumnSections are used without such a check.
        If CountryLookup.HelicalAnchors IsNot Nothing Then
            For i = 0 To CountryLookup.HelicalAnchors.Count - 1
                HelicalPileCombo.Items.Add(CountryLookup.HelicalAnchors(i).Name)
            Next
        End If
        If CountryLookup.NonHelicalSections.Count > 0 Then
            For i = 0 To CountryLookup.NonHelicalSections.Count - 1
                RegularPileCombo.Items.Add(CountryLookup.NonHelicalSections(i).Name)
            Next
        End If
        For Each SC In CountryLookup.Project3D.StoneColumnSections
            StoneColumnCombo.Items.Add(SC.Name)
        Next
    End Sub
    Private Sub RB_RegularPiles_CheckedChanged(sender As Object, e As EventArgs) Handles RegularRadio.CheckedChanged
        RegularPileCombo.Visible = RegularRadio.Checked
    End Sub
    Private Sub RB_Helical_CheckedChanged(sender As Object, e As EventArgs) Handles HelicalRadio.CheckedChanged
        HelicalPileCombo.Visible = HelicalRadio.Checked
    End Sub

    ''' <summary>
    ''' Maps a shape index to the dimension panels it needs; indices 1, 3 and 4 show the same set,
    ''' and any index outside 0 to 5 hides every panel.
    ''' </summary>
    Private Sub UpdateMyDims(ByRef ShapeIndex As Integer)
        Dim HasX, hasS1, hasH, hasV, hasS As Boolean
        Select Case ShapeIndex
            Case 0
                HasX = True
                hasV = True
            Case 1
                hasS1 = True
            Case 2
                HasX = True
                hasH = True
            Case 3
                hasS1 = True
            Case 4
                hasS1 = True
            Case 5
                hasS = True
        End Select
        TopRowPanel.Visible = HasX
        SecondRowPanel.Visible = hasS1
        BottomRowPanel.Visible = hasS
        ThirdRowPanel.Visible = hasH
        SpacingPanel.Visible = hasV
        ' ConfigPanel is also switched by UsePileSpacingCheck, so whichever handler runs last
        ' decides its visibility.
        ConfigPanel.Visible = hasS1
        UsePileSpacingCheck.Visible = HasX
    End Sub

    Private Sub CBX_Shape_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ShapeCombo.SelectedIndexChanged
        Dim i As Integer = ShapeCombo.SelectedIndex
        UpdateMyDims(i)
        ' Setting the same index again does not raise SelectedIndexChanged a second time, because
        ' the value has not changed.
        ShapeCombo.SelectedIndex = i
    End Sub

    Private Sub CHK_UseDSpile_CheckedChanged(sender As Object, e As EventArgs) Handles UseDsPileCheck.CheckedChanged
        ' The section's own pile inputs are editable only while the checkbox is cleared.
        DsPilePanel.Enabled = UseDsPileCheck.Checked = False
    End Sub

    Private Sub RB_NoPile_CheckedChanged(sender As Object, e As EventArgs) Handles NoPileRadio.CheckedChanged
        ' Choosing no pile hides the whole configuration group.
        ConfigGroup.Visible = NoPileRadio.Checked = False
    End Sub

    Private Sub BTNok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetVals = True
        ' Hiding rather than closing ends ShowDialog while keeping GetVals readable by the
        ' constructor.
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub LaunchWiz(ByRef DS As SummaryTableBuilder.DesignSection, OptAddAsNew As Boolean, ByRef FTindx As Integer)
        Dim w As Double, d As Double, h As Double, Cover As Double, tp As Double, Gage1 As Double, D1 As Double, dbar As Double
        ' Implicit conversion from the box text to Integer throws if the text is not a whole
        ' number in a format the conversion accepts; CDbl below behaves the same way for the
        ' Double boxes.
        Dim m As Integer = SpacingBox.Text, n As Integer = SpacingSecondBox.Text
        w = CDbl(TopRowStartBox.Text) : d = CDbl(TopRowEndBox.Text) : h = CDbl(ThirdRowBox.Text) : Cover = CDbl(SecondRowBox.Text) : tp = CDbl(CapLengthBox.Text) : Gage1 = CDbl(CapWidthBox.Text) : D1 = CDbl(CapDepthBox.Text) : dbar = CDbl(PileDiameterBox.Text)
        Dim indxPile1 As Integer, indxPile2 As Integer
        ' Pile kind code: 0 regular, 1 helical, 2 stone column, and -1 when none of these three
        ' radios is checked, for example with NoPileRadio.
        Dim shapex As Integer = -1
        If HelicalRadio.Checked Then shapex = 1
        If RegularRadio.Checked Then shapex = 0
        If StoneColumnRadio.Checked Then shapex = 2
        ' Both combo indices are passed whatever the pile kind, leaving PileCapWizard to choose by
        ' shapex.
        indxPile1 = HelicalPileCombo.SelectedIndex
        indxPile2 = RegularPileCombo.SelectedIndex
        Dim NumOfPiles As Integer = ConfigCombo.Text
        Dim Ft As FootingModule.Footing, CapT As Double
        Ft = DS.PileCapWizard(ShapeCombo.SelectedIndex, Cover, w, d, tp, m, n, h, NumOfPiles, Gage1, D1, UseDsPileCheck.Checked, dbar, shapex, indxPile1, indxPile2, UsePileSpacingCheck.Checked)
        ' A Nothing result leaves the design section unchanged and skips the resize.
        If Ft IsNot Nothing Then
            CapT = CDbl(CapTopBox.Text)
            ' Length is derived from the cap thickness by a fixed factor.
            Ft.Thickness = CapT : Ft.Length = CapT * NumericConstants.GetDouble(11)
            If Ft.Name = "" Then Ft.Name = "PCF_1"
            ' The list is replaced both when OptAddAsNew is set and when there are zero or one
            ' footings; only with two or more footings and OptAddAsNew False is Ft.Copy called
            ' with the footing at FTindx, which must then be a valid index.
            If OptAddAsNew Then
                DS.Footings.Clear() : DS.Footings.Add(Ft)
            ElseIf DS.Footings.Count <= 1 Then
                DS.Footings.Clear() : DS.Footings.Add(Ft)
            Else
                Ft.Copy(DS.Footings(FTindx), True, False)
            End If
            ' Runs after every placement so the section is resized for the footing now in place.
            DS.ResizeForPileCaps()
        End If
    End Sub

    Private Sub CHK_UsePileSpacing_CheckedChanged(sender As Object, e As EventArgs) Handles UsePileSpacingCheck.CheckedChanged
        ConfigPanel.Visible = UsePileSpacingCheck.Checked
    End Sub

    Private Sub RB_STONEC_CheckedChanged(sender As Object, e As EventArgs) Handles StoneColumnRadio.CheckedChanged
        StoneColumnCombo.Visible = StoneColumnRadio.Checked
    End Sub
End Class
