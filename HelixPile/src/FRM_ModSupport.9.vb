Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' One shared table supplies the localized message fragments used in the prompts below for
    ''' every instance of the form.
    ''' </summary>
    Private Shared ReadOnly Language As New LanguageStringTable

    ''' <summary>
    ''' Copies the dialog's controls into the ByRef support. The stage argument picks which
    ''' per-stage slots are written for IsActive and, under AltRadioButton, for prestress and loads.
    ''' Text box strings are assigned straight to numeric fields, so non-numeric text raises a
    ''' conversion exception partway through and leaves support partly updated.
    ''' </summary>
    Private Sub GetSupport(ByRef support As SoilReinforcement.Support, ByVal stage As Int32)
        '===================================================
        'GET INPUTS FROM FORM CONTROLS AND STORE INTO SUPPORT OBJECT
        '===================================================

        support.IsActive(stage) = ActiveCheckBox.Checked
        Dim i As Int32
        Dim supportType As Int32
        ' With nothing selected the index is -1: no case below matches, Index is left unchanged
        ' and Type becomes -1.
        supportType = ModeSelector.SelectedIndex
        support.ReleaseSlabVerticalEnds = PileCheckBox.Checked
        support.ReleaseEndReaction = PileOptionCheckBox.Checked
        support.IsSlave = SlaveCheckBox.Checked
        support.IsHelicalAnchor = IsHelicalCheckBox.Checked
        support.AllowTension = PinCheckBox.Checked
        support.StrutSectionType = SectionTypeCombo.SelectedIndex
        support.AdjustStiffness = AdjustStiffnessCheck.Checked

        ' Types 4 and 5 force Index to 0. Types 2, 4, 5, 6 and 7 reset WallIndexEnd to -1. Types 8
        ' to 10 keep their existing Index and WallIndexEnd.
        Select Case supportType

            Case 0
                support.Index = IndexComboBox.SelectedIndex

            Case 1
                support.Index = IndexComboBox.SelectedIndex

            Case 2, 7
                support.Index = IndexComboBox.SelectedIndex
                support.WallIndexEnd = -1

            Case 3
                support.Index = IndexComboBox.SelectedIndex

            Case 4
                support.Index = 0
                support.WallIndexEnd = -1

            Case 5
                support.Index = 0
                support.WallIndexEnd = -1

            Case 6
                support.Index = IndexComboBox.SelectedIndex
                support.WallIndexEnd = -1
                ' Position is one less than the combo index, so the first entry stores -1.
                support.Position = SecondaryPyComboBox.SelectedIndex - 1

        End Select


        'Set Support Type
        support.Type = supportType

        'get inputs
        Dim lFree As Double, lFix As Double, angle As Double, spacing As Double

        ' Each type decides which of the four geometry values come from text boxes and which are
        ' set from resource constants.
        Select Case supportType
            Case 0, 8, 9, 10
                lFree = LeftOffsetTextBox.Text
                lFix = LfixTextBox.Text
                angle = AngleTextBox.Text
                spacing = STextBox.Text
            Case 1
                lFree = LeftOffsetTextBox.Text
                lFix = BinaryResources.GetDouble(8)
                angle = BinaryResources.GetDouble(466)
                spacing = STextBox.Text

                ' For type 1 the first Select did not touch WallIndexEnd, so this tests the value
                ' the support already had. Only a support tied to a start wall and no end wall
                ' takes the typed angle.
                If support.WallIndexEnd < 0 And support.WallIndex >= 0 Then
                    angle = AngleTextBox.Text

                    ' The typed angle is scaled by a ratio of two resource constants before Cos.
                    ' The absolute cosine, rounded to three decimals, is compared with a third
                    ' constant, and when it is smaller the typed angle is replaced by the default
                    ' constant.
                    If (Math.Round(Math.Abs(Math.Cos(angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))), 3) < BinaryResources.GetDouble(9)) Then
                        angle = BinaryResources.GetDouble(466)
                    End If
                End If
                ' With auto length on and the offset box enabled, lFree is recomputed from the
                ' section geometry. The distance from the wall's right face (X + WallWidth) to the
                ' ground profile's Xmax is scaled by a constant; for example Xmax 20, X 5 and
                ' width 1 give 14 before scaling.
                If FixedCheckBox.Checked = True And LeftOffsetTextBox.Enabled = True Then
                    ' Without a design section, the typed offset is kept.
                    If _sectionIndex >= 0 Then

                        lFree = BinaryResources.GetDouble(11) * (CountryLookup.Project3D.DesignSections(_sectionIndex).GroundProfile.Xmax - (CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex).MyWall.WallWidth))

                    End If
                End If


            Case 2
                lFree = LeftOffsetTextBox.Text
                lFix = BinaryResources.GetDouble(8)
                angle = AngleTextBox.Text
                spacing = STextBox.Text



            Case 3
                lFree = LeftOffsetTextBox.Text
                lFix = BinaryResources.GetDouble(8)
                angle = BinaryResources.GetDouble(466)
                spacing = STextBox.Text

                ' The minimum spacing is the slab's flange width in project units, rounded to
                ' three decimals; for example a width of 0.25 and a factor of 2 give 0.5.
                ' support.Index must be a valid slab index here.
                Dim minSpacing As Double = Math.Round(CountryLookup.Project3D.Slabs(support.Index).FlangeWidth * CountryLookup.Project3D.GeneralInfo.UnitFactor, 3)

                ' Spacing below the minimum is always raised to it after an informational message.
                ' Spacing above the minimum is lowered only if the user answers Yes. The message
                ' and title wording depend on whether StageCount is zero.
                If spacing < minSpacing Then
                    If UnitConversions.StageCount <> 0 Then
                        MsgBox(Language.Data1_LANG_ID_DATA_67 & minSpacing & CountryLookup.Project3D.GeneralInfo.UnitLabel, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & Language.Data1_LANG_ID_DATA_103)
                    Else
                        MsgBox(Language.Data1_LANG_ID_DATA_68 & minSpacing & CountryLookup.Project3D.GeneralInfo.UnitLabel, MsgBoxStyle.OkOnly, UnitConversions.AppTitle & Language.Data1_LANG_ID_DATA_265)
                    End If
                    spacing = minSpacing
                ElseIf spacing > minSpacing Then

                    If UnitConversions.StageCount <> 0 Then
                        If MsgBox(Language.Data1_LANG_ID_DATA_69 & spacing & CountryLookup.Project3D.GeneralInfo.UnitLabel & Language.Data1_LANG_ID_DATA_70 & minSpacing & CountryLookup.Project3D.GeneralInfo.UnitLabel & Language.Data1_LANG_ID_DATA_71 & minSpacing & CountryLookup.Project3D.GeneralInfo.UnitLabel & Language.Data1_LANG_ID_DATA_72, MsgBoxStyle.YesNo, UnitConversions.AppTitle & Language.Data1_LANG_ID_DATA_103) = MsgBoxResult.Yes Then
                            spacing = minSpacing
                        End If

                    Else
                        If MsgBox(Language.Data1_LANG_ID_DATA_73 & minSpacing & CountryLookup.Project3D.GeneralInfo.UnitLabel & Language.Data1_LANG_ID_DATA_72, MsgBoxStyle.YesNo, UnitConversions.AppTitle & Language.Data1_LANG_ID_DATA_265) = MsgBoxResult.Yes Then
                            spacing = minSpacing
                        End If
                    End If
                End If

                ' The same angle filter as for type 1, again keyed to the support's existing wall
                ' indices.
                If support.WallIndexEnd < 0 And support.WallIndex >= 0 Then
                    angle = AngleTextBox.Text

                    If (Math.Round(Math.Abs(Math.Cos(angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))), 3) < BinaryResources.GetDouble(9)) Then
                        angle = BinaryResources.GetDouble(466)
                    End If
                End If
                If FixedCheckBox.Checked = True And LeftOffsetTextBox.Enabled = True Then
                    If _sectionIndex >= 0 Then

                        lFree = BinaryResources.GetDouble(11) * (CountryLookup.Project3D.DesignSections(_sectionIndex).GroundProfile.Xmax - (CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex).MyWall.X + CountryLookup.Project3D.DesignSections(_sectionIndex).Walls(_currentSettings.WallIndex).MyWall.WallWidth))

                    End If
                End If

            ' Type 4 takes all four values from constants. Type 5 takes angle and spacing from the
            ' text boxes. Type 6 switches to a second angle constant only when the angle box
            ' matches a decoded marker string.
            Case 4
                lFree = BinaryResources.GetDouble(9)
                lFix = BinaryResources.GetDouble(9)
                angle = BinaryResources.GetDouble(8)
                spacing = BinaryResources.GetDouble(9)
            Case 5
                lFree = BinaryResources.GetDouble(9)
                lFix = BinaryResources.GetDouble(9)

                angle = AngleTextBox.Text

                spacing = STextBox.Text
            Case 6
                lFree = BinaryResources.GetDouble(9)
                lFix = BinaryResources.GetDouble(9)
                angle = BinaryResources.GetDouble(8)
                If AngleTextBox.Text = TextDecoder.Decode("", 63133) Then
                    angle = BinaryResources.GetDouble(90)
                End If
                spacing = BinaryResources.GetDouble(9)
            Case 7

                lFree = LeftOffsetTextBox.Text
                lFix = LfixTextBox.Text

                angle = AngleTextBox.Text


                spacing = STextBox.Text
                'get angle at support
                support.Footing.Element.MyPile.X = support.BaseOffset
                support.Footing.Element.MyPile.Z = support.Elevation
                support.Angle = angle
                support.Footing.Element.MyPile.Angle = support.Angle
                'get length at support

                support.Footing.Element.MyPile.Li(0).Lf = support.Lfix + support.Lfree
                support.Footing.Element.MyPile.Lfree = lFree
                support.Footing.Element.MyPile.Lfix = lFix
                support.Footing.Element.MyPile.Index = support.Index

        End Select
        ' These fields are written for every type after the type-specific values are settled.
        support.AnglePlane = ValueTextBox.Text
        support.kROT = KeyInputTwo.Text
        support.TranslationalStiffness = KeyInputOne.Text
        support.FSP_MAX = KUnitTextBox.Text
        support.FSP_MIN = ElplTextBox.Text
        support.Lfree = lFree
        support.Lfix = lFix
        support.Angle = angle
        support.Spacing = spacing
        support.BaseOffset = RtWallBox.Text
        support.Elevation = ZTextBox.Text
        support.UseElastoPlastic = NonLinearCheckBox.Checked
        support.BetaTemp = AdjustNoteTextBox.Text

        support.UseMaterialStiff = ElplUseMaterialCheckBox.Checked
        support.ELPL_stiff = KTextBox.Text


        ' This value goes into _currentSettings, not into support.
        _currentSettings.MomentEffective = DepthNumericUpDown.Value



        '-------- Set Flags for Auto Strut Length Adjustment To All Stages 

        If _sectionIndex >= 0 Then
            Dim stageCount As Int32 = CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages
            For i = 0 To stageCount
                support.AutoLength(i) = FixedCheckBox.Checked
            Next

        End If

        ' Prestress is read once. A bad value throws before any per-stage arrays are written.
        Dim prestress As Double = PrestressTextBox2.Text
        ' The three radio options are separate Ifs: the current stage only, an explicit stage
        ' range, or every stage.
        If AltRadioButton.Checked = True Then
            support.IsPrestressed(stage) = AdjustPrestressCheckBox.Checked
            support.Prestress(stage) = prestress
            ' If a per-stage array is too short, the catch resizes it and retries. The catch
            ' resizes only LiveLoads, ThermalE, PaccidentH, PaccidentY and Temperature to the
            ' stage count, so IsPrestressed, Prestress and TreatSlabAsPlug must already be large
            ' enough.
            Try
                support.LiveLoads(stage) = PrestressTextBox.Text
                support.ThermalE(stage) = NameTextBox.Text
                support.Temperature(stage) = AdjustTextBox.Text
                support.PaccidentY(stage) = StiffnessNoteTextBox.Text
                support.PaccidentH(stage) = StiffnessTextBox.Text
            Catch ex As Exception
                Dim stageCount As Int32
                If _sectionIndex >= 0 Then
                    stageCount = CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages
                Else
                    ' Without a design section, the array size is taken from IsActive's upper
                    ' bound.
                    stageCount = support.IsActive.GetUpperBound(0)
                End If
                ReDim Preserve support.LiveLoads(stageCount), support.ThermalE(stageCount), support.PaccidentH(stageCount), support.PaccidentY(stageCount), support.Temperature(stageCount)
                support.LiveLoads(stage) = PrestressTextBox.Text
                support.ThermalE(stage) = NameTextBox.Text
                support.Temperature(stage) = AdjustTextBox.Text
                support.PaccidentY(stage) = StiffnessNoteTextBox.Text
                support.PaccidentH(stage) = StiffnessTextBox.Text
            End Try

            support.TreatSlabAsPlug(stage) = TreatAsBaseSlabCheck.Checked
        End If

        If PrestFromToRadioButton.Checked = True Then

            ' Int rounds down, so "2.7" gives stage 2. The range is inclusive. IsPrestressed is
            ' set only at fromStage, and it is set even when fromStage exceeds toStage and the
            ' loop runs zero times.
            Dim fromStage As Int32 = Int(MinStageBox.Text)
            Dim toStage As Int32 = Int(MaxStageBox.Text)
            support.IsPrestressed(fromStage) = AdjustPrestressCheckBox.Checked

            For i = fromStage To toStage
                support.Prestress(i) = prestress
                Try
                    support.LiveLoads(i) = PrestressTextBox.Text
                    support.ThermalE(i) = NameTextBox.Text
                    support.TreatSlabAsPlug(i) = TreatAsBaseSlabCheck.Checked
                    support.Temperature(i) = AdjustTextBox.Text
                    support.PaccidentY(i) = StiffnessNoteTextBox.Text
                    support.PaccidentH(i) = StiffnessTextBox.Text

                Catch ex As Exception
                    Dim stageCount As Int32
                    If _sectionIndex >= 0 Then
                        stageCount = CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages
                    Else
                        stageCount = support.IsActive.GetUpperBound(0)
                    End If
                    ReDim Preserve support.LiveLoads(stageCount), support.ThermalE(stageCount), support.PaccidentH(stageCount), support.PaccidentY(stageCount), support.Temperature(stageCount)
                    support.LiveLoads(i) = PrestressTextBox.Text
                    support.ThermalE(i) = NameTextBox.Text
                    support.TreatSlabAsPlug(i) = TreatAsBaseSlabCheck.Checked
                    support.Temperature(i) = AdjustTextBox.Text
                    support.PaccidentY(i) = StiffnessNoteTextBox.Text
                    support.PaccidentH(i) = StiffnessTextBox.Text

                End Try
            Next
        End If

        If PrestressRadioButton.Checked = True Then
            ' Walks every stage of IsActive. iA is a Boolean flag that marks only the first active
            ' stage as prestressed; for example, IsActive = {False, True, True} sets
            ' IsPrestressed(1), while all three stages get the prestress value.
            Dim j1 As Int32 = 0
            Dim j2 As Int32 = support.IsActive.GetUpperBound(0)
            Dim iA As Boolean = 0
            For i = j1 To j2
                If iA = 0 And support.IsActive(i) Then
                    support.IsPrestressed(i) = AdjustPrestressCheckBox.Checked
                    iA = 1
                    support.Prestress(i) = prestress
                Else
                    support.Prestress(i) = prestress
                End If

                Try
                    support.LiveLoads(i) = PrestressTextBox.Text
                    support.ThermalE(i) = NameTextBox.Text
                    support.Temperature(i) = AdjustTextBox.Text
                    support.TreatSlabAsPlug(i) = TreatAsBaseSlabCheck.Checked
                    support.PaccidentY(i) = StiffnessNoteTextBox.Text
                    support.PaccidentH(i) = StiffnessTextBox.Text
                Catch ex As Exception
                    Dim stageCount As Int32
                    If _sectionIndex >= 0 Then
                        stageCount = CountryLookup.Project3D.DesignSections(_sectionIndex).Nstages
                    Else
                        stageCount = support.IsActive.GetUpperBound(0)
                    End If
                    ReDim Preserve support.LiveLoads(stageCount), support.ThermalE(stageCount), support.PaccidentH(stageCount), support.PaccidentY(stageCount), support.Temperature(stageCount)
                    support.LiveLoads(i) = PrestressTextBox.Text
                    support.ThermalE(i) = NameTextBox.Text
                    support.Temperature(i) = AdjustTextBox.Text
                    support.TreatSlabAsPlug(i) = TreatAsBaseSlabCheck.Checked
                    support.PaccidentY(i) = StiffnessNoteTextBox.Text
                    support.PaccidentH(i) = StiffnessTextBox.Text
                End Try
            Next
        End If
        ' Copies the live load to every stage. Any exception is swallowed, so stages after a
        ' failure keep their previous values.
        If FirstOptionCheckBox.Checked = True Then

            Try

                For i = 0 To support.IsActive.GetUpperBound(0)
                    support.LiveLoads(i) = PrestressTextBox.Text

                Next

            Catch ex As Exception

            End Try

        End If
        ' ----- Custom Unbraced

        If ForceCheckBox.Checked Then
            ' The custom unbraced flag is stored as 1 or 0 rather than as a Boolean.
            support.UseCustomUnbraced = 1
        Else
            support.UseCustomUnbraced = 0
        End If

        ' For type 3, any stage whose plug flag differs from the checkbox triggers a prompt. A Yes
        ' applies the checkbox to all stages, so no further prompts follow. A No leaves the flags
        ' as they are, and the prompt repeats at the next differing stage.
        If support.Type = 3 Then
            For i = 0 To support.IsActive.GetUpperBound(0)
                If Not (support.TreatSlabAsPlug(i) = TreatAsBaseSlabCheck.Checked) Then
                    Dim message As String = Language.Data1_LANG_ID_DATA_169
                    If TreatAsBaseSlabCheck.Checked Then
                        message = message & Language.Data1_LANG_ID_DATA_141
                    Else
                        message = message & Language.Data1_LANG_ID_DATA_142
                    End If
                    If MsgBox(message, MsgBoxStyle.YesNo, Language.Data1_LANG_ID_DATA_168) = MsgBoxResult.Yes Then
                        For j = 0 To support.IsActive.GetUpperBound(0)
                            support.TreatSlabAsPlug(j) = TreatAsBaseSlabCheck.Checked
                        Next
                    End If
                End If
            Next
        End If

        support.MatType = MatTypeComboBox.SelectedIndex
        support.MatIndex = ElplMatIndexComboBox.SelectedIndex
        support.LuH = LuHTextBox.Text
        support.LuV = LuVTextBox.Text
        support.Rfix = RfixTextBox.Text
        ' Only combo index 1 marks the support permanent; every other index, including -1, clears
        ' it.
        If ChangeTypeComboBox.SelectedIndex = 1 Then
            support.IsPermanent = True
        Else
            support.IsPermanent = False
        End If

        support.IsConnectedToHeelBlock = ConnectToHeelBlockCheckBox.Checked
        support.HeelBlockConnectionIndex = HeelBlockComboBox.SelectedIndex


        support.IncludeSecondaryPY = SecondaryPyCheck.Checked
        support.StiffAdjustPercent = MiddleTextBox.Text
        ' One constant stiffness percentage is replaced by another constant.
        If support.StiffAdjustPercent = BinaryResources.GetDouble(8) Then support.StiffAdjustPercent = BinaryResources.GetDouble(87)
        support.ShareReactionload = ShareLoadCheck.Checked
        ' Shifted down by one, so the first combo entry stores -1.
        support.SharedSupportIndex = ExtraComboBox.SelectedIndex - 1

        support.BaseSpringMethod = BaseReactionCombo.SelectedIndex
        support.BaseSubgradeReaction = NameTextBox2.Text


        'Heel block pile
        support.Footing.Element.MyPile.Type = 0
        ' The stored install method is one above the combo index, so index 0 becomes 1.
        support.Footing.Element.MyPile.PileInstallMethod = PileTypeCombo.SelectedIndex + 1
        support.Footing.Element.MyPile.PrecastTypeDriven = ReactionTypeCombo.SelectedIndex
        support.Footing.Element.MyPile.PileTipPlugCondition = 0
        If ReactionCheckBox.Checked Then support.Footing.Element.MyPile.PileTipPlugCondition = 1
        UnitConversions.GetTextBox(PileTextBox, BinaryResources.GetDouble(8), 1, support.AnchorLimit, 1)


        ' A type 8 support widens its spacing to at least the bearing plate width in project
        ' units, and sets AnchorLimit to that width. For example, width 0.4 with factor 1 and
        ' spacing 0.3 give spacing 0.4 and AnchorLimit 0.4.
        If support.Type = 8 Then
            Dim blockWidth As Double = CountryLookup.Project3D.BearingPlates(support.Index).Width * CountryLookup.Project3D.GeneralInfo.UnitFactor
            support.Spacing = Math.Max(blockWidth, support.Spacing)
            support.AnchorLimit = blockWidth
        End If

        ' For every type, AnchorLimit ends no larger than Spacing; for example 1.2 and 0.9 give
        ' 0.9. This must follow the type 8 widening, so the cap uses the final spacing.
        support.AnchorLimit = Math.Min(support.AnchorLimit, support.Spacing)

        support.MinEccentricity = FooterTextBox.Text
        support.MinEccentricityY = SuffixTextBox.Text

        ' The connection values are stored last and nothing else in this method depends on them.
        support.MSE_ConnectionPercent = StrengthNoteTextBox.Text
        support.MSE_ConnectionStrengthUser = StrengthTextBox.Text
        support.MSE_ConnectionStrengthType = ConnectStrengthTypeCombo.SelectedIndex

    End Sub




End Class
