Partial Public Class FRM_HelicalWizard
    Inherits Form

    ''' <summary>
    ''' Opens a file picker in a folder built from the project folder and Manufacturer, which is
    ''' passed ByRef but not changed. A loaded anchor is either appended as a new section or copied
    ''' over the selected one, depending on the user's answer. The drawing is refreshed even when
    ''' the dialog is cancelled or loading fails. When overwriting, a selected index of -1 would
    ''' index _items out of range.
    ''' </summary>
    Private Sub OpenStandardManufacturer(ByRef Manufacturer As String)

        Dim pathin As String
        pathin = UnitConversions.ProjectFolder & TextDecoder.Decode("", 58659) & Manufacturer

        Dim opf As New OpenFileDialog
        Dim defindex As Integer = PileSectionComboBox.SelectedIndex

        With opf
            .AddExtension = True
            .DefaultExt = TextDecoder.Decode("", 57978)
            .Title = TextDecoder.Decode("", 60444)
            .InitialDirectory = pathin
            .RestoreDirectory = True

            If .ShowDialog = DialogResult.OK Then

                Dim ul As New MOD_Helical.Helical_Anchor
                ' Nothing changes unless the XML loads into the temporary anchor.
                If ul.OpenFromXML(.FileName) Then


                    If MsgBox(TextDecoder.Decode("", 58869), BinaryResources.GetInt(15), UnitConversions.AppTitle & TextDecoder.Decode("", 63482)) = BinaryResources.GetInt(17) Then

                        ' Appending grows _items by one: with three sections (upper bound 2), the
                        ' new one goes at index 3.
                        defindex = _items.GetUpperBound(0) + 1
                        ReDim Preserve _items(defindex)

                        _items(defindex) = New MOD_Helical.Helical_Anchor
                        ul.Copy(ul, _items(defindex))
                        ' The object is added first and then replaced by its name below. Setting
                        ' SelectedIndex raises the combo's change handler, so the section data
                        ' loads once there and again below.
                        PileSectionComboBox.Items.Add(_items(defindex))
                        PileSectionComboBox.SelectedIndex = defindex
                    Else
                        ul.Copy(ul, _items(defindex))
                    End If

                    PileSectionComboBox.Items(defindex) = _items(defindex).Name
                    UpdateHelicalSectionData(_items(defindex))
                End If
            End If
        End With

        UpdatePileSecDrawing()
    End Sub

    Private Sub BTN_ToolLuV_Click(sender As Object, e As EventArgs) Handles ToolButton.Click

        ' Places the soil menu near the button by adding the offsets of the tab control, the group
        ' box and the button, plus a property of the sender read by name at run time.
        Dim x As Integer = WizardTabs.Location.X + sender.Location.X + BinaryResources.GetInt(26) + CallByName(sender, TextDecoder.Decode("", 59697), CallType.Get)
        Dim y As Integer = WizardTabs.Location.Y + SecondGroupBox.Location.Y + sender.Location.Y + BinaryResources.GetInt(69)

        SoilContextMenu.Show(Me, x, y)
    End Sub

    ''' <summary>
    ''' Shared by the five soil menu items; each item's Tag holds its unbraced length. Above unit
    ''' system 1 the value is scaled by a constant and rounded. Any exception, such as a Tag that
    ''' cannot convert, is swallowed, and the text box keeps its old value.
    ''' </summary>
    Private Sub VerySoftSoilLu20FtToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerySoftSoilLu20FtMenuItem.Click, VerySoftSoilMenuItemTwo.Click, VerySoftSoilMenuItemThree.Click,
        VerySoftSoilMenuItemFour.Click, VerySoftSoilMenuItemFive.Click

        Try

            Dim luValue As Double = sender.Tag

            If CountryLookup.GeneralInfo().UnitSystem > 1 Then
                luValue = Math.Round(luValue * BinaryResources.GetDouble(448), BinaryResources.GetInt(2))
            End If

            FifthTextBox.Text = luValue
        Catch ex As Exception

        End Try
    End Sub
    Private Sub CHK_UserUnbraced_CheckedChanged(sender As Object, e As EventArgs) Handles UserUnbracedCheckBox.CheckedChanged
        TertiaryPanel.Visible = UserUnbracedCheckBox.Checked
    End Sub

    Private Sub CHK_ESTIMATE_PY_CheckedChanged(sender As Object, e As EventArgs) Handles EstimatePyCheckBox.CheckedChanged
        ThirdGroupBox.Visible = EstimatePyCheckBox.Checked
    End Sub

    Private Sub CHK_ConsiderDisturbanceEffects_CheckedChanged(sender As Object, e As EventArgs) Handles ConsiderDisturbanceEffectsCheckBox.CheckedChanged
        DisturbFactorsButton.Visible = ConsiderDisturbanceEffectsCheckBox.Checked
    End Sub

    Private Sub BTN_DistrurbFactors_Click(sender As Object, e As EventArgs) Handles DisturbFactorsButton.Click
        ' Accepting the disturbance factors resets every design section in CountryLookup.
        Dim ui As New FRM_PlateDistrurbanceEffectsvb
        If ui.GetVals Then
            Dim dss() As SummaryTableBuilder.DesignSection = CountryLookup.DesignSections()
            SummaryTableBuilder.ResetALLDesignSections(dss)
        End If
    End Sub

    Private Sub CHK_Torque_CheckedChanged(sender As Object, e As EventArgs) Handles TorqueCheckBox.CheckedChanged
        QuaternaryPanel.Visible = TorqueCheckBox.Checked
    End Sub

    Private Sub Update_TorqueProfileListElegant(ByRef cbx As Elegant.Ui.ComboBox, ByRef profile() As CodeTables.TorqueFactorProfile)
        ' Item 0 is a fixed placeholder, so profile k lands at combo index k + 1. With no
        ' profiles, only the placeholder remains.
        cbx.Items.Clear()
        cbx.Items.Add(TextDecoder.Decode("", 58438))

        If profile IsNot Nothing Then
            For k = 0 To profile.GetUpperBound(0)
                Dim Name As String = profile(k).Name
                cbx.Items.Add(Name)
            Next
        End If
    End Sub
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles TorqueProfilesButton.Click
        Dim ui As New FRM_TorqueProfiles(UnitConversions.SelectedLoadCase, 0)
        If ui.GetValues Then
            Update_TorqueProfileListElegant(FactorCombo, CodeTables.TorqueFactorProfiles)
        End If
    End Sub

    Private Sub TAB_SELECTED_INDEX_CHANGED(sender As Object, e As EventArgs) Handles WizardTabs.SelectedIndexChanged

        ' The pile drawing is refreshed only when the tab at the constant index becomes active.
        If WizardTabs.SelectedIndex = BinaryResources.GetInt(2) Then

            UpdatePileSecDrawing()

        End If
    End Sub
    ''' <summary>
    ''' Sets defaults for three combos that SetWizardDesignSection later reads: FormulationCombo as
    ''' the bearing formulation, OffsetComboBox as the adhesion mode and CfaTypeCombo as the shaft
    ''' friction method. UPDATE_All True, which callers pass for helical piles, gives 0, 0 and 1.
    ''' Otherwise driven H, driven pipe and driven RC share one set of codes, and the drilled types
    ''' share another. Tapered, timber or no selection leave all three at 0.
    ''' </summary>
    Private Sub UpdateGEOresMethods(ByRef UPDATE_All As Boolean)

        Dim NewCAP_UseOption As Integer = 0
        Dim NewRE_UseOption As Integer = 0
        Dim NewPM_UseOption As Integer = 0

        If UPDATE_All = False Then

            If DrivenHTypeRadio2.Checked = True Then
                NewCAP_UseOption = BinaryResources.GetInt(16)  'Driven Pile
                NewRE_UseOption = BinaryResources.GetInt(16)
                NewPM_UseOption = BinaryResources.GetInt(15)
            Else
                If DrivenHTypeRadio1.Checked = True Then
                    NewCAP_UseOption = BinaryResources.GetInt(16)  'Driven Pile
                    NewRE_UseOption = BinaryResources.GetInt(16)
                    NewPM_UseOption = BinaryResources.GetInt(15)
                End If
                If DrivenHTypeRadio3.Checked = True Then
                    NewCAP_UseOption = BinaryResources.GetInt(16)  'Driven Pile
                    NewRE_UseOption = BinaryResources.GetInt(16)
                    NewPM_UseOption = BinaryResources.GetInt(15)
                ElseIf DrivenHTypeRadio5.Checked Then
                    NewCAP_UseOption = BinaryResources.GetInt(15)  'Drilled Pile
                    NewRE_UseOption = BinaryResources.GetInt(15)
                    NewPM_UseOption = BinaryResources.GetInt(2)
                ElseIf DrivenHTypeRadio4.Checked = True Then
                    NewCAP_UseOption = BinaryResources.GetInt(15)  'Drilled Pile
                    NewRE_UseOption = BinaryResources.GetInt(15)
                    NewPM_UseOption = BinaryResources.GetInt(2)
                    ' CFA and drilled displacement override the drilled RC codes. DD is checked
                    ' last, so when both boxes are ticked its PM code is the one kept.
                    If ChkIsCfa.Checked = True Then
                        NewCAP_UseOption = BinaryResources.GetInt(2)
                        NewRE_UseOption = BinaryResources.GetInt(2)
                        NewPM_UseOption = BinaryResources.GetInt(3)
                    End If
                    If ChkIsDd.Checked = True Then
                        NewCAP_UseOption = BinaryResources.GetInt(2)
                        NewRE_UseOption = BinaryResources.GetInt(2)
                        NewPM_UseOption = BinaryResources.GetInt(17)
                    End If
                ElseIf DrivenHTypeRadio7.Checked = True Then
                    NewCAP_UseOption = BinaryResources.GetInt(15)  'Drilled Pile
                    NewRE_UseOption = BinaryResources.GetInt(15)
                    NewPM_UseOption = BinaryResources.GetInt(2)
                ElseIf DrivenHTypeRadio6.Checked = True Then
                    NewCAP_UseOption = BinaryResources.GetInt(15)  'Drilled Pile
                    NewRE_UseOption = BinaryResources.GetInt(15)
                    NewPM_UseOption = BinaryResources.GetInt(2)

                ElseIf DrivenHTypeRadio9.Checked = True Then
                    NewCAP_UseOption = BinaryResources.GetInt(15)  'Drilled Pile
                    NewRE_UseOption = BinaryResources.GetInt(15)
                    NewPM_UseOption = BinaryResources.GetInt(2)
                ElseIf DrivenHTypeRadio8.Checked = True Then
                    NewCAP_UseOption = BinaryResources.GetInt(15)  'Drilled Pile
                    NewRE_UseOption = BinaryResources.GetInt(15)
                    NewPM_UseOption = BinaryResources.GetInt(2)

                End If
            End If
        Else
            NewCAP_UseOption = 0
            NewRE_UseOption = 0
            NewPM_UseOption = 1
        End If

        FormulationCombo.SelectedIndex = NewRE_UseOption
        OffsetComboBox.SelectedIndex = NewCAP_UseOption
        CfaTypeCombo.SelectedIndex = NewPM_UseOption


    End Sub

    Private Sub RB_Type_HelicalPile_CheckedChanged(sender As Object, e As EventArgs) Handles HelicalPileRadio1.CheckedChanged, HelicalPileRadio2.CheckedChanged

        Dim ShowHelical As Boolean
        Dim ShowNonHelical As Boolean

        ' Rebuilds the visible tabs and controls for helical or non-helical mode, then resets the
        ' method defaults for that mode.
        If HelicalPileRadio2.Checked Then ' Helical Pile
            ShowHelical = True
        Else ' Nonhelical Pile
            ShowNonHelical = True
        End If


        If ShowHelical Then
            If Not WizardTabControl.TabPages.Contains(FirstTabPage) Then WizardTabControl.TabPages.Add(FirstTabPage)
            ' Added pages go to the end, so FourthTabPage is removed and re-added to keep it after
            ' SecondTabPage.
            If WizardTabs.TabPages.Contains(SecondTabPage) = False Then
                WizardTabs.TabPages.Add(SecondTabPage)
                WizardTabs.TabPages.Remove(FourthTabPage)
                WizardTabs.TabPages.Add(FourthTabPage)
            End If

        Else
            If WizardTabControl.TabPages.Contains(FirstTabPage) Then WizardTabControl.TabPages.Remove(FirstTabPage)
        End If

        ButtonPanel.Visible = ShowHelical

        If ShowNonHelical = True Then

            If Not WizardTabControl.TabPages.Contains(SecondTabPage2) Then WizardTabControl.TabPages.Add(SecondTabPage2)

            If WizardTabs.TabPages.Contains(SecondTabPage) Then
                WizardTabs.TabPages.Remove(SecondTabPage)
            End If
            ' FirstComboBox index 0 is the helical choice. Switching to non-helical moves it to
            ' the constant index, and helical mode forces it back to 0. SetWizardDesignSection
            ' also reads this combo for the settlement criterion.
            If FirstComboBox.SelectedIndex = 0 Then
                FirstComboBox.SelectedIndex = BinaryResources.GetInt(2) 'Sets to Non helical pile
            End If

        Else
            If WizardTabControl.TabPages.Contains(SecondTabPage2) Then WizardTabControl.TabPages.Remove(SecondTabPage2)
            FirstComboBox.SelectedIndex = 0 'Sets to Helical pile

        End If
        CorrosionGroup.Visible = ShowHelical
        PileSectionComboBox.Visible = ShowHelical
        SectionButton.Visible = ShowHelical
        UpdateGEOresMethods(HelicalPileRadio2.Checked)
    End Sub

    Private Sub RB_PT_DRIVEN_H_CheckedChanged(sender As Object, e As EventArgs) Handles DrivenHTypeRadio1.CheckedChanged, DrivenHTypeRadio2.CheckedChanged, DrivenHTypeRadio3.CheckedChanged, DrivenHTypeRadio4.CheckedChanged, DrivenHTypeRadio5.CheckedChanged,
        DrivenHTypeRadio6.CheckedChanged, DrivenHRadioButton.CheckedChanged, DrivenHTypeRadio7.CheckedChanged, DrivenHTypeRadio9.CheckedChanged, DrivenHTypeRadio8.CheckedChanged, DrivenTRadioButton.CheckedChanged

        ' One handler serves all non-helical type radios. It decides which input panels show,
        ' presets the rebar cover for some concrete types, and refreshes the method defaults.
        ' Every flag starts False except SHOW_Timber, so the section panel hides only for timber.
        ' With no type checked, only that panel stays visible.
        Dim SHOW_HSection As Boolean = False
        Dim SHOW_Dimensions As Boolean = False
        Dim SHOW_Rebar As Boolean = False
        Dim SHOW_Casing As Boolean = False
        Dim SHOW_Pipe As Boolean = False
        Dim SHOW_Btm As Boolean = False
        Dim SHOW_PileCrossSectionTimber As Boolean = False
        Dim SHOW_Cfa As Boolean = False
        Dim SHOW_Dd As Boolean = False


        Dim ShowPi As Boolean = False
        Dim SHOW_Taper As Boolean = False
        Dim BellDia As Boolean = False
        Dim SHOW_Timber As Boolean = True


        If DrivenHTypeRadio2.Checked Then  ' Driven H-Pile
            SHOW_HSection = True
            SHOW_Btm = True
        ElseIf DrivenHTypeRadio1.Checked Then  ' Driven Pipe Pile
            ShowPi = True
            SHOW_Btm = True
        ElseIf DrivenHRadioButton.Checked Then ' Driven Tapered Pile
            ShowPi = True
            SHOW_Btm = True
            SHOW_Taper = True
        ElseIf DrivenTRadioButton.Checked Then ' Driven Timber Pile
            ShowPi = False
            SHOW_PileCrossSectionTimber = True
            SHOW_Btm = True
            SHOW_Timber = False
            SHOW_Taper = True

        ElseIf DrivenHTypeRadio3.Checked Then ' Driven RC Pile
            SHOW_Dimensions = True
            SHOW_Rebar = True
        ElseIf DrivenHTypeRadio5.Checked Then  ' Drilled Pipe Pile
            SHOW_Dimensions = True
            ShowPi = True
        ElseIf DrivenHTypeRadio4.Checked Then  ' Drilled RC Pile
            SHOW_Dimensions = True
            SHOW_Rebar = True
            SHOW_Cfa = True
            SHOW_Dd = True
            TxtCover.Text = BinaryResources.GetInt(17)
        ElseIf DrivenHTypeRadio7.Checked Then  ' Drilled and belled RC Pile
            SHOW_Dimensions = True
            SHOW_Rebar = True
            BellDia = True
            TxtCover.Text = BinaryResources.GetInt(21)
        ElseIf DrivenHTypeRadio6.Checked Then  ' Micropile
            SHOW_Dimensions = True
            SHOW_Rebar = True
            ShowPi = True
            SHOW_Pipe = True
            SHOW_Casing = True
            TxtCover.Text = 1

        ElseIf DrivenHTypeRadio9.Checked Then  ' H Caisson Pile
            SHOW_HSection = True
            ShowPi = True
            SHOW_Pipe = True
            SHOW_Dimensions = True
            SHOW_Casing = True

        ElseIf DrivenHTypeRadio8.Checked Then  ' RC Caisson Pile
            SHOW_Dimensions = True
            SHOW_Rebar = True
            ShowPi = True
            SHOW_Pipe = True
            SHOW_Casing = True
            TxtCover.Text = BinaryResources.GetInt(21)
        End If

        ' Visibility is applied in one pass after all flags are decided, so each panel ends in a
        ' known state for the chosen type.
        FixedLengthPanel.Visible = ShowPi
        ResultPanel.Visible = SHOW_Dimensions
        HelicalPilePanel.Visible = SHOW_Pipe
        MaterialPanel.Visible = SHOW_HSection
        TitlePanel.Visible = SHOW_Rebar
        WidthPanel.Visible = SHOW_Casing
        ContentPanel2.Visible = SHOW_Taper
        SectionPanel.Visible = SHOW_Timber
        DetailPanel.Visible = SHOW_PileCrossSectionTimber
        ChkIsCfa.Visible = SHOW_Cfa
        ChkIsDd.Visible = SHOW_Dd
        OptionCheckBox.Visible = SHOW_Btm
        EditCheck.Visible = SHOW_Btm
        DetailsPanel.Visible = BellDia

        UpdateGEOresMethods(HelicalPileRadio2.Checked)

    End Sub

#Region "Wizard PileNH"

    ''' <summary>
    ''' Sets unit captions from PileNH and fills the material combos from the project lists,
    ''' selecting the first entry of each non-empty list. The combos are not cleared first, so a
    ''' second call appends the grades again.
    ''' </summary>
    Private Sub UpdateNH_Labels(ByRef PileNH As ProjectInfoHelper.ProjectInfo2)


        DepthLabel2.Text = PileNH.Finish
        FixedLengthCaptionLabel.Text = PileNH.Finish
        FixedLengthNameLabel.Text = PileNH.Finish
        ResultLabel1.Text = PileNH.Finish
        ResultLabel4.Text = PileNH.Solvent
        MaterialLabel2.Text = PileNH.Solvent
        TitleLabel2.Text = PileNH.Solvent
        SecondaryLabel2.Text = PileNH.Solvent
        SpacingUnitLabel.Text = PileNH.Solvent
        HeightUnitLabel.Text = PileNH.Panel
        FixedLengthLabel.Text = PileNH.Panel

        If CountryLookup.Project3D.Concrete.Count > 0 Then
            For j = 0 To CountryLookup.Project3D.Concrete.Count - 1

                CmbConcreteGrade.Items.Add(CountryLookup.Concrete(j).CompressiveStrength)
                UnitComboBox.Items.Add(CountryLookup.Concrete(j).CompressiveStrength)
            Next
            CmbConcreteGrade.SelectedIndex = 0
            UnitComboBox.SelectedIndex = 0
        End If

        If CountryLookup.Project3D.Steel.Count > 0 Then
            For j = 0 To CountryLookup.Project3D.Steel.Count - 1
                MaterialComboBox1.Items.Add(CountryLookup.Steel(j).BaseStrength)
                CmbSteelGrade.Items.Add(CountryLookup.Steel(j).BaseStrength)
            Next
            MaterialComboBox1.SelectedIndex = 0
            CmbSteelGrade.SelectedIndex = 0
        End If

        If CountryLookup.Project3D.RebarSteel.Count > 0 Then
            For j = 0 To CountryLookup.Project3D.RebarSteel.Count - 1
                CmbRebarGrade.Items.Add(CountryLookup.RebarSteel(j).CompressiveStrength)
            Next
            CmbRebarGrade.SelectedIndex = 0
        End If


        TxtCover.Text = 1
        SteelBeamXml.UpdateBeamListFromDataBase(MaterialComboBox3, CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).SizeStandard, UnitConversions.IsDesignMode, False, True, UnitConversions.ReadCanadianSteelMemberDatabase)
        SlabDesign.UploadARebarCBX(CmbRebarSize, CountryLookup.Rebars(), 0)
    End Sub

    Friend Sub WizardpileNH(ByRef Pilez As MOD_Helical.Helical_Pile, ByRef cs As List(Of Object), ByRef p As SummaryTableBuilder.DesignSection)
        Dim i As Integer
        ' A grade typed into the rebar or steel combo without being picked from its list is
        ' written into material entry 0, and that entry is selected. The checked pile type's
        ' builder then replaces the section list and pile segments. If the project bottom is
        ' shallower than the total pile length, the drawing extents are rescaled from that length.
        If CmbRebarGrade.SelectedIndex < 0 AndAlso CmbRebarGrade.Text <> "" Then
            i = 0

            CountryLookup.Project3D.RebarSteel(i).BaseStrength = CmbRebarGrade.Text
            CountryLookup.Project3D.RebarSteel(i).Name = TextDecoder.Decode("", 61584) & CountryLookup.RebarSteel(i).BaseStrength
            CmbRebarGrade.SelectedIndex = 0
        End If

        If MaterialComboBox1.SelectedIndex < 0 AndAlso MaterialComboBox1.Text <> "" Then
            i = 0
            CountryLookup.Project3D.Steel(i).BaseStrength = MaterialComboBox1.Text
            CountryLookup.Project3D.Steel(i).Name = TextDecoder.Decode("", 61584) & CountryLookup.Steel(i).BaseStrength
            MaterialComboBox1.SelectedIndex = 0
        End If

        If DrivenHTypeRadio2.Checked Then   ' Driven H
            WizardpileDrivenH(Pilez, MaterialComboBox3.Text, cs)
        ElseIf DrivenHTypeRadio1.Checked Then ' Driven pipe
            WizardpileDrivenPipe(Pilez, cs)
        ElseIf DrivenHTypeRadio3.Checked Then ' Driven RC
            WizardpileDrivenRC(Pilez, cs)
        ElseIf DrivenHTypeRadio5.Checked Then ' Drilled pipe
            WizardpileDrilledPipe(Pilez, cs)
        ElseIf DrivenHTypeRadio4.Checked Then ' Drilled RC
            WizardpileDrilledRC(Pilez, cs)
        ElseIf DrivenHTypeRadio7.Checked Then ' Drilled and belled RC
            WizardpileDrilledRCbelled(Pilez, cs)
        ElseIf DrivenHTypeRadio6.Checked Then ' Micropile
            WizardpileMicroPile(Pilez, cs)

        ElseIf DrivenHTypeRadio9.Checked Then ' Caisson H
            WizardpileCaissonH(Pilez, MaterialComboBox3.Text, cs)
        ElseIf DrivenHTypeRadio8.Checked Then ' Caisson RC
            WizardpileCaissonRC(Pilez, cs)
        ElseIf DrivenHRadioButton.Checked Then ' Tapered
            WizardpileTapered(Pilez, cs)
        ElseIf DrivenTRadioButton.Checked Then ' Timber
            WizardpileTimber(Pilez, cs)
        End If

        ' Try to fit the picture

        If p.ProjectInfo.Bottom < Pilez.Lfree + Pilez.Lfix Then
            ' For example, a total Lfree + Lfix of 20 sets Bottom to a constant times 20. Left and
            ' Right become constant multiples of 20 divided by another constant, and Top is kept;
            ' Geometry then copies all four.
            p.ProjectInfo.Bottom = BinaryResources.GetDouble(2825) * (Pilez.Lfree + Pilez.Lfix)
            p.ProjectInfo.Left = BinaryResources.GetDouble(2825) * (Pilez.Lfree + Pilez.Lfix) / BinaryResources.GetDouble(11)
            p.ProjectInfo.Right = BinaryResources.GetDouble(102) * (Pilez.Lfree + Pilez.Lfix) / BinaryResources.GetDouble(11)

            p.Geometry.Bottom = p.ProjectInfo.Bottom
            p.Geometry.Left = p.ProjectInfo.Left
            p.Geometry.Right = p.ProjectInfo.Right
            p.Geometry.Top = p.ProjectInfo.Top
        End If

    End Sub

    ''' <summary>
    ''' Builds one steel H section for the whole pile length. The database lookup by name fills the
    ''' section and sets its name; if the lookup fails, the default name stays. cs and Li are
    ''' cleared, so earlier sections are discarded.
    ''' </summary>
    Friend Sub WizardpileDrivenH(ByRef Pilez As MOD_Helical.Helical_Pile, ByRef name As String, ByRef cs As List(Of Object))
        Pilez.GeneralType = 0
        Pilez.UseBelledCaisson = False
        Dim CSection As New BeamElement("H-shape " & CStr(cs.Count))

        Dim oss As New SteelBeamXml.SteelBeamSection

        oss.Fy = CmbSteelGrade.Text
        If SteelBeamXml.GetSteelBeamFromDataBaseNew(name, oss, UnitConversions.IsDesignMode, CountryLookup.Project3D.GeneralInfo.UnitSystem, True) Then
            CSection.Name = oss.DES
        End If
        CSection.WizardInput(0, 0, oss, False)
        CSection.ParametrizationConcreteSection()

        Pilez.Li.Clear()
        cs.Clear()
        Pilez.Li.Add(New Lsection(Pilez.Lfree + Pilez.Lfix, 0))
        cs.Add(CSection)

        ' After the clear, the list holds only this section, so the segment's NonHelicalIndex is
        ' 0.
        Pilez.Li(Pilez.Li.Count - 1).NonHelicalIndex = cs.Count - 1
        Pilez.PileInstallMethod = BinaryResources.GetInt(3)


    End Sub


    ''' <summary>
    ''' Pipe dimensions come from the diameter and thickness text. A non-empty IdealLabel means a
    ''' model from _boundModel was chosen, and that model supplies the section name and E.
    ''' </summary>
    Friend Sub WizardpileDrivenPipe(ByRef Pilez As MOD_Helical.Helical_Pile, ByRef cs As List(Of Object))
        Pilez.GeneralType = 0
        Pilez.UseBelledCaisson = False
        Dim CSection As New BeamElement("Pipe Pile " & CStr(cs.Count))

        Dim oss As New SteelBeamXml.SteelBeamSection

        oss.Fy = CmbSteelGrade.Text
        SteelBeamHelpers.CalculateSteelbeamPipe(oss, FixedLengthTextBox3.Text, FixedLengthTextBox2.Text)
        CSection.Name = GeometryHelpers.ConfigTextTwo & FixedLengthTextBox3.Text & "x" & FixedLengthTextBox2.Text

        If IdealLabel.Text <> "" Then
            CSection.Name = _boundModel.Name
            oss.Name = IdealLabel.Text
            oss.E = _boundModel.E
        End If

        CSection.WizardInput(0, 0, oss, False)
        CSection.HasConcreteSection = EditCheck.Checked
        ' A concrete-filled pipe gets a core depth equal to D minus a constant multiple of the
        ' wall thickness.
        If CSection.HasConcreteSection = True Then
            CSection.Depth = oss.D - BinaryResources.GetDouble(11) * oss.tP
        End If

        CSection.ParametrizationConcreteSection()


        Pilez.Li.Clear()
        cs.Clear()

        ' If the name is still empty, it is built from the computed D and tP.
        If CSection.Name = "" Then
            CSection.Name = GeometryHelpers.ConfigTextTwo & CStr(oss.D) & "x" & CStr(oss.tP)
        End If

        cs.Add(CSection)
        Dim defindex As Integer = cs.Count - 1
        Pilez.Li.Add(New Lsection(Pilez.Lfree + Pilez.Lfix, defindex))
        Pilez.PileInstallMethod = BinaryResources.GetInt(3)


    End Sub
    ''' <summary>
    ''' Builds a rectangular concrete section. SetConcRebarMaterialIndexes receives the concrete and
    ''' rebar grade indexes before they are passed on. The rebar size combo must have a selection,
    ''' since its index reads Rebars directly.
    ''' </summary>
    Friend Sub WizardpileDrivenRC(ByRef Pilez As MOD_Helical.Helical_Pile, ByRef cs As List(Of Object))
        Pilez.GeneralType = 0
        Pilez.UseBelledCaisson = False
        Dim CSection As New ReinforcedConcreteSection3("Rectangular Concrete " & CStr(cs.Count))

        ' Update Concrete
        Dim i_Conc As Integer = CmbConcreteGrade.SelectedIndex
        Dim i_rebar As Integer = CmbRebarGrade.SelectedIndex
        SetConcRebarMaterialIndexes(i_Conc, i_rebar)
        CSection.WizardInput(ResultTextBox.Text, SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Diameter, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, i_Conc, i_rebar)

        CSection.Name = TextDecoder.Decode("", 61441) & ResultTextBox.Text & "x" & ResultTextBox.Text
        CSection.ParametrizationConcreteSection()

        Pilez.Li.Clear()
        cs.Clear()

        cs.Add(CSection)
        Dim defindex As Integer = cs.Count - 1
        Pilez.Li.Add(New Lsection(Pilez.Lfree + Pilez.Lfix, defindex))
        Pilez.PileInstallMethod = BinaryResources.GetInt(3)

    End Sub

    ''' <summary>
    ''' A drilled pipe is always built concrete-filled. Its core depth is D minus a constant
    ''' multiple of thickness, E comes from steel entry 0, and the install method is 1.
    ''' </summary>
    Friend Sub WizardpileDrilledPipe(ByRef Pilez As MOD_Helical.Helical_Pile, ByRef cs As List(Of Object))
        Pilez.GeneralType = 0
        Pilez.UseBelledCaisson = False
        Dim CSection As New BeamElement("Pipe Pile " & CStr(cs.Count))
        ' Update Steel
        Dim ost As New SteelBeamXml.SteelBeamSection
        ost.Fy = CmbSteelGrade.Text
        SteelBeamHelpers.CalculateSteelbeamPipe(ost, FixedLengthTextBox3.Text, FixedLengthTextBox2.Text)
        CSection.Name = GeometryHelpers.ConfigTextTwo & FixedLengthTextBox3.Text & "x" & FixedLengthTextBox2.Text

        ost.E = CountryLookup.Steel(0).ElasticModulus
        Dim InCd As Integer = CmbConcreteGrade.SelectedIndex
        Dim d As Double = ost.D - BinaryResources.GetDouble(11) * ost.tP
        CSection.WizardInput(d, InCd, ost, True)

        CSection.ParametrizationConcreteSection()

        Pilez.Li.Clear()
        cs.Clear()
        cs.Add(CSection)

        Dim defindex As Integer = cs.Count - 1
        Pilez.Li.Add(New Lsection(Pilez.Lfree + Pilez.Lfix, defindex))
        Pilez.PileInstallMethod = 1

    End Sub
    ''' <summary>
    ''' Builds a circular drilled RC section. The install method is 1 unless CFA or drilled
    ''' displacement is ticked. Drilled displacement is applied last, so it wins when both are
    ''' ticked.
    ''' </summary>
    Friend Sub WizardpileDrilledRC(ByRef Pilez As MOD_Helical.Helical_Pile, ByRef cs As List(Of Object))
        Pilez.GeneralType = 0
        Pilez.UseBelledCaisson = False
        Dim CSection As New CircularConcreteSection("Circular Concrete " & CStr(cs.Count))
        ' Update Concrete
        Dim i_Conc As Integer = CmbConcreteGrade.SelectedIndex
        Dim i_rebar As Integer
        i_rebar = CmbRebarGrade.SelectedIndex

        SetConcRebarMaterialIndexes(i_Conc, i_rebar)


        CSection.WizardInput(ResultTextBox.Text, SecondaryTextBox2.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).SteelArea, TxtCover.Text, CountryLookup.Rebars(CmbRebarSize.SelectedIndex).Name, i_Conc, i_rebar)
        CSection.ParametrizationConcreteSection()
        CSection.Name = GeometryHelpers.ConfigTextTwo & ResultTextBox.Text

        Pilez.Li.Clear()
        cs.Clear()

        cs.Add(CSection)

        Dim defindex As Integer = cs.Count - 1
        Pilez.Li.Add(New Lsection(Pilez.Lfree + Pilez.Lfix, defindex))
        Pilez.PileInstallMethod = 1
        If ChkIsCfa.Checked = True Then Pilez.PileInstallMethod = BinaryResources.GetInt(16)
        If ChkIsDd.Checked = True Then Pilez.PileInstallMethod = BinaryResources.GetInt(17)
    End Sub

#End Region


End Class
