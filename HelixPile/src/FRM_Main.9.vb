Imports DeepEx
Imports DeepEx.General2D
Imports DeepEx.Section2D

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

#Region "Updates"
    ''' <summary>
    ''' Copies helical pile analysis settings into the pile tab controls. Most values go straight
    ''' into a SelectedIndex, Checked, Pressed or Text. A few codes also decide which panels are
    ''' visible and which toggle's icons a split button shows. It ends by passing the risk rating,
    ''' exposure class, down-drag type and DCP method to their own update methods.
    ''' </summary>
    Private Sub UpdateHelicalPileAnalysisSettings(ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
        BearingMethodBox.SelectedIndex = settings.BearingCapEquation

        BearingFormulaBox.SelectedIndex = settings.BearingCapacityFormulation

        DisturbanceToggle.Pressed = settings.ConsiderDisturbanceEffects
        TipBearingFactorsToggle.Pressed = settings.ConsiderCustomTipResponse

        IncludeShaftFrictionBox.Checked = settings.IncludeShaftFriction

        DfrpBox.Text = settings.DFRP
        DfrcBox.Text = settings.DFRC
        AdditionalMultCheckBox.Checked = settings.Use_AdditionalMultipliersOnShaft
        ' The multipliers panel is shown exactly when the additional multipliers are in use.
        AdditionalMultipliersPanel.Visible = settings.Use_AdditionalMultipliersOnShaft

        MultCTextBox.Text = settings.MULT_Shaft_Cohesion
        MultFrTextBox.Text = settings.MULT_Shaft_Friction

        CdensTextBox.Text = settings.MyTB.Cmult
        ShaftDisturbBox.Checked = settings.UseShaftDisturbanceFactor
        ShaftDisturbCTextBox.Text = settings.ShaftDistrurbanceFactor

        'update approaches----
        AdhesionModeBox.SelectedIndex = settings.MyTB.Adhesion_Mode
        Dim ShowSoilAdhesionInput As Boolean
        ' Traditional adhesion shows the soil adhesion reduction panel, and the two alternatives
        ' hide it. Any other mode leaves ShowSoilAdhesionInput at its default False, so the panel
        ' is hidden then too.
        Select Case settings.MyTB.Adhesion_Mode
            Case eAdhesion.Traditional
                ShowSoilAdhesionInput = True
            Case eAdhesion.AlpahWertman, eAdhesion.SPT_Aoki
                ShowSoilAdhesionInput = False
        End Select
        CreductionsPanel.Visible = ShowSoilAdhesionInput

        CylinderMethodBox.SelectedIndex = settings.Shaft_Friction_Method
        '------Drilledpile
        DrilledPileSideRockComboBox.SelectedIndex = settings.DrilledPile_MethodSideRock

        DesignTimeTextBox.Text = settings.TimeDesign
        CorMethodComboBox.SelectedIndex = settings.CorrosionApproach

        ExamineCorrosionCheck.Checked = settings.ExamineDesignLife

        ''settlement
        PerformSettlementCheck.Checked = settings.PerformSettlementAnalysis
        SettleUseOptCheckBox.Checked = settings.Settlement_UseForOptimization
        DefineCapFromPyCheck.Checked = settings.DefineCapFromSettlement
        SettlementCorrosionCheck.Checked = settings.Settlement_IncludeCorrosion
        RmTextBox.Text = settings.Settlement_Shaft_RM
        AeffTextBox.Text = settings.Settlement_Aeffect
        YmaxTextBox.Text = settings.Settlement_Ymax
        AxialLoadUnitLabel.Text = CountryLookup.GeneralInfo.d

        ''-----------Head selection
        If settings.LateralAssume.HeadIsFixedForRotation Then
            FixityComboBox.SelectedIndex = 1
        Else
            FixityComboBox.SelectedIndex = 0
        End If

        '------consider moment
        MomentXXComboBox.SelectedIndex = settings.LateralAssume.MomentDirectionXX + 1
        MomentYYComboBox.SelectedIndex = settings.LateralAssume.MomentDirectionYY + 1

        '------head loading
        If settings.LateralAssume.AnalysisType = AnalysisTypes.HeadLoading Then
            LatDefinedToggle.Pressed = True
            LatAnalysisTypeButton.Text = LatDefinedToggle.Text
            LatAnalysisTypeButton.DefaultLargeImage = LatDefinedToggle.DefaultLargeImage
            LatAnalysisTypeButton.DefaultSmallImage = LatDefinedToggle.DefaultSmallImage
            VideoRibbonGroup.Enabled = False
        ElseIf settings.LateralAssume.AnalysisType = AnalysisTypes.HeadDesignLoad Then
            LatPushoverToggle.Pressed = True
            LatAnalysisTypeButton.Text = LatPushoverToggle.Text
            LatAnalysisTypeButton.DefaultLargeImage = LatPushoverToggle.DefaultLargeImage
            LatAnalysisTypeButton.DefaultSmallImage = LatPushoverToggle.DefaultSmallImage
            VideoRibbonGroup.Enabled = False
        ElseIf settings.LateralAssume.AnalysisType = AnalysisTypes.Combined Then
            LatDynamicToggle.Pressed = True
            LatAnalysisTypeButton.Text = LatDynamicToggle.Text
            LatAnalysisTypeButton.DefaultLargeImage = LatDynamicToggle.DefaultLargeImage
            LatAnalysisTypeButton.DefaultSmallImage = LatDynamicToggle.DefaultSmallImage
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).IsCalculated Then
                VideoRibbonGroup.Enabled = True
                updateDynamicPropertieS()
            End If


        End If

        ' Cyclic loading selects item 1 and shows the cycle count box. The count text is written
        ' in both cases.
        If settings.LateralAssume.IsCyclicLoading Then
            LateralLoadTypeComboBox.SelectedIndex = 1
        Else
            LateralLoadTypeComboBox.SelectedIndex = 0
        End If
        LateralNoCyclesTextBox.Visible = settings.LateralAssume.IsCyclicLoading
        LateralNoCyclesTextBox.Text = settings.LateralAssume.NoCycles

        Try
            ' The structural code is shifted by one and clamped at item 0, and a failed assignment
            ' is ignored.
            PileStrMethodBox.SelectedIndex = Math.Max(settings.PileSTRcode + 1, 0)
        Catch xcp As Exception
        End Try

        'CPT
        EsoilFromSptCheckBox.Checked = settings.Soil_EstimateE_FromSPT
        OcrKoFromSptCheckBox.Checked = settings.Soil_EstimateOCR_FromSPT
        SuFromSptCheckBox.Checked = settings.Soil_EstimateSu_FromSPT
        SptFrictionComboBox.SelectedIndex = settings.SoilFrictionFromSPT

        SoilEstRqdComboBox.SelectedIndex = settings.Soil_EstimateRQD_FromRecord


        CptSideMethodComboBox.SelectedIndex = settings.CPT_fsSideMethod
        PercentBox.Text = (settings.CPT_fs_PercentToUpper)
        EstTipPropToggle.Pressed = settings.CPT_EstTipProperties
        IgnoreSamplePointsToggle.Pressed = settings.IgnoreCPTsoilStrengths


        TipMethodComboBox.SelectedIndex = settings.CPT_TipMethod

        ' The risk method sets the visibility of the bearing and shaft FS inputs.
        ' UpdateNewGUIdesignSection separately enables or disables those inputs by soil code.
        UpdateForRiskSettings(settings.RiskSettings)

        UpdateEXPbutton(settings.ExposureClassification)

        ' Only corrosion approach 3 shows the extra menu split button.
        If settings.CorrosionApproach = 3 Then
            MenuSplitButton.Visible = True
        Else
            MenuSplitButton.Visible = False
        End If
        ' Settlement curve codes 0 and 1 set the split button's icons from the matching toggle;
        ' other codes leave them unchanged.
        Select Case settings.SettlementAnalysisCurves
            Case 0
                CenterSplitButton.DefaultLargeImage = SettleDefaultToggle.DefaultLargeImage
                CenterSplitButton.DefaultSmallImage = SettleDefaultToggle.DefaultSmallImage
            Case eSettlementAnalysisCurves.PLAXIS3D_Power
                CenterSplitButton.DefaultLargeImage = SettleDefaultAltToggle.DefaultLargeImage
                CenterSplitButton.DefaultSmallImage = SettleDefaultAltToggle.DefaultSmallImage
        End Select

        ' Torque methods 0, 1 and 2 each copy their toggle's icons onto the split button; any
        ' other method leaves the icons unchanged.
        Select Case settings.TorqueMethod
            Case 0
                RightSplitButton.DefaultLargeImage = AdvancedMethodToggle.DefaultLargeImage
                RightSplitButton.DefaultSmallImage = AdvancedMethodToggle.DefaultSmallImage
            Case 1
                RightSplitButton.DefaultLargeImage = AdvancedMethodAltToggle.DefaultLargeImage
                RightSplitButton.DefaultSmallImage = AdvancedMethodAltToggle.DefaultSmallImage
            Case eTorqueFactorMethod.KtzWithCapacity
                RightSplitButton.DefaultLargeImage = TorqueMethodAdvancedToggle.DefaultLargeImage
                RightSplitButton.DefaultSmallImage = TorqueMethodAdvancedToggle.DefaultSmallImage
        End Select

        ' Kt capacity mode 0 releases the toggle and mode 1 presses it; other values leave it as
        ' it was.
        Select Case settings.TorqueMethodKt_CapacityMode
            Case 0
                TorqueKtMaxCapToggle.Pressed = False
            Case 1
                TorqueKtMaxCapToggle.Pressed = True
        End Select


        UpdateDragMethodButton(settings.DownDragSettings.ANALYSIS_TYPE)
        TexasConeFrictionToggle.Pressed = settings.UseTexasDOTcone


        UpdateDCPopts(settings.DCP_Method)

    End Sub

    ''' <summary>
    ''' DCP methods 0 and 1 each set the split button's icons from a toggle, along with a fixed
    ''' caption. Any other value leaves the button as it was.
    ''' </summary>
    Private Sub UpdateDCPopts(ByRef dcpMethod As Integer)
        Select Case dcpMethod
            Case 0
                SecondarySplitButton.DefaultLargeImage = DcpIgnoreToggle.DefaultLargeImage
                SecondarySplitButton.DefaultSmallImage = DcpIgnoreToggle.DefaultSmallImage
                SecondarySplitButton.Text = "Dynamic Cone (ASTM 4318)"
            Case 1
                SecondarySplitButton.DefaultLargeImage = DcpIgnoreSecondToggle.DefaultLargeImage
                SecondarySplitButton.DefaultSmallImage = DcpIgnoreSecondToggle.DefaultSmallImage
                SecondarySplitButton.Text = "DCP User Defined"

        End Select
    End Sub
    ''' <summary>
    ''' The combo index is the risk method itself. Method 0 shows the bearing and shaft FS inputs
    ''' and method 1 hides them; other values keep the current visibility.
    ''' </summary>
    Private Sub UpdateForRiskSettings(ByRef rating As MOD_RiskRatingClass.PileRiskRating)
        RiskMethodComboBox.SelectedIndex = rating.RiskMethod
        Select Case rating.RiskMethod
            Case eRiskMethod.NotConsidered
                BearingFsInput.Visible = True
                FsShaftTextBox.Visible = True
            Case 1
                BearingFsInput.Visible = False
                FsShaftTextBox.Visible = False
        End Select
    End Sub
    ''' <summary>
    ''' The three torque result buttons share one visibility, which UpdateNewGUIdesignSection sets
    ''' from the first anchor's IsHelical flag.
    ''' </summary>
    Private Sub EnableTorqueResults(ByRef isVisible As Boolean)
        TorqueTablesButton.Visible = isVisible
        TorqueResultToggleButton.Visible = isVisible
        TorqueCapResultToggleButton.Visible = isVisible
    End Sub

    ''' <summary>
    ''' A right click opens the sections context menu at the cursor. The click point is in list
    ''' coordinates, so it is converted to screen coordinates first.
    ''' </summary>
    Private Sub LST_Sections_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles DesignSectionList.MouseUp
        If e.Button = MouseButtons.Right Then 'Mouse right click
            SectionsContextMenuStrip.Show(DesignSectionList.PointToScreen(New Point(e.X, e.Y)))
        End If
    End Sub

    ''' <summary>
    ''' The key is matched by its enum name. After a deletion, the list icons are recomputed so they
    ''' line up with the remaining sections.
    ''' </summary>
    Private Sub ListDesignSections_KeyPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DesignSectionList.KeyDown
        Try
            If e.KeyCode.ToString = "Delete" Then
                deleteDesignSection()
                updateSectionListImages()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Brings an existing tab to the front instead of opening a second view. Tabs are matched by
    ''' their text against the section's name, and Index tracks the page's position. The first match
    ''' wins, so two sections with the same name share one tab. With no match, a new view tab is
    ''' opened.
    ''' </summary>
    Private Sub AddNewViewForDS(ByVal sectionIndex As Integer)
        If sectionIndex < 0 Then Exit Sub
        Try
            Dim SectionName As String = CountryLookup.Project3D.DesignSections(sectionIndex).Name
            Dim Index As Integer = -1
            For Each tab As TabPage In DesignSectionTabs.TabPages
                Index += 1
                If tab.Text = SectionName Then
                    tab.Focus()
                    DesignSectionTabs.SelectTab(Index)
                    Exit Sub
                End If
            Next
            newDesignSectionView(sectionIndex)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TOG_customLayers_Click(sender As Object, e As System.EventArgs) Handles CustomLayersToggle.Click
        ' The toggle acts on the section that GetMyDSparent returns for the selected one, which
        ' need not be the selected section itself.
        Dim DSindex As Integer = UnitConversions.SelectedLoadCase
        DSindex = GetMyDSparent(CountryLookup.Project3D.DesignSections, DSindex)
        Dim val As Boolean
        Try
            'toggle the custom mode
            val = CustomLayersToggle.Pressed
            CountryLookup.Project3D.DesignSections(DSindex).UseCustomLineMode = val
            CustomLineButton.Enabled = val
            ' A section without surface lines has them generated, with
            ' BinaryResources.GetDouble(8) as the second argument, whichever way the toggle goes.
            ' Turning custom mode off when lines exist lets the first line recheck the boring.
            If CountryLookup.Project3D.DesignSections(DSindex).SurfaceLines Is Nothing Then
                GenerateSurfaceLines(CountryLookup.Project3D.DesignSections(DSindex), BinaryResources.GetDouble(8))
            ElseIf val = False Then
                CountryLookup.Project3D.DesignSections(DSindex).SurfaceLines(0).CheckBoringWhenCustomLayerIsDeselected(CountryLookup.Project3D.DesignSections(DSindex), CountryLookup.Project3D, CountryLookup.Project3D.Sleeves)
            End If

        Catch ex As Exception
        End Try
        ' Links are re-examined and views redrawn even when the Try above failed.
        SummaryTableBuilder.ExamineAllLinks(DSindex, CountryLookup.Project3D.DesignSections)

        refreshViews()
        Invalidate()
    End Sub

    Private Sub BTN_ResetCustomLayers_Click(sender As Object, e As System.EventArgs) Handles ResetCustomLayersButton.Click
        Dim MYSECTION As Integer = UnitConversions.SelectedLoadCase
        MYSECTION = GetMyDSparent(CountryLookup.Project3D.DesignSections, MYSECTION)
        Try
            Dim QuestTitle As String = UnitConversions.AppTitle & " Reset Layers"
            ' The section's surface lines are regenerated from its boring only after the user
            ' confirms. Links and views are refreshed whether or not the user agreed.
            If MsgBox("Are you sure you want reset the geostratigraphic sections back to the original boring data in " & CountryLookup.Project3D.Borings(CountryLookup.Project3D.DesignSections(MYSECTION).BoringIndex).Name & "?" & " Custom layer changes will be lost.", vbYesNo, QuestTitle) = MsgBoxResult.Yes Then
                GenerateSurfaceLines(CountryLookup.Project3D.DesignSections(MYSECTION), BinaryResources.GetDouble(8))
            End If
        Catch ex As Exception
        End Try
        SummaryTableBuilder.ExamineAllLinks(MYSECTION, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    Private Sub TOG_DrawCustomLayerLine_Click(sender As Object, e As System.EventArgs) Handles CustomLineButton.Click
        ' The command is named by its string, and the button's pressed state is passed along with
        ' it.
        DeepCommandManager.PushButton("Draw Custom Layering Line", CustomLineButton.Pressed)
    End Sub

    Private Sub BTN_CustomLayers_ButtonClick(sender As Object, e As System.EventArgs) Handles CustomLayersSplitButton.ButtonClick
        Dim NoViews As Boolean
        ' Custom layers count as unavailable when custom mode is off or no surface lines exist,
        ' and the form is then only invalidated. Otherwise the user is told to select a layer
        ' first, with wording picked by StageCount.
        If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).UseCustomLineMode = False Then NoViews = True
        If (CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).SurfaceLines Is Nothing) Then NoViews = True
        If NoViews Then
            Try
                Dim mybo As Integer = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            Catch ex As Exception
            End Try

            Invalidate()
        Else
            Dim otherQ, otherT As String
            If UnitConversions.StageCount = 1 Then
                otherQ = "Select a layer to edit"
                otherT = UnitConversions.AppTitle & " Design Section Layer Setup"
            Else
                otherQ = "Select a Stratum to edit"
                otherT = UnitConversions.AppTitle & " Borehole Setup"
            End If
            MsgBox(otherQ, MsgBoxStyle.OkOnly, otherT)
        End If
    End Sub

    Private Sub TLSTR_WaterOpt_Click(sender As Object, e As System.EventArgs) Handles WaterOptionsSplitButton.ButtonClick

        ' FirstProject is set when reading the stage 0 water level of the selected section throws,
        ' as when it has no stages yet.
        Dim FirstProject As Boolean = False
        Try
            Dim wt1 As Double
            wt1 = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages(0).WaterData.Z
        Catch ex As Exception
            FirstProject = True
        End Try
        Dim mySect As Integer = UnitConversions.SelectedLoadCase
        mySect = GetMyDSparent(CountryLookup.Project3D.DesignSections, mySect)
        Try
            Dim sr1, sr2 As Double
            Dim sr3, sr4 As FlowBoundaryHelpers.FlowSettings
            ' For such a section that is not the last one, the water settings of the last section
            ' are copied into the parent, and the stage status is copied from section 0.
            If FirstProject Then
                If UnitConversions.SelectedLoadCase < CountryLookup.Project3D.DesignSections.GetUpperBound(0) Then
                    sr1 = CountryLookup.Project3D.DesignSections(0).GetNumberOfStages()
                    sr2 = CountryLookup.Project3D.DesignSections(mySect).GetNumberOfStages()
                    sr3 = CountryLookup.Project3D.DesignSections(CountryLookup.Project3D.DesignSections.GetUpperBound(0)).Water()
                    sr4 = CountryLookup.Project3D.DesignSections(mySect).Water()
                    FlowBoundaryHelpers.CopyWater(sr3, sr4, True, True)
                    FlowBoundaryHelpers.CopyWaterStageStatus(CountryLookup.Project3D.DesignSections(0), CountryLookup.Project3D.DesignSections(mySect))

                End If
            End If

            ' The water dialog edits the parent section at the selected section's current stage.
            ' Accepting sets the news flags and rebuilds the stage assumptions in the tree;
            ' cancelling jumps to RefreshAll and skips the ribbon update below.
            If New WaterData(False, 0, mySect, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage, "Water Conditions").GetValues Then
                UnitConversions.ShowNews = True
                UnitConversions.FirstDigit = 0
                SummaryTableBuilder.Update_GenTreeStageAssumptions(mySect, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage, CountryLookup.Project3D.DesignSections, SectionTree)
            Else
                GoTo RefreshAll
            End If


        Catch ex As Exception
            ' Any error is shown in full in a message box, and the ribbon is still updated
            ' afterwards.
            MsgBox(ex.ToString(), , "ERROR CATCH!!!")
        End Try
        Try
            ' The ribbon is refreshed from the parent section at the selected section's current
            ' stage.
            UpdateNewGUIdesignSection(CountryLookup.Project3D.DesignSections(mySect), CountryLookup.Project3D.DesignSections(mySect).Stages(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage))
        Catch ex As Exception
        End Try

RefreshAll:
        refreshViews()

        Invalidate()
    End Sub


    Private Sub SPL_CodeOptions_ButtonClick(sender As Object, e As System.EventArgs) Handles CodeOptionsSplitButton.ButtonClick
        ' The code options dialog works on the selected section. Accepting it resets every design
        ' section and redraws the views.
        Dim CV As New FRM_CodeOptions(UnitConversions.SelectedLoadCase)
        If CV.GetValues Then
            SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)
            refreshViews()
        End If
    End Sub

    Private Sub BTN_STRC_EUR_Click(sender As Object, e As System.EventArgs) Handles StrcEurButton.Click _
, StrcEurButtonTwo.Click, StrcEurButtonThree.Click, StrcEurButtonFour.Click, StrcEurButtonFive.Click, StrcEurButtonSix.Click, StrcEurButton2.Click

        Dim MySection As Integer = UnitConversions.SelectedLoadCase
        MySection = GetMyDSparent(CountryLookup.Project3D.DesignSections, MySection)
        Dim x, g As Integer
        Dim y As Integer = -1
        Try
            ' Each button's Tag holds the structural code number. It is applied to every design
            ' section and each section's calculated results are reset, the same steps the pile
            ' code handler runs for a general code mode.
            g = CInt(sender.Tag)
            For x = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
                CountryLookup.Project3D.DesignSections(x).PassStructuralCodeSettingsToDS(g, True, y, CountryLookup.Project3D)
                SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections(x), False)
            Next
        Catch ex As Exception
        End Try
        ' Links are then checked from the parent of the selected section.
        SummaryTableBuilder.ExamineAllLinks(MySection, CountryLookup.Project3D.DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    Private Sub TOG_BoringSide_PressedChanged(sender As Object, e As System.EventArgs) Handles BoringSideToggle.PressedChanged
        With BoringSideToggle
            Try
                ' The toggle's state is stored globally as ShowMeshNodes before the views are
                ' redrawn.
                UnitConversions.ShowMeshNodes = .Pressed
            Catch ex As Exception
            End Try
            Try
                refreshViews()
            Catch ex As Exception
            End Try


        End With
    End Sub


#End Region
    ' Codes of the settings the pile tab shows: Adhesion_Mode (0 shows the soil adhesion inputs, 1
    ' the alpha multiplier), the settlement curves (0 default, 1 the alternative), the torque method
    ' (after the two basic ones) and the risk method (0 not considered).
    Private Enum eAdhesion As Integer
        Traditional = 0
        AlpahWertman = 1
        SPT_Aoki = 2
    End Enum
    Private Enum eSettlementAnalysisCurves As Integer
        ''' <summary>
        ''' Only code 1 is named here; code 0 is matched as a literal in the settlement Select.
        ''' </summary>
        PLAXIS3D_Power = 1
    End Enum
    Private Enum eTorqueFactorMethod As Integer
        ''' <summary>
        ''' Torque codes 0 and 1 are matched as literals, and 2 is the only named code.
        ''' </summary>
        KtzWithCapacity = 2
    End Enum
    Private Enum eRiskMethod As Integer
        NotConsidered = 0
    End Enum
End Class
