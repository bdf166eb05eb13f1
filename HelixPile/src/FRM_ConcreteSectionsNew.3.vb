Partial Public Class FRM_ConcreteSectionsNew
    Inherits Form


    ''' <summary>
    ''' Every constructor calls this straight after InitializeComponent, so the localizer always
    ''' works on controls that already exist.
    ''' </summary>
    Private Sub InitFormLocale()
        FormLocalizer.InitFormLocale(Me)
    End Sub
    ''' <summary>
    ''' The constructor loads, shows and saves in one call: nW 0 edits SectionModule.PrimarySections
    ''' and nW 1 edits CountryLookup.NonHelicalSections. The form works on fresh ConcreteSection
    ''' objects filled by CopySections, blocks in ShowDialog, and writes back only when GetVals is
    ''' True afterwards. The caller's selected_Section_index is used as the start selection and is
    ''' overwritten with the final one.
    ''' </summary>
    Public Sub New(ByRef nW As Integer, ByRef selected_Section_index As Integer)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()


        ' Add any initialization after the InitializeComponent() call.
        ShearDesign.DesignState = New ShearDesign.ShearCalculator
        ' The shared DesignState is replaced with a new calculator here, so the BarCountBottom
        ' test inside the primary-section loop reads this value.
        ShearDesign.DesignState.BarCountBottom = 1


        ' Material lists, yield strengths and shape lists are loaded before UpdateMyWaleForm runs,
        ' because that method sets SelectedIndex on these combos and needs their items to exist.
        UpdateMaterials1()

        UpdateYieldStrengths(CountryLookup.GeneralInfo())


        UpdateShapeLists()

        Me._elementKey = Nothing


        ReinforcementComboBox.SelectedIndex = 0


        Me._formType = nW
        Select Case nW
            Case 0
                GoTo 1
            Case 1
                GoTo 2
            Case Else
                GoTo 3
        End Select
1:
        Dim count As Integer
        ' GetUpperBound returns the last index, not the count. For example, three primary sections
        ' give count = 2 and three slots in _sections, numbered 0 to 2.
        count = SectionModule.PrimarySections.GetUpperBound(0)
        ReDim Me._sections(count)
        For i = 0 To count
            Me._sections(i) = New SectionModule.ConcreteSection(0)


            SectionModule.CopySections(SectionModule.PrimarySections(i), Me._sections(i))
            If ShearDesign.DesignState.BarCountBottom = 0 Then Me._sections(i).UseUserRebars = False
        Next
        ' _sectionIndex is later passed to the ConcreteSection constructor for any primary slot
        ' that has to be created during write-back.
        Me._sectionIndex = 0
        For i = 0 To count
            SectionList.Items.Add(SectionModule.PrimarySections(i).Name)
        Next

        LeftPanel.Visible = True
        GoTo 3

2:
        'Count=nonhelical..
        count = CountryLookup.NonHelicalSections().Count - 1
        ReDim Me._sections(count)
        For i = 0 To count
            Me._sections(i) = New SectionModule.ConcreteSection(1)

            ' Each non-helical entry exposes its concrete section through a property read by name
            ' with CallByName. The result is cast to ConcreteSection and copied into the form's
            ' own object.
            SectionModule.CopySections(CType(CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 59865), CallType.Get), SectionModule.ConcreteSection), Me._sections(i))

        Next
        Me._sectionIndex = 1

        For i = 0 To count
            SectionList.Items.Add(CallByName(CountryLookup.NonHelicalSections(i), TextDecoder.Decode("", 59865), CallType.Get).Name)
        Next
        LeftPanel.Visible = False
3:

        ' One SectionState is built per section, so the two arrays share indices. In this
        ' constructor every section gets position 0, unlike the other constructors, which treat
        ' the ends differently.
        ReDim Me._rebarGroups(Me._sections.GetUpperBound(0))
        For i = 0 To Me._sections.GetUpperBound(0)
            Me._rebarGroups(i) = New SectionAnalysis.SectionState
            Dim sectionPosition = 0

            Me._rebarGroups(i).SetFromConcreteSection(Me._sections(i), BinaryResources.GetDouble(8), True, False, True, sectionPosition, Me._isLoaded, 1, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        Next


        ' selected_Section_index must be a valid index into _sections. The controls are filled
        ' from that section before the list selection is set.
        UpdateMyWaleForm(Me._sections(selected_Section_index))
        UpdateMyUnits(CountryLookup.GeneralInfo())

        SectionList.SelectedIndex = selected_Section_index

        HeaderPanel.Visible = True
        RightPanel.Visible = True



        ' ShowDialog blocks until the form closes, so everything below acts on the user's finished
        ' edits.
        ShowDialog()

        If Me.GetVals = True Then

            ' GetForm writes the control values into the selected section. Math.Max turns a -1
            ' (nothing selected) into index 0.
            Me.GetForm(Me._sections(Math.Max(SectionList.SelectedIndex, 0)))

            Select Case nW
                Case 0
                    GoTo 4
                Case 1

                    GoTo 5

                Case Else
                    GoTo 6
            End Select

4:

            ' ReDim Preserve resizes PrimarySections to match _sections and keeps the existing
            ' entries. For example, if the user added a fourth section, count is 3 and slot 3
            ' starts as Nothing, so it is created before CopySections fills it.
            count = Me._sections.GetUpperBound(0)
            ReDim Preserve SectionModule.PrimarySections(count)
            For i = 0 To count
                If SectionModule.PrimarySections(i) Is Nothing Then SectionModule.PrimarySections(i) = New SectionModule.ConcreteSection(Me._sectionIndex)
                SectionModule.CopySections(Me._sections(i), SectionModule.PrimarySections(i))
            Next

            GoTo 6
5:

            count = Me._sections.GetUpperBound(0)
            ' The non-helical list is emptied and rebuilt from scratch, so its order and length
            ' follow _sections exactly.
            CountryLookup.NonHelicalSections().Clear()

            For i = 0 To count


                ' Before each section is converted, it receives the project materials, its first
                ' bottom rebar takes the bar and Position2 of the first top rebar, it is reset
                ' against the casing, and its stirrup legs are checked.
                Me._sections(i).SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)

                Me._sections(i).RSbot(0).Bar = Me._sections(i).RStop(0).Bar
                Me._sections(i).RSbot(0).Position2 = Me._sections(i).RStop(0).Position2
                Me._sections(i).ResetBasedOnExternalCasing(True)
                Check_Number_of_stirrup_legs(Me._sections(i))

                CountryLookup.NonHelicalSections().Add(SteelBeamHelpers.addConcreteSectiontoNonhelical(Me._sections(i)))
            Next
6:
            ' The final list selection goes back to the caller through ByRef; it can be -1 if the
            ' list has no selection.
            selected_Section_index = Me.SectionList.SelectedIndex
        End If

    End Sub
    ''' <summary>
    ''' This constructor edits a caller-supplied array, SEC, instead of a global list. The name and
    ''' details fields are locked. myTYPE 0 also sets _isLoaded, which is passed into every
    ''' SectionState. After OK, SEC is resized and overwritten, and ValuesHaveChanged is set.
    ''' </summary>
    Public Sub New(ByRef myTYPE As Integer, ByRef selected_Section_index As Integer, ByRef SEC() As Object, ByRef AllowAddDeleteB As Boolean, ByRef ValuesHaveChanged As Boolean)


        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()

        UpdateMaterials1()
        UpdateYieldStrengths(CountryLookup.GeneralInfo())

        UpdateShapeLists()

        Me._elementKey = Nothing

        ReinforcementComboBox.SelectedIndex = 0
        DetailsGroupBox.Enabled = False
        NameTextBox.Enabled = False
        Me._formType = myTYPE
        Select Case myTYPE
            Case 0
                Me._isLoaded = True
                Me._sectionIndex = 0
                LeftPanel.Visible = True
            Case 1
                Me._sectionIndex = 1
                LeftPanel.Visible = False
        End Select
        ' SEC holds Object elements, so CopySections and .Name on them are resolved late-bound at
        ' run time.
        Dim count = SEC.GetUpperBound(0)

        ReDim Me._sections(count)

        For i = 0 To count
            ' Each working copy is constructed with ConcreteSection(0) whatever myTYPE is; only
            ' slots created after the dialog use _sectionIndex.
            Me._sections(i) = New SectionModule.ConcreteSection(0)
            SectionModule.CopySections(SEC(i), Me._sections(i))
        Next
        For i = 0 To count
            SectionList.Items.Add(SEC(i).Name)
        Next

        ReDim Me._rebarGroups(Me._sections.GetUpperBound(0))
        For i = 0 To Me._sections.GetUpperBound(0)
            Me._rebarGroups(i) = New SectionAnalysis.SectionState
            Dim sectionPosition = 0
            ' The first and last sections get the position value from resource 3, and inner ones
            ' get 1. With four sections, indices 0 and 3 use the resource value and 1 and 2 use 1.
            ' A single section is both first and last.
            If i = 0 Or i = Me._sections.GetUpperBound(0) Then


                sectionPosition = BinaryResources.GetInt(3)


            Else

                sectionPosition = 1

            End If
            ' This constructor does not reset ShearDesign.DesignState, so BarCountBottom is
            ' whatever the shared calculator holds at this point.
            Me._rebarGroups(i).SetFromConcreteSection(Me._sections(i), BinaryResources.GetDouble(8), True, False, True, sectionPosition, Me._isLoaded, ShearDesign.DesignState.BarCountBottom, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        Next

        ' When add and delete are not allowed, the section count and the section type are both
        ' kept fixed.
        If AllowAddDeleteB = False Then
            DeleteButton.Visible = False
            NewButton.Visible = False
            TypeDropDown.Enabled = False
        End If

        UpdateMyWaleForm(Me._sections(selected_Section_index))
        HeaderPanel.Visible = True
        RightPanel.Visible = True
        UpdateMyUnits(CountryLookup.GeneralInfo())

        SectionList.SelectedIndex = selected_Section_index
        ShowDialog()

        If Me.GetVals = True Then


            Me.GetForm(Me._sections(Math.Max(SectionList.SelectedIndex, 0)))


            count = Me._sections.GetUpperBound(0)

            ' SEC is ByRef, so the caller's variable receives the resized array. Growing leaves
            ' new slots as Nothing until the loop fills them.
            ReDim Preserve SEC(count)
            For i = 0 To count
                If SEC(i) Is Nothing Then SEC(i) = New SectionModule.ConcreteSection(Me._sectionIndex)
                SectionModule.CopySections(Me._sections(i), SEC(i))

            Next

            ' The flag is only ever set to True here; the caller's value is left unchanged when
            ' GetVals is False.
            ValuesHaveChanged = True

        End If

    End Sub
    ''' <summary>
    ''' This constructor edits one user section: count is 0, so each array has one slot and each
    ''' loop runs once. After OK, the edited copy is written back into USERSECT.
    ''' </summary>
    Friend Sub New(ByRef nWaleIndicator As Integer, ByRef USERSECT As SectionModule.ConcreteSection, ByRef ValuesHaveChanged As Boolean)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        UpdateMaterials1()
        UpdateYieldStrengths(CountryLookup.GeneralInfo())

        UpdateShapeLists()

        Me._elementKey = Nothing

        ReinforcementComboBox.SelectedIndex = 0
        DetailsGroupBox.Enabled = True
        NameTextBox.Enabled = True
        Me._formType = nWaleIndicator
        Select Case nWaleIndicator
            Case 0
                Me._isLoaded = True
                Me._sectionIndex = 0
                LeftPanel.Visible = True
            Case 1
                Me._sectionIndex = 1
                LeftPanel.Visible = False
        End Select
        Dim count = 0

        ReDim Me._sections(count)

        For i = 0 To count
            Me._sections(i) = New SectionModule.ConcreteSection(0)
            SectionModule.CopySections(USERSECT, Me._sections(i))
        Next
        If USERSECT.Name = "" Then USERSECT.Name = "User Section"
        For i = 0 To count
            SectionList.Items.Add(USERSECT.Name)
        Next

        ReDim Me._rebarGroups(Me._sections.GetUpperBound(0))
        For i = 0 To Me._sections.GetUpperBound(0)
            Me._rebarGroups(i) = New SectionAnalysis.SectionState
            Dim sectionPosition = 0
            If i = 0 Or i = Me._sections.GetUpperBound(0) Then


                sectionPosition = BinaryResources.GetInt(3)


            Else

                sectionPosition = 1

            End If
            Me._rebarGroups(i).SetFromConcreteSection(Me._sections(i), BinaryResources.GetDouble(8), True, False, True, sectionPosition, Me._isLoaded, ShearDesign.DesignState.BarCountBottom, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
        Next

        ' False converts to 0, so this comparison is always True and both buttons are always
        ' hidden in this mode.
        If False = 0 Then

            DeleteButton.Visible = False
            NewButton.Visible = False

        End If

        NameTextBox.Enabled = True

        UpdateMyWaleForm(Me._sections(0))
        HeaderPanel.Visible = True
        RightPanel.Visible = True
        UpdateMyUnits(CountryLookup.GeneralInfo())

        SectionList.SelectedIndex = 0
        ShowDialog()

        If Me.GetVals = True Then


            Me.GetForm(Me._sections(Math.Max(SectionList.SelectedIndex, 0)))


            count = Me._sections.GetUpperBound(0)

            For i = 0 To count
                ' USERSECT is ByRef, so a new object created here replaces the caller's Nothing.
                If USERSECT Is Nothing Then USERSECT = New SectionModule.ConcreteSection(Me._sectionIndex)
                SectionModule.CopySections(Me._sections(i), USERSECT)

            Next

            ValuesHaveChanged = True

        End If

    End Sub
    ''' <summary>
    ''' The unit-system branches set the strings first, but the GeneralInfo values below replace
    ''' forcestr, lengthstr, largelengthstr and momentstr2. Only momentstr keeps its branch value,
    ''' and it reaches BfUnitLabel alone.
    ''' </summary>
    Private Sub UpdateMyUnits(info As ProjectInfoHelper.ProjectInfo2)
        Dim forcestr As String
        Dim momentstr As String
        Dim lengthstr As String
        Dim largelengthstr As String
        Dim momentstr2 As String

        If info.UnitSystem = 1 Then

            forcestr = "N"
            momentstr = "N.m"
            lengthstr = "mm"
            largelengthstr = "m"

        End If


        If info.UnitSystem = BinaryResources.GetInt(3) Then

            forcestr = "lb"
            momentstr = "lb-in"
            lengthstr = "in"
            largelengthstr = "ft"

            momentstr2 = TextDecoder.Decode("", 60008)

        End If

        forcestr = CountryLookup.GeneralInfo().Finish
        momentstr2 = CountryLookup.GeneralInfo().Finish
        lengthstr = CountryLookup.GeneralInfo().Finish & TextDecoder.Decode("", 60757)

        largelengthstr = CountryLookup.GeneralInfo().Solvent
        CountryLookup.GeneralInfo()


        Me.WeightUnitLabel.Text = lengthstr
        Me.GroutDiameterUnitLabel.Text = CountryLookup.GeneralInfo().Finish
        Me.SteelSectionUnitLabel.Text = CountryLookup.GeneralInfo().Finish
        Me.DLabel.Text = forcestr
        Me.RLabel.Text = forcestr
        Me.BfLabel.Text = forcestr
        Me.TfUnitLabel.Text = forcestr
        Me.FirstInputLabel.Text = momentstr2
        Me.ThirdInputLabel.Text = momentstr2
        Me.WeightLabel.Text = forcestr
        Me.FirstValueLabel.Text = forcestr
        Me.StirrupUnitLabel.Text = forcestr
        Me.UnitLabel.Text = forcestr
        Me.PrestressDxLabel.Text = forcestr
        Me.PrestressNxLabel.Text = forcestr
        Me.BeffLabel.Text = momentstr2
        Me.BfUnitLabel.Text = momentstr
        Me.RebarMatLabel.Text = largelengthstr
        Me.NameLabel.Text = largelengthstr

    End Sub


    Private Sub UpdateYieldStrengths(ByRef info As ProjectInfoHelper.ProjectInfo2)
        ' The two strength combos are refilled only for the unit system that matches resource 3;
        ' for any other system they keep their designer items.
        If info.UnitSystem = BinaryResources.GetInt(3) Then
            RebarCountComboBox.Items.Clear()
            RebarCountComboBox.Items.Add(BinaryResources.GetInt(42))
            RebarCountComboBox.Items.Add(BinaryResources.GetInt(71))
            RebarCountComboBox.Items.Add(BinaryResources.GetInt(76))
            RebarCountComboBox.Items.Add(BinaryResources.GetInt(80))
            RebarCountComboBox.Items.Add(BinaryResources.GetInt(37))
            RebarCountComboBox.Items.Add(BinaryResources.GetInt(260))
            RebarCountComboBox.Items.Add(BinaryResources.GetInt(54))

            RebarSizeComboBox.Items.Clear()
            RebarSizeComboBox.Items.Add(BinaryResources.GetInt(1530))
            RebarSizeComboBox.Items.Add(BinaryResources.GetInt(65))
            RebarSizeComboBox.Items.Add(BinaryResources.GetInt(861))
        End If
    End Sub

    Private Sub UpdateMaterials1()
        ' Each material list loads inside its own Try, so a failure in one list leaves that combo
        ' as it is and does not stop the others.
        Try
            MaterialRoutines.UpdateMaterialList(Me.ConcMatComboBox, CountryLookup.Project3D.Concrete)
        Catch ex As Exception

        End Try
        Try
            MaterialRoutines.UpdateMaterialList(Me.RebarMatComboBox, CountryLookup.Project3D.RebarSteel)
        Catch ex As Exception

        End Try
        Try
            MaterialRoutines.UpdateMaterialList(Me.TimberMatComboBox, CountryLookup.Project3D.StructuralMaterials)
        Catch ex As Exception

        End Try
        Try


            ' GFRP names are appended without clearing the combo first; each constructor calls
            ' this once.
            For Each m1 In CountryLookup.Project3D.GFRP_Materials
                Me.GfrpComboBox.Items.Add(m1.Name)
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub UpdateShapeLists()
        ' The size standard comes from the first design section, so DesignSections needs at least
        ' one entry.
        Dim S1 = CountryLookup.DesignSections(0).SizeStandard
        SlabDesign.UploadARebarCBX(Me.RightBottomComboBox, CountryLookup.Rebars(), S1)
        SlabDesign.UploadARebarCBX(Me.RightTopComboBox, CountryLookup.Rebars(), S1)
        SlabDesign.UploadARebarCBX(Me.ValidatedComboBox, CountryLookup.Rebars(), S1)
        Me.MaterialTypeComboBox.Items.Clear()
        For Each ps1 In CountryLookup.Project3D.RebarUnitEntries
            Me.MaterialTypeComboBox.Items.Add(ps1.Section.Name)
        Next
        Me.StirrupLegsComboBox.Items.Clear()
        Me.StirrupLegsComboBox.Items.Add(BinaryResources.GetInt(3))
        Me.StirrupLegsComboBox.Items.Add(BinaryResources.GetInt(2))
        Me.StirrupLegsComboBox.Items.Add(BinaryResources.GetInt(15))
    End Sub

    ''' <summary>
    ''' This method copies one section into every control. Because the indices it assigns must exist
    ''' in the combos, the material and shape lists have to be loaded first.
    ''' </summary>
    Private Sub UpdateMyWaleForm(section As SectionModule.ConcreteSection)
        Dim cScale As Double

        ChangeTabs(section)

        Me.MaterialTypeComboBox.BeginUpdate()

        Me.MaterialTypeComboBox.SelectedIndex = section.Prestress.PrestressBarIndex

        Me.MaterialTypeComboBox.EndUpdate()
        Me.SectionSubTypeComboBox.SelectedIndex = section.Prestress.PrestressType
        ' A section whose Type equals resource value 20 reads SteelBeams(0) here, so it needs at
        ' least one steel beam. Resource value 21 uses the timber fields. Both of these types
        ' disable the shape group.
        If section.Type = BinaryResources.GetInt(20) Then
            Me.GroutDiameterTextBox.Text = section.Height
            Me.GroutGroup.Visible = section.SteelSecHasConc
            Me.ShapeGroupBox.Enabled = False

            Me.RotationValueTextBox.Text = section.SteelBeams(0).SteelSection.DES

        ElseIf section.Type = BinaryResources.GetInt(21) Then

            Me.TimberDimensionTextBox.Text = section.Height
            Me.TimberMatComboBox.SelectedIndex = section.TimberMatIndex
            Me.ShapeGroupBox.Enabled = False
        Else
            Me.ShapeGroupBox.Enabled = True
        End If
        Me.NameTextBox.Text = section.Name
        UpdateSectionImageOptions(section)
        Me.ConcMatComboBox.SelectedIndex = section.ConcMatIndex
        Me.RebarMatComboBox.SelectedIndex = section.RebarMatIndex

        Me.BfTextBox.Text = section.FlangeWidth
        ' For Type 0, both width boxes show FlangeWidth; all other types show WebThickness in the
        ' web box.
        If section.Type = 0 Then
            Me.BwTextBox.Text = section.FlangeWidth
        Else
            Me.BwTextBox.Text = section.WebThickness
        End If


        Me.TfTextBox.Text = section.FlangeThickness
        Me.DTextBox.Text = section.Height
        Me.GroutDiameterTextBox.Text = section.Height
        Me.ResultTextBox.Text = section.Area
        Me.RTextBox.Text = section.Height


        Me.TypeDropDown.Tag = section.Type

        ' Theta is scaled by the ratio of resource doubles 10 and 90. The caption then shows
        ' resource double 9 divided by the tangent, rounded to resource-int-2 decimals. A Theta of
        ' 0 gives Tan = 0, and Double division then yields infinity or NaN instead of an
        ' exception.
        cScale = section.Theta * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
        Me.LeftCaptionLabel.Text = "tan(theta)=" & Math.Round(BinaryResources.GetDouble(9) / Math.Tan(cScale), BinaryResources.GetInt(2))
        ' Each rebar read has its own Try, so a section with empty RSbot or RStop lists leaves
        ' those boxes unchanged instead of aborting the fill.
        Try
            Me.NrbotBox.Text = section.RSbot(0).Position2
            Me.RightTopTextBox.Text = section.RStop(0).Position2
        Catch ex As Exception

        End Try
        Try
            If section.RStop(0).Bar.Name <> "" Then
                Me.RightTopComboBox.Text = section.RStop(0).Bar.Name
            Else
                Me.RightTopComboBox.Text = "-"
            End If

        Catch ex As Exception

        End Try
        Try
            If section.RSbot(0).Bar.Name <> "" Then
                Me.RightBottomComboBox.Text = section.RSbot(0).Bar.Name
            Else
                Me.RightBottomComboBox.Text = "-"
            End If

        Catch ex As Exception

        End Try
        Try

            ' Here the shear bar name is compared with "-" rather than an empty string; either
            ' way, "-" is shown when there is no named bar.
            If section.ShearRebar.Name <> "-" Then
                Me.ValidatedComboBox.Text = section.ShearRebar.Name
            Else
                Me.ValidatedComboBox.Text = "-"
            End If

        Catch ex As Exception

        End Try

        Me.SecondValueBox.Text = section.ShearSpacingVertical
        Me.FirstValueBox.Text = section.ShearSpacingHorizontal
        Me.ThetaBox.Text = section.Theta
        Me.ThirdValueBox.Text = section.Alpha
        Me.DinTextBox.Text = section.Dinside


        Try
            ' The strength shown comes from the project material table at the section's index; an
            ' index outside the table is caught and the text stays as it was.
            Me.RebarCountComboBox.Text = CountryLookup.Concrete(section.ConcMatIndex).Fc
        Catch ex As Exception

        End Try
        Try
            Me.RebarSizeComboBox.Text = CountryLookup.RebarSteel(section.RebarMatIndex).Fb
        Catch ex As Exception

        End Try
        Me.ConcMatComboBox.SelectedIndex = section.ConcMatIndex
        Me.RebarMatComboBox.SelectedIndex = section.RebarMatIndex
        Me.TimberMatComboBox.SelectedIndex = section.TimberMatIndex

        Me.CustomReinforcementCheck.Checked = section.UseUserRebars

        ' The sections tab appears only for user rebars with a prestress type other than 1. The
        ' Contains checks stop the page from being added twice or removed when it is absent.
        If section.UseUserRebars = True And section.Prestress.PrestressType <> 1 Then
            If SecondaryTabs.TabPages.Contains(SectionsTabPage) = False Then SecondaryTabs.TabPages.Add(SectionsTabPage)
        Else
            If SecondaryTabs.TabPages.Contains(SectionsTabPage) = True Then SecondaryTabs.TabPages.Remove(SectionsTabPage)
        End If

        ShowOrHideShearBarNumbers(section)

        UpdateUserGrid(section, Me.UserSectionsGrid)
        UpdateSteelSectionGrid(section, Me.SteelBeamsGrid)


        Me.HasSteelSectionsCheckBox.Checked = section.HasSteelBeams
        Me.SteelSecHasConcCheckBox.Checked = section.SteelSecHasConc

        Me.GroutDiameterTextBox.Text = section.Height

        Try
            Me.RotationTextBox.Text = section.SteelBeams(0).SteelSection.Rotation
        Catch ex As Exception

            ' A section with no steel beams falls back to a rotation of 0.
            Me.RotationTextBox.Text = 0
        End Try

        Me.UseGfrpCheckBox.Checked = section.UseGFRP
        ' GFRPmatIndex must fall within the names loaded by UpdateMaterials1.
        Me.GfrpComboBox.SelectedIndex = section.GFRPmatIndex
        Me.GfrpPanel.Visible = section.UseGFRP


        Me.PrestressLayoutComboBox.SelectedIndex = section.Prestress.PrestressBarLayout
        Me.PrestressBTextBox.Text = section.Prestress.f
        Me.PrestressDxTextBox.Text = section.Prestress.e
        Me.PrestressNxTextBox.Text = section.Prestress.PrestressSet_NbarsX
        Me.PrestressNbarsYBox.Text = section.Prestress.PrestressSet_NbarsY
        Me.TendonTiTextBox.Text = section.Prestress.InitialStress
        Me.TendonTfTextBox.Text = section.Prestress.FinalStress
        Me.TdBox.Text = section.Prestress.DesignStress
        Me.HBox.Text = section.Prestress.Height
        Me.CeBox.Text = section.Prestress.ConcreteEfficiency
        Me.JackAtStressLimitCheck.Checked = section.Prestress.jackAtStressLimit
        Me.JackMaxPTextBox.Text = section.Prestress.jackPercentage

        UpdatePrestressUserGrid(section, Me.PrestressBarsGrid)

        Me.ClearComboBox.SelectedIndex = section.ClearanceType
        ' The clearance values are filled after ClearComboBox has its index, so they follow the
        ' section's clearance type.
        UpdateClearanceValues(section)

    End Sub

End Class
