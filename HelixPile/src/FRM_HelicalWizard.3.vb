Imports Elegant.Ui

Partial Public Class FRM_HelicalWizard
    Inherits Form

    ''' <summary>
    ''' Opens the section editor on the selected helical section. A SelectedIndex of -1 (nothing
    ''' selected) is clamped to 0, so the first entry in _items is edited. The combo text and
    ''' section data are refreshed only when the editor returns values, but the ideal flag and the
    ''' drawing refresh are set either way.
    ''' </summary>
    Private Sub LaunchHelicalEdit()
        Dim h As Integer = PileSectionComboBox.SelectedIndex
        h = Math.Max(h, 0)
        Dim FRM As New FRM_Helical(0, 0, Me._items(h))
        If FRM.GetValues Then
            ' The combo entry is replaced by the name string, so a name changed in FRM_Helical
            ' shows at once in the list.
            Me.PileSectionComboBox.Items(h) = _items(h).Name
            Me.UpdateHelicalSectionData(Me._items(h))
        End If

        _idealSelected = True
        UpdatePileSecDrawing()
    End Sub
    Private Sub BTN_DataBase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataBaseButton.Click
        ' An empty base path makes OpenStandardManufacturer start from the project folder itself
        ' rather than from a manufacturer sub-folder.
        Dim BasePath As String = ""
        Me.OpenStandardManufacturer(BasePath)
        _idealSelected = True
    End Sub
    Private Sub BTN_Magnum_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MagnumButton.Click
        Dim BasePath As String = "\Config\Standard_Manufacturers\HELICAL\Round\Plate_Type"
        Me.OpenStandardManufacturer(BasePath)
        _idealSelected = True
    End Sub
    ''' <summary>
    ''' Unlike the other manufacturer buttons, this handler leaves _idealSelected unchanged.
    ''' </summary>
    Private Sub BTN_RamJack_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RamJackButton.Click
        Dim BasePath As String = "\Config\Standard_Manufacturers\HELICAL\Tubular_Steel"
        Me.OpenStandardManufacturer(BasePath)
    End Sub
    Private Sub BTN_CHANCE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChanceButton.Click
        Dim BasePath As String = "\Config\Standard_Manufacturers\HELICAL\Round\Bell_Curve_Shape"
        Me.OpenStandardManufacturer(BasePath)
        _idealSelected = True
    End Sub
    Private Sub CBX_PILE_SECTION_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PileSectionComboBox.SelectedIndexChanged
        Dim h As Integer = Me.PileSectionComboBox.SelectedIndex
        ' SelectedIndex is -1 while the list is empty or being cleared. Returning here keeps
        ' _items from being indexed with -1.
        If h < 0 Then Exit Sub
        UpdateHelicalSectionData(Me._items(h))
    End Sub

    Private Sub CHK_IncludeCorrosion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IncludeCorrosionCheck.CheckedChanged
        ShapePanel.Visible = IncludeCorrosionCheck.Checked
    End Sub

    ''' <summary>
    ''' Only a section of type 0 is converted to type 1. It loses its external pipe, and the user is
    ''' offered a property reset. A section of any other type is left as it is. A section must be
    ''' selected, since the index is used without a check.
    ''' </summary>
    Private Sub RB_TYPE_SQUARE_SHAFT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypeSquareShaftRadio.Click
        Dim h As Integer = Me.PileSectionComboBox.SelectedIndex

        If Me._items(h).SectionType = 0 Then
            Me._items(h).SectionType = 1
            Me._items(h).HasExternalPipe = False
            AskResetPileProp()
        End If

        ' The grout panels follow the square-grouted option, so choosing the square shaft hides
        ' them.
        MainPanel2.Visible = SquareGroutedRadio.Checked
        SecondaryPanel.Visible = SquareGroutedRadio.Checked


    End Sub

    Private Sub RB_TYPE_PIPE_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TypePipeRadio.Click
        Dim h As Integer = Me.PileSectionComboBox.SelectedIndex
        ' For a section of type 1, the comparison SectionType = 0 is False and CInt gives 0, so
        ' the section becomes type 0 and drops its external pipe before the reset offer.
        If Me._items(h).SectionType = 1 Or Me._items(h).SectionType = BinaryResources.GetInt(3) Then
            Me._items(h).SectionType = CInt(Me._items(h).SectionType = 0)
            Me._items(h).HasExternalPipe = False
            AskResetPileProp()
        End If

        MainPanel2.Visible = SquareGroutedRadio.Checked
        SecondaryPanel.Visible = SquareGroutedRadio.Checked


    End Sub

    Private Sub RB_SQUARE_GROUTED_CLick(ByVal sender As Object, ByVal e As System.EventArgs) Handles SquareGroutedRadio.Click
        Dim h As Integer = Me.PileSectionComboBox.SelectedIndex
        ' A section of type 0, or of the constant type compared here, becomes type 1, loses its
        ' external pipe and triggers the reset offer.
        If Me._items(h).SectionType = 0 Or Me._items(h).SectionType = BinaryResources.GetInt(3) Then
            Me._items(h).SectionType = 1
            Me._items(h).HasExternalPipe = False
            AskResetPileProp()
        End If

        MainPanel2.Visible = SquareGroutedRadio.Checked
        SecondaryPanel.Visible = SquareGroutedRadio.Checked

    End Sub

    ''' <summary>
    ''' The outer pipe sizes and the external length are stored only while this option is checked.
    ''' CDbl throws on non-numeric text, so an invalid entry ends the click before the panel
    ''' visibility is updated.
    ''' </summary>
    Private Sub RB_PIPE_SQUARE_GROUTED_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeSquareGroutedRadio.Click
        Dim h As Integer = Me.PileSectionComboBox.SelectedIndex
        If PipeSquareGroutedRadio.Checked Then
            Me._items(h).HasExternalPipe = True
            Me._items(h).ExternalPipe.Dp = CDbl(LengthTextBox.Text)
            Me._items(h).ExternalPipe.Tp = CDbl(DiameterTextBox.Text)
            Me._settingsSource.MyPile.Lexternal = CDbl(DescriptionTextBox.Text)
        End If

        MainPanel2.Visible = SquareGroutedRadio.Checked
        SecondaryPanel.Visible = SquareGroutedRadio.Checked


    End Sub
    Private Sub RB_PIPE_SQUARE_GROUTED_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeSquareGroutedRadio.CheckedChanged

        ' CheckedChanged fires on both check and uncheck, so these two panels follow the option in
        ' either direction.
        SummaryPanel.Visible = PipeSquareGroutedRadio.Checked
        SixthPanel.Visible = PipeSquareGroutedRadio.Checked
    End Sub
    Private Sub AskResetPileProp()
        ' Declining keeps any steel properties the user edited. Accepting rebuilds them from the
        ' section geometry and reloads the display. It uses the selected index without a range
        ' check, so callers reach it only while a section is selected.
        Dim h As Integer = Me.PileSectionComboBox.SelectedIndex

        If MsgBox("Do You want to reset the steel section propertis?" & vbCrLf &
                  "Pile Steel section will be updated according to the pile geometries." & vbCrLf &
                  "User Changes will be Overridden", CType(BinaryResources.GetInt(15), MsgBoxStyle), "Attention") = BinaryResources.GetInt(17) Then

            Me._items(h).RecalculateBasicProperties()
            UpdateHelicalSectionData(Me._items(h))

            MsgBox("Please proceed to the Anchor Tab page and define the Expected Ultimate STR and Shear for the Connection.", vbOKOnly, UnitConversions.AppTitle & TextDecoder.Decode("", 62917))
        End If


    End Sub

    Private Sub RB_PIPE_GROUTED_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PipeGroutedRadioButton.Click
        Dim h As Integer = Me.PileSectionComboBox.SelectedIndex
        ' Converts a type-1 section, or one of the constant type, to type 0. Unlike the other
        ' conversions, it leaves HasExternalPipe untouched.
        If Me._items(h).SectionType = 1 Or Me._items(h).SectionType = BinaryResources.GetInt(3) Then
            Me._items(h).SectionType = 0
            AskResetPileProp()
        End If

        MainPanel2.Visible = PipeGroutedRadioButton.Checked
        SecondaryPanel.Visible = PipeGroutedRadioButton.Checked

    End Sub
    Private Sub CBX_ProtectType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProtectTypeComboBox.SelectedIndexChanged
        ' Shape details are shown only for the first protection type.
        If ProtectTypeComboBox.SelectedIndex = 0 Then
            ShapeDetailsGroup.Visible = True
        Else
            ShapeDetailsGroup.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Copies every wizard setting into xx in this order: project text, helical catalogue, one wall
    ''' with NumStages + 1 stages, and a single pile in Anchors3(0) with its lengths and grout. Then
    ''' come loads, per-stage analysis options, code factors, settlement criteria and cone options.
    ''' Each CDbl on a text box throws on non-numeric text, and nothing here catches it, so a bad
    ''' entry leaves xx partly updated.
    ''' </summary>
    Private Sub SetWizardDesignSection(ByRef xx As SummaryTableBuilder.DesignSection)

        Dim h As Integer
        Dim oGrout_Is_Rigid As Boolean = False
        Dim cd As ProjectInfoHelper.ProjectInfo2 = CountryLookup.GeneralInfo()

        ' Writes the wizard's comment, remark, keyword and reference texts into cd and into the
        ' project before any design values are set.
        GetProjectInfo(cd)


        If PipeSquareGroutedRadio.Checked Then
            Dim j As Integer = Me.PileSectionComboBox.SelectedIndex
            Me._items(j).HasExternalPipe = True
            Me._items(j).ExternalPipe.Dp = CDbl(LengthTextBox.Text)
            Me._items(j).ExternalPipe.Tp = CDbl(DiameterTextBox.Text)
            ' After the selected section takes the pipe sizes, external pipe properties are
            ' recomputed for each entry in _items, not only for the selected one.
            For h = 0 To Me._items.GetUpperBound(0)
                Me._items(h).RecalculateExternalPipeBasicProperties()

            Next

        End If

        ' _items is passed to Copy together with the shared HelicalAnchors array. The grout
        ' diameter step later reads HelicalAnchors at the pile's Index, so this call must come
        ' first.
        MOD_Helical.Helical_Anchor.Copy(Me._items, CountryLookup.HelicalAnchors())


        ' The combo is zero-based, and boring lookups here use BoringIndex directly, so the first
        ' combo entry (0) selects boring 1.
        xx.BoringIndex = CorrosionTypeCombo.SelectedIndex + 1
        xx.UseCustomLineMode = False

        Dim NumStages As Integer = 0
        Dim AxialLoad = CDbl(ExaminationTextBox.Text)
        Dim LateralLoad = CDbl(ExaminationValueTextBox.Text)
        Dim RestrLength = CDbl(LoadTextBox.Text)

        ' A second stage is created only when the lateral load differs from the constant compared
        ' here. NumStages is an upper bound, so the loops over 0 To NumStages cover one or two
        ' stages.
        If LateralLoad <> BinaryResources.GetDouble(8) Then NumStages = 1


        xx.SetNumberOfWalls(0)


        ' The staging arrays are sized to upper bound NumStages before the loops below index them.
        xx.RedimPreserveStaging(NumStages)

        For h = 0 To NumStages
            ' Existing stages are reused, but their left ground surface is always rebuilt.
            If xx.Walls(0).Stages(h) Is Nothing Then xx.Walls(0).Stages(h) = New StageListHelpers.StageSettings
            xx.Walls(0).Stages(h).LeftSurface = New GraphDrawing2.DataPoint(BinaryResources.GetInt(3) - 1) {}

            ' Points 0 and 1 form a level ground line across the project width, at the boring's
            ' EL(1) elevation.
            xx.Walls(0).Stages(h).LeftSurface(0).X = xx.ProjectInfo.Left
            xx.Walls(0).Stages(h).LeftSurface(1).X = xx.ProjectInfo.Right
            xx.Walls(0).Stages(h).LeftSurface(0).Y = CountryLookup.Project3D.Borings(xx.BoringIndex).EL(1)
            xx.Walls(0).Stages(h).LeftSurface(1).Y = xx.Walls(0).Stages(h).LeftSurface(0).Y


        Next

        ' Guarantees the single pile that every following step addresses as Anchors3(0).
        If xx.Anchors3.Count = 0 Then xx.Anchors3.Add(New MOD_PileClass.Pile)
        xx.Anchors3(0).MyPile.Redim_Support_Nstages(NumStages)
        xx.Anchors3(0).Redim_ResultsNstages(NumStages, True)

        For h = 0 To NumStages
            xx.Anchors3(0).MyPile.IsActive(h) = True
        Next
        ' The fixed length is the typed value. With automatic depth it instead comes from the
        ' depth spinner, scaled by a ratio of two constants and rounded to a whole number.
        Dim Lfix = CDbl(PipeNameTextBox.Text)

        If AutoDepthRadio.Checked Then
            Lfix = Convert.ToDouble(DepthUpDown.Value)
            Lfix = Math.Round(Lfix * BinaryResources.GetDouble(11) / BinaryResources.GetDouble(43), 0)
        End If

        Dim Lfree = CDbl(SixthTextBox.Text)
        xx.Anchors3(0).MyPile.Lfree = Lfree
        xx.Anchors3(0).MyPile.Lfix = Lfix
        xx.Anchors3(0).MyPile.Lfix = xx.Anchors3(0).Lfix - Lfree 'porque el programa manda la longitud de barreno en total
        ' The minimum fixed length is one constant for unit system 0 and another for any higher
        ' unit system.
        Dim mind = BinaryResources.GetDouble(60)
        If CountryLookup.GeneralInfo().UnitSystem > 0 Then mind = BinaryResources.GetDouble(83)
        ' If the fixed length is below the minimum m, it is raised to m. The free length then
        ' becomes the entered fixed length minus m, floored at a constant. For example, an entered
        ' 10 gives a free length of 10 - m before the floor.
        If xx.Anchors3(0).Lfix < mind Then

            xx.Anchors3(0).MyPile.Lfix = mind
            xx.Anchors3(0).MyPile.Lfree = Lfix
            xx.Anchors3(0).MyPile.Lfree -= mind
            xx.Anchors3(0).MyPile.Lfree = Math.Max(xx.Anchors3(0).Lfree, BinaryResources.GetDouble(17))

        End If


        ' Index ties the pile to the same position in HelicalAnchors, which the grout diameter
        ' check reads below.
        xx.Anchors3(0).MyPile.Index = PileSectionComboBox.SelectedIndex
        ' The unbraced length defaults to the free length and is replaced by the typed value only
        ' when the user box is ticked.
        xx.Anchors3(0).MyPile.LuV = Lfree
        xx.Anchors3(0).MyPile.UseCustomUnbraced = UserUnbracedCheckBox.Checked
        If UserUnbracedCheckBox.Checked Then
            xx.Anchors3(0).MyPile.LuV = CDbl(FifthTextBox.Text)
        End If

        ' Corrosion protection counts only when design life is examined. Otherwise protection is
        ' off and the galvanizing thickness is reset to a constant.
        If ExamineCorrosionCheckBox.Checked Then
            xx.Anchors3(0).MyPile.UseProtection = IncludeCorrosionCheck.Checked
            If IncludeCorrosionCheck.Checked Then
                xx.Anchors3(0).MyPile.Tgalvanize = CDbl(ShapeTextBox.Text)
            End If
        Else
            xx.Anchors3(0).MyPile.UseProtection = False
            xx.Anchors3(0).MyPile.Tgalvanize = BinaryResources.GetDouble(8)
        End If

        xx.Anchors3(0).MyPile.kUnbraced = BinaryResources.GetDouble(9)

        xx.Anchors3(0).MyPile.IncludeShaftFriction = False

        ' Shaft friction is included on the pile for every shaft type except the square shaft.
        If Not TypeSquareShaftRadio.Checked Then xx.Anchors3(0).MyPile.IncludeShaftFriction = True
        xx.Anchors3(0).MyPile.ShaftIsGrouted = False
        xx.Anchors3(0).MyPile.Z = CountryLookup.Project3D.Borings(xx.BoringIndex).EL(1)
        xx.Anchors3(0).MyPile.X = BinaryResources.GetDouble(8)

        xx.Anchors3(0).MyPile.ShaftGroutLimitLength = False

        ' For a non-helical pile, the checked type builds its section into NonHelicalSections.
        ' This can also enlarge the ProjectInfo extents, which are copied into Geometry further
        ' down.
        If HelicalPileRadio2.Checked = False Then WizardpileNH(xx.Anchors3(0).MyPile, CountryLookup.NonHelicalSections(), xx)


        If OptionCheckBox.Checked Then
            xx.Anchors3(0).MyPile.PileTipPlugCondition = 1
        Else
            xx.Anchors3(0).MyPile.PileTipPlugCondition = 0
        End If


        ' The first CPT combo entry maps to -1, so entry k selects record k - 1.
        xx.CPTindex = CmbCptList.SelectedIndex - 1

        If HelicalPileRadio2.Checked Then

            xx.Anchors3(0).MyPile.GeneralType = 1

            ' For grouted shafts, the grout diameter cannot fall below the catalogue shaft Dp: an
            ' entry of 4 against a Dp of 6 gives 6. The length is then resplit. The free part
            ' becomes the unit-dependent ofix, and the fixed part becomes Anchors3(0).Lfree + Lfix
            ' - ofix. A sum of 15 therefore splits into 15 - ofix and ofix.
            If SquareGroutedRadio.Checked Or PipeGroutedRadioButton.Checked Then
                Dim ofix = BinaryResources.GetDouble(11)
                If CountryLookup.GeneralInfo().UnitSystem > 0 Then ofix = BinaryResources.GetDouble(17)
                xx.Anchors3(0).MyPile.ShaftIsGrouted = True
                xx.Anchors3(0).MyPile.ShaftGroutDiameter = CDbl(SecondaryTextBox.Text)
                xx.Anchors3(0).MyPile.ShaftGroutDiameter = Math.Max(xx.Anchors3(0).MyPile.ShaftGroutDiameter, CountryLookup.HelicalAnchors(xx.Anchors3(0).MyPile.Index).Dp)
                xx.Anchors3(0).MyPile.ShaftGroutLimitLength = True
                xx.Anchors3(0).MyPile.ShaftGrout_Offset = CDbl(FourthTextBox.Text)


                xx.Anchors3(0).MyPile.Lfix = (xx.Anchors3(0).Lfree + xx.Anchors3(0).Lfix) - ofix
                xx.Anchors3(0).MyPile.Lfree = ofix

            End If

            ' The external-pipe option uses the same resplit as grout, but it marks the shaft as
            ' ungrouted and takes the external length from its text box.
            If PipeSquareGroutedRadio.Checked Then
                Dim ofix = BinaryResources.GetDouble(11)
                If CountryLookup.GeneralInfo().UnitSystem > 0 Then ofix = BinaryResources.GetDouble(17)
                xx.Anchors3(0).MyPile.Lexternal = CDbl(DescriptionTextBox.Text)
                xx.Anchors3(0).MyPile.ShaftIsGrouted = False
                xx.Anchors3(0).MyPile.Lfix = xx.Anchors3(0).Lfree + xx.Anchors3(0).Lfix - ofix
                xx.Anchors3(0).MyPile.Lfree = ofix

            End If

        End If


        ' The water level sits the entered depth below the pile Z, with the same value in every
        ' stage.
        Dim z = xx.Anchors3(0).Z - CDbl(ThirdTextBox.Text)
        For h = 0 To NumStages

            xx.Walls(0).Stages(h).WaterData.Z = z

        Next

        ' ResetLoad runs after all lengths are final and receives the stage count, so the loads
        ' match the stages built above.
        xx.Anchors3(0).ResetLoad(NumStages, AxialLoad, RestrLength, LateralLoad)

        ' Default multipliers apply only when an SPT record (combo index above 0) is chosen and
        ' the code box is ticked.
        Dim InsertDefaultCodeMultipliers As Boolean = False
        If CmbSpts.SelectedIndex > 0 Then
            If CodeCheckBox.Checked Then
                InsertDefaultCodeMultipliers = True
            End If
        End If
        Dim spt = 0
        xx.Stages(NumStages).Mult_Codes(0)

        xx.IncludeInReport = True

        ' Each stage gets a new Helical_Analysis_Settings built from the current general info, so
        ' any settings it held before are replaced.
        For h = 0 To NumStages
            xx.Walls(0).Stages(h).RightSurface = Nothing
            xx.Walls(0).Stages(h).Name = My.Resources.S_StageNamemini & CStr(h)
            cd = CountryLookup.GeneralInfo()
            xx.Walls(0).Stages(h).GeneralInfo = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(cd)
            xx.Walls(0).Stages(h).GeneralInfo.PerformDepthAnalysis = AutoDepthRadio.Checked
            xx.Walls(0).Stages(h).GeneralInfo.PerformSettlementAnalysis = EstimatePyCheckBox.Checked
            xx.Walls(0).Stages(h).GeneralInfo.ExamineDesignLife = ExamineCorrosionCheckBox.Checked
            xx.Walls(0).Stages(h).GeneralInfo.TimeDesign = CDbl(CodeTextBox.Text)
            xx.Walls(0).Stages(h).GeneralInfo.CorrosionApproach = CodeComboBox.SelectedIndex

            xx.Walls(0).Stages(h).GeneralInfo.ConsiderDisturbanceEffects = ConsiderDisturbanceEffectsCheckBox.Checked

            xx.Walls(0).Stages(h).GeneralInfo.ConsiderUnbracedLength = True
            xx.Walls(0).Stages(h).GeneralInfo.IncludeShaftFriction = SecondCheckBox.Checked
            ' The external-pipe option forces shaft friction on here, but the grout loop further
            ' down writes this stage flag again.
            If PipeSquareGroutedRadio.Checked Then xx.Walls(0).Stages(h).GeneralInfo.IncludeShaftFriction = True
            xx.Walls(0).Stages(h).GeneralInfo.Shaft_Friction_Method = CfaTypeCombo.SelectedIndex
            xx.Walls(0).Stages(h).GeneralInfo.UseShaftDisturbanceFactor = False
            xx.Walls(0).Stages(h).GeneralInfo.ShaftDistrurbanceFactor = BinaryResources.GetDouble(9)

            xx.Walls(0).Stages(h).GeneralInfo.MyTB.Adhesion_Mode = OffsetComboBox.SelectedIndex

            xx.Walls(0).Stages(h).GeneralInfo.RiskSettings.RiskMethod = CmbRiskBased.SelectedIndex

            xx.Walls(0).Stages(h).IncludeInReport = True


            xx.Walls(0).Stages(h).GeneralInfo.PileSTRcode = PipeMaterialCombo.SelectedIndex - 1
            xx.Walls(0).Stages(h).GeneralInfo.Use_AdditionalMultipliersOnShaft = False
            xx.Walls(0).Stages(h).GeneralInfo.MULT_Shaft_Cohesion = BinaryResources.GetDouble(9)
            xx.Walls(0).Stages(h).GeneralInfo.MULT_Shaft_Friction = BinaryResources.GetDouble(9)
            xx.Walls(0).Stages(h).GeneralInfo.BearingCapacityFormulation = Me.FormulationCombo.SelectedIndex


            xx.Walls(0).Stages(h).GeneralInfo.BearingCapEquation = Me.ConeTypeCombo.SelectedIndex
            xx.Walls(0).Stages(h).GeneralInfo.Settlement_EXP_Rf = BinaryResources.GetDouble(247)
            If AutoDepthRadio.Checked Then
                xx.Walls(0).Stages(h).GeneralInfo.DeltaDepth = Convert.ToDouble(WidthUpDown.Value)
                xx.Walls(0).Stages(h).GeneralInfo.MaxDepth = Convert.ToDouble(DepthUpDown.Value)
            Else
                xx.Walls(0).Stages(h).GeneralInfo.DeltaDepth = Convert.ToDouble(WidthUpDown.Value)
                xx.Walls(0).Stages(h).GeneralInfo.MaxDepth = Convert.ToDouble(DepthUpDown.Value)
            End If
            ' Uses the same offset as the CPT combo: entry 0 gives -1, meaning no SPT record.
            xx.SPTindex = CmbSpts.SelectedIndex - 1

            ' With default multipliers, E, Su and friction are all taken from SPT, and the bearing
            ' equation is forced to the constant code. Otherwise the equation chosen in the cone
            ' combo is kept. The one exception is when it equals that code: then it takes spt,
            ' which is 0 until an earlier stage sets it.
            If InsertDefaultCodeMultipliers Then

                xx.Walls(0).Stages(h).GeneralInfo.Soil_EstimateE_FromSPT = True
                xx.Walls(0).Stages(h).GeneralInfo.Soil_EstimateSu_FromSPT = True
                xx.Walls(0).Stages(h).GeneralInfo.SoilFrictionFromSPT = BinaryResources.GetInt(3)
                xx.Walls(0).Stages(h).GeneralInfo.BearingCapEquation = BinaryResources.GetInt(3)
            Else
                xx.Walls(0).Stages(h).GeneralInfo.Soil_EstimateE_FromSPT = False
                xx.Walls(0).Stages(h).GeneralInfo.Soil_EstimateSu_FromSPT = False
                xx.Walls(0).Stages(h).GeneralInfo.SoilFrictionFromSPT = 0
                xx.Walls(0).Stages(h).GeneralInfo.SoilFrictionFromSPT = 0
                If xx.Walls(0).Stages(h).GeneralInfo.BearingCapEquation <> BinaryResources.GetInt(3) Then spt = ConeTypeCombo.SelectedIndex
                xx.Walls(0).Stages(h).GeneralInfo.BearingCapEquation = spt


            End If

            xx.Walls(0).Stages(h).GeneralInfo.IncludeTipResistance = True
            xx.Walls(0).Stages(h).GeneralInfo.DefineCapFromSettlement = True
            xx.Walls(0).Stages(h).GeneralInfo.Settlement_Shaft_RM = BinaryResources.GetDouble(15)
            xx.Walls(0).Stages(h).GeneralInfo.Settlement_Shaft_EXP = BinaryResources.GetDouble(9)

            xx.Walls(0).Stages(h).GeneralInfo.LateralAssume.HeadIsFixedForRotation = LoadCheckBox2.Checked
            xx.Walls(0).Stages(h).GeneralInfo.LateralAssume.AnalysisType = 0
            ' Analysis type 1 replaces the default 0 only when LoadCheckBox1 is ticked.
            If LoadCheckBox1.Checked Then
                xx.Walls(0).Stages(h).GeneralInfo.LateralAssume.AnalysisType = 1
            End If

            xx.Walls(0).Stages(h).GeneralInfo.CPT_fsSideMethod = CmbBm.SelectedIndex
            xx.Walls(0).Stages(h).GeneralInfo.CPT_TipMethod = CmbSecond.SelectedIndex
            xx.Walls(0).Stages(h).GeneralInfo.CPT_fs_PercentToUpper = CDbl(MainTextBox.Text)

            xx.Walls(0).Stages(h).GeneralInfo.UseMaximumUpliftQultAsPercentageOfSVE = ChkLimitTension.Checked
            xx.Walls(0).Stages(h).GeneralInfo.PercentMaxUpliftSVE = CDbl(RiskTextBox.Text)
            ' Settlement takes part in optimization exactly when settlement analysis is requested.
            xx.Walls(0).Stages(h).GeneralInfo.Settlement_UseForOptimization = xx.Walls(0).Stages(h).GeneralInfo.PerformSettlementAnalysis
            xx.Walls(0).Stages(h).WaveSettings = New WaveAnalysisModule.WaveAnalysisSettings

        Next

        ' The DCP combo uses the same minus-one offset, so its first entry yields -1.
        xx.DCP_Index = CmbDcp.SelectedIndex - 1

        ' For a non-helical pile, soil bonds are on only when the install method set by the
        ' section builder equals the constant compared here.
        If Not xx.Anchors3(0).IsHelical Then
            If xx.Anchors3(0).MyPile.PileInstallMethod = BinaryResources.GetInt(15) Then

                For h = 0 To xx.Stages.Count - 1
                    xx.Walls(0).Stages(h).GeneralInfo.UseSoilBonds = True
                Next
            Else
                For h = 0 To xx.Stages.Count - 1
                    xx.Walls(0).Stages(h).GeneralInfo.UseSoilBonds = False
                Next
            End If
        End If


        Dim GroutStrength = BinaryResources.GetDouble(88)
        If HelicalPileRadio2.Checked Then
            If TypeSquareShaftRadio.Checked Then
                GroutStrength = BinaryResources.GetDouble(88)
            End If
            ' Every helical shaft other than the square shaft is treated as rigidly grouted.
            If Not TypeSquareShaftRadio.Checked Then
                oGrout_Is_Rigid = True
            End If
        End If

        ' This sets the final value of each stage's IncludeShaftFriction, replacing what the
        ' analysis-options loop wrote.
        For h = 0 To NumStages
            xx.Walls(0).Stages(h).GeneralInfo.Settlement_Aeffect = GroutStrength
            xx.Walls(0).Stages(h).GeneralInfo.IncludeShaftFriction = oGrout_Is_Rigid

        Next
        cd = CountryLookup.GeneralInfo()
        ' The shared SPT analysis and factor table objects are recreated on every call, which
        ' discards their earlier state.
        SptAnalysis.Analysis = New SptAnalysis.SPT_Bearing_Analysis(cd)
        CodeTables.PileHandler = New CodeTables.FactorTable


        ' Plate positions are recomputed only after Lfix and Lfree are final.
        xx.UpdateAllPlatePositions(True)

        Dim CompIndex As Integer = -1
        Dim LRFD_IDX As Integer
        ' A combo index outside 0 to 3 leaves LRFD_IDX at its default of 0.
        Select Case CodeCombo.SelectedIndex
            Case 0
                LRFD_IDX = BinaryResources.GetInt(3)
            Case 1
                LRFD_IDX = 1
            Case 2
                LRFD_IDX = BinaryResources.GetInt(18)
            Case 3
                LRFD_IDX = BinaryResources.GetInt(27)
        End Select


        ' Code settings are passed before the wizard's own factors of safety are written to each
        ' stage below.
        xx.PassStructuralCodeSettingsToDS(LRFD_IDX, True, CompIndex, CountryLookup.Project3D)

        For h = 0 To NumStages


            xx.Walls(0).Stages(h).GeneralInfo.FS_HelicalBearing = CDbl(ProtectionValueTextBox.Text)
            xx.Walls(0).Stages(h).GeneralInfo.FS_HelicalShaft = CDbl(ProtectionTextBox.Text)
            xx.Walls(0).Stages(h).Use_UserTiebackSTRFS = True
            xx.Walls(0).Stages(h).FS_STR_Wall = CDbl(ProtectionNoteTextBox.Text)
            ' The tieback factor is a constant divided by the wall factor, then rounded. This is
            ' Double division, so a wall factor of 0 gives an infinite value rather than an
            ' exception.
            xx.Walls(0).Stages(h).FS_TiebackSTR = Math.Round(BinaryResources.GetDouble(9) / xx.Walls(0).Stages(h).FS_STR_Wall, BinaryResources.GetInt(15))

        Next


        ' Geometry takes the project extents, including any enlargement made by WizardpileNH,
        ' before loads are calculated on it.
        xx.Geometry.Left = xx.ProjectInfo.Left
        xx.Geometry.Right = xx.ProjectInfo.Right
        xx.Geometry.Top = xx.ProjectInfo.Top
        xx.Geometry.Bottom = xx.ProjectInfo.Bottom

        ' Loads are computed twice, once into MyLoads with -1 and once into myLoadsTrap with 0 as
        ' the second argument.
        xx.Anchors3(0).MyLoads.CalculateAllLoadsAllStages(xx, -1)
        xx.Anchors3(0).myLoadsTrap.CalculateAllLoadsAllStages(xx, 0)


        If EstimatePyCheckBox.Checked Then


            ' The criteria array is resized to the upper bound shown, and entries 0 and 1 are
            ' filled. Entry 0 gets criterion 0, and entry 1 gets the combo index plus one, so the
            ' first combo entry gives criterion 1.
            ReDim Preserve CodeTables.PileSettlementCriteria(BinaryResources.GetInt(3) - 1)
            CodeTables.PileSettlementCriteria(0) = New FailureCriteria.CriterionSettings
            CodeTables.PileSettlementCriteria(0).SetCriteria(0, CountryLookup.Project3D.GeneralInfo.UnitSystem)
            Dim x0 = (FirstComboBox.SelectedIndex + 1)
            CodeTables.PileSettlementCriteria(1) = New FailureCriteria.CriterionSettings
            CodeTables.PileSettlementCriteria(1).SetCriteria(x0, CountryLookup.Project3D.GeneralInfo.UnitSystem)

        End If


        xx.UseCpt = TorqueCheckBox.Checked

        ' Matches the torque list, whose first item is a placeholder: index 0 yields -1 (no
        ' profile), and index k yields profile k - 1.
        xx.TorqueFactorProfile = FactorCombo.SelectedIndex - 1

        xx.ResetLeftRightLimits()

        ' Texas cone use is first cleared for each stage. It is turned back on only when the
        ' selected SPT record is a Texas cone and the cone combo picks a method. Entries 1, 2 and
        ' 3 choose TXdotMethod 0, 1 and the constant code, and entry 3 also turns off rock qu.
        For h = 0 To NumStages
            xx.Walls(0).Stages(h).GeneralInfo.UseTexasDOTcone = False
        Next

        If xx.SPTindex >= 0 Then
            If CountryLookup.Project3D.SptRecords(xx.SPTindex).IsTexasCone Then
                For h = 0 To NumStages
                    Select Case CmbTxCone.SelectedIndex
                        Case -1
                            xx.Walls(0).Stages(h).GeneralInfo.UseTexasDOTcone = False
                        Case 0
                            xx.Walls(0).Stages(h).GeneralInfo.UseTexasDOTcone = False
                        Case 1
                            xx.Walls(0).Stages(h).GeneralInfo.UseTexasDOTcone = True
                            xx.Walls(0).Stages(h).GeneralInfo.TXdotMethod = 0
                        Case 2
                            xx.Walls(0).Stages(h).GeneralInfo.UseTexasDOTcone = True
                            xx.Walls(0).Stages(h).GeneralInfo.TXdotMethod = 1
                        Case 3
                            xx.Walls(0).Stages(h).GeneralInfo.UseTexasDOTcone = True
                            xx.Walls(0).Stages(h).GeneralInfo.SalmanUseRockQU = False
                            xx.Walls(0).Stages(h).GeneralInfo.TXdotMethod = BinaryResources.GetInt(3)
                    End Select
                Next
            End If
        End If


    End Sub


    ''' <summary>
    ''' Takes the project data typed in the wizard (the boxes the wizard fills from the project) into
    ''' info and into the project.
    ''' </summary>
    Private Sub GetProjectInfo(ByRef info As ProjectInfoHelper.ProjectInfo2)
        info.Comments = GeneralInfoAmBox.Text
        info.Remarks = MapTextBox.Text
        info.Keywords = GeneralInfoAoBox.Text
        info.Reference = GeneralInfoApBox.Text
        ' The project receives info's values only after they are set, so both end up holding the
        ' same four texts.
        CountryLookup.Project3D.GeneralInfo.Comments = info.Comments
        CountryLookup.Project3D.GeneralInfo.Remarks = info.Remarks
        CountryLookup.Project3D.GeneralInfo.Keywords = info.Keywords
        CountryLookup.Project3D.GeneralInfo.Reference = info.Reference
    End Sub

    ''' <summary>
    ''' Shows the project data of info in the wizard's boxes.
    ''' </summary>
    Private Sub UpdateProjectInfo(ByRef info As ProjectInfoHelper.ProjectInfo2)
        GeneralInfoAmBox.Text = info.Comments
        MapTextBox.Text = info.Remarks
        GeneralInfoAoBox.Text = info.Keywords
        GeneralInfoApBox.Text = info.Reference
    End Sub
End Class
