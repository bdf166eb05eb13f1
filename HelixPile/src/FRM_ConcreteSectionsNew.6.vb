Partial Public Class FRM_ConcreteSectionsNew
    Inherits Form


    ''' <summary>
    ''' Stores the shear rebar picked in ValidatedComboBox on the selected section, looking the bar
    ''' up by its displayed text among the country's rebars. SetAndUpdateCvaluesAndTextBoxes then
    ''' refreshes the cover values and text boxes from the section.
    ''' </summary>
    Private Sub CBX_Rv_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ValidatedComboBox.SelectedIndexChanged
        Dim i = SectionList.SelectedIndex
        Dim j = ValidatedComboBox.SelectedIndex
        Dim m = CStr(ValidatedComboBox.SelectedItem)
        If j >= 0 Then

            ' The combo's item text is the key that RebarFrom matches against
            ' CountryLookup.Rebars(). The list order does not matter, but the displayed name does.
            Me._sections(i).ShearRebar = SlabDesign.RebarFrom(CountryLookup.Rebars(), m)
            ' Rounds the bar area to 8 decimals, so an area of 0.000314159265 is kept as
            ' 0.00031416.
            Me._sections(i).ShearRebar.SteelArea = Math.Round(Me._sections(i).ShearRebar.SteelArea, 8)

        End If
        SetAndUpdateCvaluesAndTextBoxes(Me._sections(i))

    End Sub


    ''' <summary>
    ''' Opens the flange-width estimate dialog, seeded with the current width (0 when the box is
    ''' empty). Whatever value bf holds after the dialog is constructed goes into the text box and
    ''' the selected section, and the detailed section is then rebuilt.
    ''' </summary>
    Private Sub BTN_EST_Beff_Click(sender As System.Object, e As System.EventArgs) Handles BeffButton.Click
        Dim i = SectionList.SelectedIndex
        Dim bf As Double
        If BfTextBox.Text = "" Or BfTextBox.Text = "" Then
            bf = 0.0
        Else
            bf = CDbl(BfTextBox.Text)
        End If
        Dim FLAG = 0
        ' FLAG is passed as 0 together with the section index and the current width.
        Dim nf As New FRM_Estimate_Beff(FLAG, i, bf)
        BfTextBox.Text = bf
        Me._sections(i).FlangeWidth = bf
        ResetDetailedSection(i)

    End Sub

    ''' <summary>
    ''' Opens the clearance calculation dialog with both combo indices, the current clear cover (0
    ''' when empty) and the section index. Afterwards it copies em into all three cover boxes and
    ''' puts both combos back at j and k.
    ''' </summary>
    Private Sub BTN_EST_Clearance_Click(sender As System.Object, e As System.EventArgs) Handles ClearanceButton.Click
        Dim i = SectionList.SelectedIndex
        Dim j = RightTopComboBox.SelectedIndex
        Dim k = ValidatedComboBox.SelectedIndex
        Dim em As Double
        If CclearStopBox.Text = "" Or CclearStopBox.Text = "" Then
            em = 0.0
        Else
            em = CDbl(CclearStopBox.Text)
        End If

        Dim nf As New FRM_ClearenceCalculations(j, k, em, i)
        CclearStopBox.Text = em
        CvalueStopBox.Text = em
        CvalueBottomBox.Text = em
        RightTopComboBox.SelectedIndex = j
        ValidatedComboBox.SelectedIndex = k
    End Sub

    ''' <summary>
    ''' With custom reinforcement on, the sections group and shape panel are shown and the left and
    ''' content panels are disabled. With it off, the reverse applies, so the two kinds of input
    ''' cannot be edited together.
    ''' </summary>
    Private Sub CHK_UseCustomReinforcement_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles CustomReinforcementCheck.CheckedChanged
        SectionsGroupBox.Visible = CustomReinforcementCheck.Checked
        If CustomReinforcementCheck.Checked Then
            LeftPanel.Enabled = False
            ContentPanel.Enabled = False
        Else
            LeftPanel.Enabled = True
            ContentPanel.Enabled = True
        End If
        ShapePanel.Visible = CustomReinforcementCheck.Checked
    End Sub

    ''' <summary>
    ''' Rebuilds the user-bar grid from scratch. Rows are numbered from 1, and the second column
    ''' reads count, "x", bar name, so a layer of 4 bars shows as 4x followed by the name. A Nothing
    ''' UserRebars list leaves the grid empty.
    ''' </summary>
    Private Sub UpdateUserGrid(ByRef section As SectionModule.ConcreteSection, ByRef grid As System.Windows.Forms.DataGridView)

        grid.Rows.Clear()
        If section.UserRebars IsNot Nothing Then
            For z = 0 To (section.UserRebars.Count - 1)
                grid.Rows.Add()
                ' grid(column, row) indexing; row z matches the z-th list item because the grid
                ' was cleared first.
                grid(0, z).Value = "" & CStr(z + 1)
                grid(1, z).Value = section.UserRebars(z).nBars & "x" & section.UserRebars(z).Bar.Name
            Next
        End If

    End Sub
    ''' <summary>
    ''' Same layout as the user grid: one numbered row per steel beam, with its section description
    ''' in the second column. Unlike the user grid, SteelBeams is not checked for Nothing.
    ''' </summary>
    Private Sub UpdateSteelSectionGrid(ByRef section As SectionModule.ConcreteSection, ByRef grid As System.Windows.Forms.DataGridView)

        grid.Rows.Clear()
        If section.SteelBeams.Count <> 0 Then
            For z = 0 To (section.SteelBeams.Count - 1)
                grid.Rows.Add()
                grid(0, z).Value = "" & CStr(z + 1)
                grid(1, z).Value = "" & section.SteelBeams(z).SteelSection.DES
            Next
        End If

    End Sub

    ''' <summary>
    ''' One numbered row per prestress layer, shown as bar count x bar name, so the row index equals
    ''' the layer index in Prestress.Layers.
    ''' </summary>
    Private Sub UpdatePrestressUserGrid(ByRef section As SectionModule.ConcreteSection, ByRef grid As System.Windows.Forms.DataGridView)

        grid.Rows.Clear()
        If section.Prestress.Layers.Count <> 0 Then
            For z = 0 To (section.Prestress.Layers.Count - 1)
                grid.Rows.Add()
                grid(0, z).Value = "" & CStr(z + 1)
                grid(1, z).Value = section.Prestress.Layers(z).nBars & "x" & section.Prestress.Layers(z).Bar.Name
            Next
        End If

    End Sub
    ''' <summary>
    ''' The three add-mode toggles act as a radio group. Pressing one sets _addMode to its mode,
    ''' releases the other two and drops any pending _barSets. Releasing it leaves _addMode at 0,
    ''' meaning no add mode.
    ''' </summary>
    Private Sub TOG_Add_Line_PressedChanged(sender As System.Object, e As System.EventArgs) Handles LineToggle.Click
        _addMode = 0
        ' Pressed is read after the click, so this branch runs only when the click left this
        ' toggle pressed.
        If LineToggle.Pressed Then
            _addMode = _addModeLine
            SingleToggle.Pressed = False
            CircularToggle.Pressed = False
            _barSets = Nothing
        End If

    End Sub
    Private Sub TOG_Add_Single_PressedChanged(sender As System.Object, e As System.EventArgs) Handles SingleToggle.Click
        _addMode = 0
        If SingleToggle.Pressed Then
            _addMode = _addModeSingle
            LineToggle.Pressed = False
            CircularToggle.Pressed = False
            _barSets = Nothing
        End If
    End Sub

    Private Sub TOG_Add_Circular_PressedChanged(sender As System.Object, e As System.EventArgs) Handles CircularToggle.Click
        _addMode = 0
        If CircularToggle.Pressed Then
            _addMode = _addModeCircular
            LineToggle.Pressed = False
            SingleToggle.Pressed = False
            _barSets = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Releases all three add toggles and returns _addMode to 0. Unlike the toggle handlers, it
    ''' leaves _barSets alone.
    ''' </summary>
    Private Sub ResetAddCommands()
        CircularToggle.Pressed = False
        LineToggle.Pressed = False
        SingleToggle.Pressed = False
        _addMode = 0
    End Sub

    ''' <summary>
    ''' The stirrup-leg combo and its label are hidden only for steel (9), timber (10) and grouted
    ''' steel (20) sections; every other type shows them.
    ''' </summary>
    Private Sub ShowOrHideShearBarNumbers(ByRef section As SectionModule.ConcreteSection)
        Dim showstirrup = True
        If section.Type = SectionType.Steel Or section.Type = SectionType.Timber Or section.Type = SectionType.SteelGrouted Then
            showstirrup = False
        End If
        StirrupLegsComboBox.Visible = showstirrup
        StirrupLegsLabel.Visible = showstirrup
    End Sub

    Private Sub CBX_N_of_stirrup_legs_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles StirrupLegsComboBox.SelectedIndexChanged

    End Sub

    ''' <summary>
    ''' Saves the steel-section flag, then recomputes _drawScale from the picture box's current
    ''' height and width for the selected rebar group. Both the form and the picture box are
    ''' invalidated so the drawing is repainted at the new scale.
    ''' </summary>
    Private Sub CHK_HasSteelSections_Click(sender As System.Object, e As System.EventArgs) Handles HasSteelSectionsCheckBox.Click
        Dim i = SectionList.SelectedIndex
        Me._sections(i).HasSteelBeams = HasSteelSectionsCheckBox.Checked
        i = SectionList.SelectedIndex
        Me._drawScale = Me._rebarGroups(i).SetDrawScale(0, 0, DrawPictureBox.Height, DrawPictureBox.Width, Me._elementKey)
        Invalidate()
        DrawPictureBox.Invalidate()

    End Sub

    ''' <summary>
    ''' Edits the first steel beam of the selected section in the steel beam dialog. The beam's
    ''' section object is handed to the dialog, its rotation is taken from RotationTextBox, and it
    ''' is copied back into the beam. When the dialog reports values, its description is shown.
    ''' </summary>
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click

        Dim Bi = Me._sections(SectionList.SelectedIndex).SteelBeams(0).SteelSection
        Dim GUI As New FRM_SteelBeam(Bi, True, True, True, False)

        ' Assigning the text to a Double relies on VB's implicit string-to-number conversion.
        Bi.Rotation = RotationTextBox.Text
        SteelBeamHelpers.copySteelBeam(Me._sections(SectionList.SelectedIndex).SteelBeams(0), Bi)
        If GUI.GetValues Then
            RotationValueTextBox.Text = Me._sections(SectionList.SelectedIndex).SteelBeams(0).SteelSection.DES
        End If
        InputErrorProvider.SetError(sender, "")

        ' The selected index is saved and set again after ResetDetailedSection, so the list stays
        ' on the section just edited.
        Dim bb = SectionList.SelectedIndex
        ResetDetailedSection(bb)
        SectionList.SelectedIndex = bb

    End Sub

    ''' <summary>
    ''' Same flow as the steel beam button, but it uses the ductile iron pile dialog and its GetVALS
    ''' result to decide whether to show the new description.
    ''' </summary>
    Private Sub BTN_ImportDuctilePipe1_Click(sender As System.Object, e As System.EventArgs) Handles ImportDuctilePipeButton.Click
        Dim Bi = Me._sections(SectionList.SelectedIndex).SteelBeams(0).SteelSection
        Dim GUI As New FRM_DuctileIronPiles(Bi)
        Bi.Rotation = RotationTextBox.Text
        SteelBeamHelpers.copySteelBeam(Me._sections(SectionList.SelectedIndex).SteelBeams(0), Bi)
        If GUI.GetVALS Then
            RotationValueTextBox.Text = Me._sections(SectionList.SelectedIndex).SteelBeams(0).SteelSection.DES
        End If
        InputErrorProvider.SetError(sender, "")

        Dim bb = SectionList.SelectedIndex
        ResetDetailedSection(bb)
        SectionList.SelectedIndex = bb

    End Sub

    ''' <summary>
    ''' Sets which secondary tabs appear for a section type. Tapered sections keep only the
    ''' steel-beams tab and helical prestressed sections keep only the concrete tab, and both lock
    ''' the shape group. Every other type drops those two and shows the rest, then prunes them by
    ''' prestress type.
    ''' </summary>
    Friend Sub ChangeTabs(ByVal section As SectionModule.ConcreteSection)
        If section.Type = SectionType.Tapered_Concrete Then

            ShapeGroupBox.Enabled = False
            ' Each Add or Remove is guarded by Contains, so calling this repeatedly does not
            ' duplicate tabs. Added pages go to the end, so tab order follows the order of these
            ' calls.
            If Not SecondaryTabs.TabPages.Contains(SteelBeamsTab) Then SecondaryTabs.TabPages.Add(SteelBeamsTab)
            If SecondaryTabs.TabPages.Contains(SecondaryTab) Then SecondaryTabs.TabPages.Remove(SecondaryTab)
            If SecondaryTabs.TabPages.Contains(SectionsTabPage) Then SecondaryTabs.TabPages.Remove(SectionsTabPage)
            If SecondaryTabs.TabPages.Contains(UserTabPage) Then SecondaryTabs.TabPages.Remove(UserTabPage)
            If SecondaryTabs.TabPages.Contains(ConcreteTab) Then SecondaryTabs.TabPages.Remove(ConcreteTab)
            If SecondaryTabs.TabPages.Contains(GfrpTabPage) Then SecondaryTabs.TabPages.Remove(GfrpTabPage)
            If SecondaryTabs.TabPages.Contains(TendonTab) Then SecondaryTabs.TabPages.Remove(TendonTab)
            GfrpContentPanel.Visible = False

        ElseIf section.Type = SectionType.HelicalPrestress Then

            ShapeGroupBox.Enabled = False
            If Not SecondaryTabs.TabPages.Contains(ConcreteTab) Then SecondaryTabs.TabPages.Add(ConcreteTab)
            If SecondaryTabs.TabPages.Contains(SecondaryTab) Then SecondaryTabs.TabPages.Remove(SecondaryTab)
            If SecondaryTabs.TabPages.Contains(SectionsTabPage) Then SecondaryTabs.TabPages.Remove(SectionsTabPage)
            If SecondaryTabs.TabPages.Contains(UserTabPage) Then SecondaryTabs.TabPages.Remove(UserTabPage)
            If SecondaryTabs.TabPages.Contains(SteelBeamsTab) Then SecondaryTabs.TabPages.Remove(SteelBeamsTab)
            If SecondaryTabs.TabPages.Contains(GfrpTabPage) Then SecondaryTabs.TabPages.Remove(GfrpTabPage)
            If SecondaryTabs.TabPages.Contains(TendonTab) Then SecondaryTabs.TabPages.Remove(TendonTab)
            GfrpContentPanel.Visible = False

        Else
            ShapeGroupBox.Enabled = True
            If SecondaryTabs.TabPages.Contains(SteelBeamsTab) Then SecondaryTabs.TabPages.Remove(SteelBeamsTab)
            If Not SecondaryTabs.TabPages.Contains(SecondaryTab) Then SecondaryTabs.TabPages.Add(SecondaryTab)
            If Not SecondaryTabs.TabPages.Contains(SectionsTabPage) Then SecondaryTabs.TabPages.Add(SectionsTabPage)
            If Not SecondaryTabs.TabPages.Contains(GfrpTabPage) Then SecondaryTabs.TabPages.Add(GfrpTabPage)
            If Not SecondaryTabs.TabPages.Contains(TendonTab) Then SecondaryTabs.TabPages.Add(TendonTab)
            If Not SecondaryTabs.TabPages.Contains(UserTabPage) Then SecondaryTabs.TabPages.Add(UserTabPage)
            If SecondaryTabs.TabPages.Contains(ConcreteTab) Then SecondaryTabs.TabPages.Remove(ConcreteTab)
            GfrpContentPanel.Visible = True

            ' Pruning by prestress type runs after the five tabs are added. NoPrestress hides the
            ' GFRP tab, PreTension hides the user and sections tabs, and PostTension keeps all
            ' five.
            Select Case section.Prestress.PrestressType

                Case PrestressType.NoPrestress

                    SecondaryTabs.TabPages.Remove(GfrpTabPage)

                Case PrestressType.PostTension

                Case PrestressType.PreTension

                    SecondaryTabs.TabPages.Remove(UserTabPage)
                    SecondaryTabs.TabPages.Remove(SectionsTabPage)

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Runs once validation has passed. It clears the error mark and rebuilds the detailed section,
    ''' restoring the list selection afterwards. Every Validated handler below follows this pattern.
    ''' </summary>
    Private Sub TXT_Rotation_Validated(ByVal sender As Object, e As System.EventArgs) Handles RotationTextBox.Validated

        InputErrorProvider.SetError(sender, "")
        Dim bb = SectionList.SelectedIndex
        ResetDetailedSection(bb)
        SectionList.SelectedIndex = bb

    End Sub

    ''' <summary>
    ''' Parses the rotation and writes it into the first steel beam of the selected section. Any
    ''' parse or lookup exception cancels the focus change and shows its message beside the box, so
    ''' Validated does not run until the text is valid.
    ''' </summary>
    Private Sub TXT_Rotation_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles RotationTextBox.Validating
        Try

            ValidateNumber(sender)
            Dim m = CDbl(sender.Text)
            Dim bb = CDbl(RotationTextBox.Text)
            Dim XX = Me._sections(SectionList.SelectedIndex).SteelBeams(0)
            XX.SteelSection.Rotation = bb
            ' Writes the element back into the list. This matters if the beam element type is a
            ' structure, because XX would then be a copy.
            Me._sections(SectionList.SelectedIndex).SteelBeams(0) = XX

        Catch ex As Exception

            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Sets the rotation on the passed beam and ignores any exception the setter raises.
    ''' </summary>
    Private Sub SetBMrot(ByRef beam As SteelBeamXml.SteelBeamSection, ByRef rotation As Double)
        Try

            beam.Rotation = rotation

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Shows the grout group only when the steel section is marked as concrete filled, and stores
    ''' that flag on the section. It then recomputes the draw scale and repaints, as the
    ''' steel-sections checkbox does.
    ''' </summary>
    Private Sub CHK_SteelSecHasConc_Click(sender As System.Object, e As System.EventArgs) Handles SteelSecHasConcCheckBox.Click
        Dim i = SectionList.SelectedIndex

        If SteelSecHasConcCheckBox.Checked Then
            GroutGroup.Visible = True
        Else
            GroutGroup.Visible = False
        End If

        Me._sections(i).SteelSecHasConc = SteelSecHasConcCheckBox.Checked

        i = SectionList.SelectedIndex
        Me._drawScale = Me._rebarGroups(i).SetDrawScale(0, 0, DrawPictureBox.Height, DrawPictureBox.Width, Me._elementKey)
        Invalidate()
        DrawPictureBox.Invalidate()

    End Sub

    Private Sub TXT_GroutDiameter_Validated(ByVal sender As Object, e As System.EventArgs) Handles GroutDiameterTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim bb = SectionList.SelectedIndex
        ResetDetailedSection(bb)
        SectionList.SelectedIndex = bb
    End Sub

    ''' <summary>
    ''' The grout diameter is stored as the section Height and mirrored into RTextBox. A bad value
    ''' cancels validation and shows the error.
    ''' </summary>
    Private Sub TXT_GroutDiameter_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles GroutDiameterTextBox.Validating
        Try

            ValidateNumber(sender)
            Dim m = CDbl(sender.Text)

            RTextBox.Text = GroutDiameterTextBox.Text
            Dim bb = CDbl(GroutDiameterTextBox.Text)

            Me._sections(SectionList.SelectedIndex).Height = bb

        Catch ex As Exception

            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)

        End Try

    End Sub
    Private Sub TXT_Dtimber_Validated(ByVal sender As Object, e As System.EventArgs) Handles TimberDimensionTextBox.Validated
        InputErrorProvider.SetError(sender, "")
        Dim bb = SectionList.SelectedIndex
        ResetDetailedSection(bb)
        SectionList.SelectedIndex = bb
    End Sub
    ''' <summary>
    ''' Same as the grout diameter: the timber dimension becomes the section Height and is mirrored
    ''' into RTextBox.
    ''' </summary>
    Private Sub TXT_Dtimber_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TimberDimensionTextBox.Validating
        Try

            ValidateNumber(sender)
            Dim m = CDbl(sender.Text)

            RTextBox.Text = TimberDimensionTextBox.Text
            Dim bb = CDbl(TimberDimensionTextBox.Text)

            Me._sections(SectionList.SelectedIndex).Height = bb

        Catch ex As Exception

            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)

        End Try

    End Sub
    Private Sub CHK_SteelSecHasConc_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles SteelSecHasConcCheckBox.CheckedChanged

    End Sub

    Private Sub Panel3_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles ButtonPanel.Paint

    End Sub


    ''' <summary>
    ''' Draws the biaxial capacity curve of the selected section. It works on a copy, so setting
    ''' strengths there leaves the form's section unchanged. Curves are cleared first, so any
    ''' exception leaves the graph empty.
    ''' </summary>
    Private Sub BTN_GEN_ENV_Click(sender As System.Object, e As System.EventArgs) Handles GenerateEnvButton.Click
        Try

            CorrelationPicker.clearCurves()

            Dim biax As New SectionAnalysis.SectionState
            Dim CS = New SectionModule.ConcreteSection(0)
            Me._sections(Me.SectionList.SelectedIndex).Copy(CS)
            Dim ConcreteCodeIndex = 0
            ' The material code comes from the first design section's ConcCodeIndex, not from the
            ' section being shown.
            ConcreteCodeIndex = CountryLookup.DesignSections(0).ConcCodeIndex
            CS.SetFcFy(CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel)
            CS.Pass_Fcd_Fyd(SlabDesign.MaterialCodes(ConcreteCodeIndex))

            biax.SetFromConcreteSection(CS, 0.0, True, True, True, 0, True, 3, CountryLookup.Project3D.Concrete, CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.GeneralInfo, CountryLookup.Project3D)
            ' Return_PHI_MAT supplies the margin factor that GenerateEnvelope receives as
            ' MarginFactor.
            Dim MarginFactor = CodeSettings.CodeSetting.Return_PHI_MAT(True, True)

            biax.GenerateEnvelope(CountryLookup.Project3D.RebarSteel, CountryLookup.Project3D.Concrete, CS, SlabDesign.MaterialCodes(ConcreteCodeIndex), MarginFactor, CountryLookup.Project3D.GeneralInfo, False, False, 0.0)
            ' Axis titles take their units from the GeneralInfo r and b members.
            CorrelationPicker.XAxisTitle = "-Mx (" & CountryLookup.GeneralInfo().r & ") --> "
            CorrelationPicker.YAxisTitle = "-My (" & CountryLookup.GeneralInfo().b & ") --> "
            ' The curve is plotted from biax.Strains against biax.Capacities, as GenerateEnvelope
            ' left them.
            CorrelationPicker.addCurve(New correlationControl.GraphCurve("CMB", Color.Red, biax.Strains, biax.Capacities))

        Catch ex As Exception


        End Try
    End Sub


    Private Sub CHK_UseGFRP_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles UseGfrpCheckBox.CheckedChanged
        GfrpPanel.Visible = UseGfrpCheckBox.Checked
        ' Read as RightPanel2.Visible = (GfrpPanel.Visible = False), so RightPanel2 is shown
        ' exactly when the GFRP panel is hidden.
        RightPanel2.Visible = GfrpPanel.Visible = False
    End Sub

    ''' <summary>
    ''' Stores the GFRP flag on Click, while the panels are switched on CheckedChanged.
    ''' </summary>
    Private Sub CHK_UseGFRP_Click(sender As System.Object, e As System.EventArgs) Handles UseGfrpCheckBox.Click
        Dim i = SectionList.SelectedIndex

        Me._sections(i).UseGFRP = UseGfrpCheckBox.Checked
    End Sub
    ''' <summary>
    ''' The combo index is cast straight to PrestressType, so its items must be listed as none,
    ''' post-tension, pre-tension. Tabs are updated before the section is rebuilt.
    ''' </summary>
    Private Sub CBX_ConcSectionSubType_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles SectionSubTypeComboBox.SelectedIndexChanged
        Dim i = SectionList.SelectedIndex
        If i >= 0 Then

            Me._sections(i).Prestress.PrestressType = SectionSubTypeComboBox.SelectedIndex
            ChangeTabs(Me._sections(i))
            ResetDetailedSection(i)
            Invalidate()

        End If
    End Sub
    ' First bar index of the ordinary-steel (type 0) prestress bars: SectionModule's
    ' ReturnPrestressMatOnBarIndex gives indices up to 4 type 1.
    Private Const PTFORESTALE As Integer = 5

    ''' <summary>
    ''' Maps the material combo to a bar index and a material type. Indices 0 to 2 give type 3, 3 to
    ''' 4 give type 1, and 5 and above give type 0, so index 4 gives type 1. No selection (-1)
    ''' becomes bar index 0 and falls into type 3.
    ''' </summary>
    Private Sub CBX_MAT_TYPE_PRESTRESS_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles MaterialTypeComboBox.SelectedIndexChanged
        Dim i = SectionList.SelectedIndex
        If i >= 0 Then

            Me._sections(i).Prestress.PrestressBarIndex = Math.Max(MaterialTypeComboBox.SelectedIndex, 0)
            If MaterialTypeComboBox.SelectedIndex < 3 Then
                Me._sections(i).Prestress.PrestressMatType = 3
            ElseIf MaterialTypeComboBox.SelectedIndex < PTFORESTALE Then
                Me._sections(i).Prestress.PrestressMatType = 1
            Else
                Me._sections(i).Prestress.PrestressMatType = 0
            End If

            'SET A UNIQUE DIAMETER FOR EACH BAR:
            Me._sections(i).Prestress.ResetUserBars(CountryLookup.Project3D.RebarUnitEntries(Me._sections(i).Prestress.PrestressBarIndex))
            ResetDetailedSection(i)
            Invalidate()

        End If

    End Sub

    ''' <summary>
    ''' Sets which prestress input panels are visible. Regular shows only the data group. VerticalX
    ''' shows the input panel, the prestress panel and the group box. Custom, or no selection, shows
    ''' the input panel and the group box. The layout is saved only when a section is selected.
    ''' </summary>
    Private Sub CBX_PrestressLayout_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles PrestressLayoutComboBox.SelectedIndexChanged
        Dim PrestressX = True
        Dim PrestressY As Boolean
        Dim PrestressD = True
        Dim PrestressB As Boolean

        Select Case PrestressLayoutComboBox.SelectedIndex

            Case PrestressBarLayout.Regular
                PrestressX = False
                PrestressY = True
                PrestressD = False

            Case PrestressBarLayout.VerticalX
                PrestressB = True

            Case PrestressBarLayout.Custom
        End Select
        PrestressInputPanel.Visible = PrestressX
        PrestressPanel.Visible = PrestressB
        PrestressDataGroupBox.Visible = PrestressY
        PrestressGroupBox.Visible = PrestressD

        Dim i = SectionList.SelectedIndex
        If i >= 0 Then

            Me._sections(i).Prestress.PrestressBarLayout = PrestressLayoutComboBox.SelectedIndex

            ResetDetailedSection(SectionList.SelectedIndex)
            Invalidate()

        End If
    End Sub
    Private Sub CBX_PrestressLayout_Validated(ByVal sender As Object, e As System.EventArgs) Handles PrestressLayoutComboBox.Validated
        Dim bb = SectionList.SelectedIndex
        ResetDetailedSection(bb)
        SectionList.SelectedIndex = bb
        Invalidate()
    End Sub

    ''' <summary>
    ''' Appends one new prestress layer whose bar is the rebar entry at the material combo's index,
    ''' then redraws the prestress grid from the layers.
    ''' </summary>
    Private Sub BTN_PrestressReset_Click(sender As System.Object, e As System.EventArgs) Handles PrestressResetButton.Click
        Dim i = SectionList.SelectedIndex
        If i >= 0 Then

            Dim z = Me._sections(i).Prestress.Layers.Count

            'ADD USER GRID ROW
            Dim bar = New SectionModule.ReinforcementLayer()
            bar.Bar = CountryLookup.Project3D.RebarUnitEntries(MaterialTypeComboBox.SelectedIndex).Section
            Me._sections(i).Prestress.Layers.Add(bar)

            UpdatePrestressUserGrid(Me._sections(i), PrestressBarsGrid)

        End If

    End Sub
    ''' <summary>
    ''' One Validated handler shared by ten prestress boxes. It clears the error mark, rebuilds the
    ''' section and repaints.
    ''' </summary>
    Private Sub TXT_PrestressD_Validated(ByVal sender As Object, e As System.EventArgs) Handles PrestressBTextBox.Validated, PrestressNxTextBox.Validated, PrestressDxTextBox.Validated, TXT_PrestressBy.Validated, TXT_PrestressDy.Validated, TXT_D_VerticalPrestress.Validated, TXT_Prestress_Dc.Validated, TXT_NbarsC.Validated, TXT_NbarsRad.Validated, TXT_PC_Nbars.Validated
        InputErrorProvider.SetError(sender, "")
        Dim bb = SectionList.SelectedIndex
        ResetDetailedSection(bb)
        SectionList.SelectedIndex = bb
        Invalidate()
    End Sub

    ''' <summary>
    ''' Stores the typed value as the prestress bar diameter. Invalid text cancels the focus change
    ''' and shows the error.
    ''' </summary>
    Private Sub TXT_Prestress_Dx_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PrestressDxTextBox.Validating
        Try

            ValidateNumber(sender)
            Dim m = CDbl(sender.Text)
            Dim bb = CDbl(PrestressDxTextBox.Text)
            Me._sections(SectionList.SelectedIndex).Prestress.BarDiameter = bb

        Catch ex As Exception

            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Stores the typed value as the prestress bar spacing, using the same error handling.
    ''' </summary>
    Private Sub TXT_PrestressB_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PrestressBTextBox.Validating
        Try

            ValidateNumber(sender)
            Dim m = CDbl(sender.Text)
            Dim bb = CDbl(PrestressBTextBox.Text)
            Me._sections(SectionList.SelectedIndex).Prestress.BarSpacing = bb

        Catch ex As Exception

            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)

        End Try
    End Sub

    Private Sub TXT_PrestressNx_Validating(ByVal sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PrestressNxTextBox.Validating
        Try

            ValidateNumber(sender)
            Dim m = CDbl(sender.text)
            ' CInt rounds to the nearest integer, with halves going to the even value, so "4.6"
            ' becomes 5 and "4.5" becomes 4. The rounded count is written back into the box.
            Dim bb = CInt(PrestressNxTextBox.Text)
            Me._sections(SectionList.SelectedIndex).Prestress.PrestressSet_NbarsX = bb
            sender.text = bb

        Catch ex As Exception

            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)

        End Try

    End Sub


    ' ConcreteSection.Type: 0 square (flange width = web thickness) and 4 circle (height from the radius box), as the form
    ' reads and writes them; 9 steel pipe, 10 timber and 20 the concrete-filled steel pipe, as the importers set them.
    ' The tapered and helical prestressed kinds have no number in the files and take the free numbers after the circle.
    Private Enum SectionType
        Square = 0
        circle = 4
        Tapered_Concrete = 5
        HelicalPrestress = 6
        Steel = 9
        Timber = 10
        SteelGrouted = 20
    End Enum
    ' Prestress.PrestressType and PrestressLayoutComboBox.SelectedIndex, in the order the form lists them.
    Private Enum PrestressType
        NoPrestress = 0
        PostTension = 1
        PreTension = 2
    End Enum
    ''' <summary>
    ''' ChangeTabs is not involved here. The layout handler compares
    ''' PrestressLayoutComboBox.SelectedIndex with these values and stores it in
    ''' Prestress.PrestressBarLayout, so the combo's item order must follow them.
    ''' </summary>
    Private Enum PrestressBarLayout
        Regular = 0
        VerticalX = 1
        Custom = 2
    End Enum
End Class
