Imports Elegant.Ui

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the state of a design section into the ribbon controls: units, boring, profile
    ''' selectors, stage settings, codes, labels and analysis toggles. Stage values are read from
    ''' section.Stages at the clamped CurrentStage, not from the stage argument. Each lookup that
    ''' can fail sits in its own Try, so a missing item leaves that control as it was.
    ''' </summary>
    Private Sub UpdateNewGUIdesignSection(ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As StageListHelpers.StageSettings)

        ' Set while the controls are being written and cleared at the end of this method.
        MyTabsAreUpdatingNow = True

        Dim i As Integer
        Dim f As String = ""
        Try
            ' UnitSystem is one-based while the combo items are zero-based, so unit system 1 shows
            ' item 0.
            MeasurementUnitsComboBox.Text = MeasurementUnitsComboBox.Items(section.ProjectInfo.UnitSystem - 1).ToString
        Catch ex As Exception

        End Try

        'Update the stages
        Try
            ' CurrentStage is clamped into 0 to Stages.Count - 1. For example, CurrentStage 5 with
            ' 3 stages reads stage 2, and a missing Stages list falls back to 0 through the Catch.
            i = section.CurrentStage
            i = Math.Min(i, section.Stages.Count - 1)
            i = Math.Max(i, 0)
        Catch ex As Exception
            i = 0
        End Try

        CustomLayersToggle.Pressed = section.UseCustomLineMode
        CustomLineButton.Enabled = section.UseCustomLineMode


        Try
            ' The boring combo is offset by one from Borings: BoringIndex 3 selects item 2, while
            ' the text is taken from Borings(3).
            BoringBox.SelectedIndex = section.BoringIndex - 1
            BoringBox.Text = CountryLookup.Project3D.Borings(section.BoringIndex).Name
        Catch ex As Exception

        End Try
        Try
            ' The combo keeps a leading item for no profile. An index of -1 selects item 0 and an
            ' index of 2 selects item 3, and Math.Max turns anything below -1 into item 0.
            DcpComboBox.SelectedIndex = Math.Max(section.SPTindex + 1, 0)
            DcpComboBox.Text = DcpComboBox.Items(DcpComboBox.SelectedIndex)
        Catch ex As Exception

        End Try

        Try
            ' The DCP profile index uses the same +1 offset as the SPT profile above.
            DcpCombo.SelectedIndex = Math.Max(section.DCP_Index + 1, 0)
            DcpCombo.Text = DcpCombo.Items(DcpCombo.SelectedIndex)
        Catch ex As Exception

        End Try


        Try
            ' The load test and filter (fz) indices are per stage and use the same +1 offset.
            LoadTestComboBox.SelectedIndex = Math.Max(section.Stages(i).LoadTestIndex + 1, 0)
            LoadTestComboBox.Text = LoadTestComboBox.Items(LoadTestComboBox.SelectedIndex)
        Catch ex As Exception

        End Try
        Try
            FilterBox.SelectedIndex = Math.Max(section.Stages(i).fz + 1, 0)
            FilterBox.Text = FilterBox.Items(FilterBox.SelectedIndex)
        Catch ex As Exception

        End Try


        Try
            ' The torque factor profile is stored on the section, not on the stage, and uses the
            ' same offset.
            TorqueFactorBox.SelectedIndex = Math.Max(section.TorqueFactorProfile + 1, 0)
            TorqueFactorBox.Text = TorqueFactorBox.Items(TorqueFactorBox.SelectedIndex)
        Catch ex As Exception

        End Try
        ProfileCheck.Checked = section.UseCpt




        'T-z curve design calculations
        Select Case section.Stages(i).GeneralInfo.TXdotMethod
            ' One Texas cone toggle is pressed for each of the three known methods. Any other
            ' TXdotMethod value leaves the toggles as they were.
            Case Eds.TechFHWA_LRFD.Technical_t_x_q.ICP_Method : TexasConeTxdotToggle.Pressed = True
            Case Eds.TechFHWA_LRFD.Technical_t_x_q.API_OC_Method : TexasConeTxdotAltToggle.Pressed = True
            Case Eds.TechFHWA_LRFD.Technical_t_x_q.Salman_Method : TexasConeTxdotThirdToggle.Pressed = True
        End Select
        RockQuToggle.Pressed = section.Stages(i).GeneralInfo.SalmanUseRockQU

        NoTcpLimitToggle.Pressed = section.Stages(i).GeneralInfo.SalmanDontLimitTCPto2INCH


        Dim j As Integer
        Try
            j = section.Stages(i).LeftSurface.GetUpperBound(0)
            ' The tip input shows the Y of the last point of the stage's left surface, rounded to
            ' the number of decimals BinaryResources.GetInt(2) returns. The water level input
            ' below uses the same rounding.
            NquTipInput.Value = Math.Round(section.Stages(i).LeftSurface(j).Y, BinaryResources.GetInt(2))
        Catch ex As Exception

        End Try
        Try
            WallLevelInput.Value = Math.Round(section.Stages(i).WaterData.Z, BinaryResources.GetInt(2))
        Catch ex As Exception

        End Try

        FsShaftTextBox.Text = section.Stages(i).GeneralInfo.FS_HelicalShaft
        BearingFsInput.Text = section.Stages(i).GeneralInfo.FS_HelicalBearing

        ' The depth optimisation settings are always read from stage 0, whatever stage is shown.
        OptimizeDepthCheckBox.Checked = section.Stages(0).GeneralInfo.PerformDepthAnalysis
        MaxDepthInput.Value = section.Stages(0).GeneralInfo.MaxDepth
        ' A DeltaDepth below the minimum from BinaryResources.GetDouble(16) is raised to it in the
        ' section data itself before display, so showing a section can change its stored value.
        If section.Stages(0).GeneralInfo.DeltaDepth < BinaryResources.GetDouble(16) Then section.Stages(0).GeneralInfo.DeltaDepth = BinaryResources.GetDouble(16)
        DeltaDepthInput.Value = section.Stages(0).GeneralInfo.DeltaDepth

        OptionLabel.Text = CountryLookup.GeneralInfo.pan
        PileNameLabel.Text = CountryLookup.GeneralInfo.pan

        ' f takes the text of the button for the section's steel code. It is only kept when
        ' SizeStandard falls outside 0 to 5, because the next Select overwrites it otherwise.
        Select Case section.MySteelCode
            Case Steel_Code.EUROCODE : f = PanelButton2.Text
            Case Steel_Code.AASHTO_LRFD_2017 : f = PanelButton7.Text
            Case Steel_Code.Taiwan_2013 : f = PanelButton9.Text
            Case Steel_Code.AISC_15th_360_10 : f = PanelButton8.Text
            Case Steel_Code.AS4100_1998_R2016 : f = SteelCodeOption5.Text
            Case Steel_Code.CAN_CSA_S16_19_R2023 : f = PanelButton3.Text
            Case Steel_Code.CHINA_2003 : f = PanelButton5.Text
            Case Steel_Code.Indian_2009 : f = PanelButton6.Text
            Case Steel_Code.Indonesian_2016 : f = PanelButton4.Text
        End Select
        Try
            ' The drop-down shows its Tag as a prefix, followed by the steel code record's name. A
            ' failed lookup keeps the previous text.
            SteelCodeDropDown.Text = SteelCodeDropDown.Tag.ToString & SteelCodes.CodeRecords(section.MySteelCode).Name
        Catch ex As Exception

        End Try
        ' Each size standard has two labels, and StageCount 1 picks the first of each pair. For
        ' standard 1, ReadCanadianSteelMemberDatabase overrides both.
        Select Case section.SizeStandard
            Case 0
                If UnitConversions.StageCount = 1 Then
                    f = TextDecoder.Decode("اسکوئر - میلی متر", 59073)
                Else
                    f = TextDecoder.Decode("اسکوئر - اینچ", 62700)
                End If
            Case 1
                If UnitConversions.StageCount = 1 Then
                    f = TextDecoder.Decode("ترکیبی - میلی متر", 60925)
                Else
                    f = TextDecoder.Decode("لولهای - اینچ", 61041)
                End If
                If UnitConversions.ReadCanadianSteelMemberDatabase Then f = TextDecoder.Decode("ترکیبی - استاندارد کانادایی", 60849)


            Case 2
                If UnitConversions.StageCount = 1 Then
                    f = TextDecoder.Decode("لوله دایرهای - میلی متر", 60514)
                Else
                    f = TextDecoder.Decode("لوله دایرهای - اینچ", 57609)
                End If
            Case 3
                If UnitConversions.StageCount = 1 Then
                    f = TextDecoder.Decode("H - میلی متر", 62266)
                Else
                    f = TextDecoder.Decode("H - اینچ", 60328)
                End If
            Case 4
                If UnitConversions.StageCount = 1 Then
                    f = TextDecoder.Decode("U - میلی متر", 61751)
                Else
                    f = TextDecoder.Decode("U - اینچ", 57537)
                End If
            Case 5
                If UnitConversions.StageCount = 1 Then
                    f = TextDecoder.Decode("قواره - میلی متر", 61174)
                Else
                    f = TextDecoder.Decode("قواره - اینچ", 58579)
                End If
        End Select
        ' The mode drop-down shows its Tag prefix followed by the chosen label.
        ModeDropDown.Text = ModeDropDown.Tag.ToString & f
        TimberCmiToggle.Pressed = section.Stages(i).GeneralInfo.TimberPilesUseCMI
        FsStrTextBox.Text = section.Stages(i).FS_TiebackSTR
        UseWallFsCheck.Checked = section.Stages(i).UseWallFS
        WallFsInput.Text = section.Stages(i).FS_STR_Wall
        AxialCheckToggle.Pressed = section.Stages(i).GeneralInfo.UseMobAxialForSTRcheckAxial

        ' The geotechnical FS group is enabled again on every call and is disabled below only by
        ' the selected soil code.
        FsGeoGroup.Enabled = 1

        Try
            f = ""
            ' Without a soil code, the bearing and shaft FS inputs are enabled. With a single
            ' code, the label joins the code name, a fixed separator and the case name. The case
            ' can then disable the FS inputs (UseWallFS) or the whole FS group (AllowFSgeoUSER 0,
            ' or IsActive6 on the code). A case without UseWallFS leaves the inputs' Enabled state
            ' as it was before.
            If section.Stages(i).SoilCode_Use = 0 Then
                f = TextDecoder.Decode("رسوبی سازگار با طراحی شمع", 61748)
                BearingFsInput.Enabled = 1
                FsShaftTextBox.Enabled = BearingFsInput.Enabled
            Else
                If section.Stages(i).UseMultipleCodes = 0 Then
                    f = SoilCodeDefaults.Columns(section.Stages(i).SoilCode_Index).Name &
                                TextDecoder.Decode("حالت", 60210)
                    f &= SoilCodeDefaults.Columns(section.Stages(i).SoilCode_Index).Cases(section.Stages(i).SoilCode_Case).Name

                    If SoilCodeDefaults.Columns(section.Stages(i).SoilCode_Index).Cases(section.Stages(i).SoilCode_Case).UseWallFS Then
                        BearingFsInput.Enabled = 0
                        FsShaftTextBox.Enabled = BearingFsInput.Enabled
                    End If
                    If SoilCodeDefaults.Columns(section.Stages(i).SoilCode_Index).Cases(section.Stages(i).SoilCode_Case).AllowFSgeoUSER = 0 Then
                        FsGeoGroup.Enabled = 0
                    End If
                    If SoilCodeDefaults.Columns(section.Stages(i).SoilCode_Index).IsActive6 Then
                        FsGeoGroup.Enabled = 0
                    End If

                Else
                    f = TextDecoder.Decode("چندین کد خاک مختلف", 58210)
                    If UnitConversions.StageCount = 1 Then f = TextDecoder.Decode("مرجع کد خاک", 59182)
                End If
            End If
            ' UseMultipleCodes replaces the label even when SoilCode_Use is 0.
            If section.Stages(i).UseMultipleCodes Then
                f = TextDecoder.Decode("چندین کد خاک مختلف", 58210)
                If UnitConversions.StageCount = 1 Then f = TextDecoder.Decode("مرجع کد خاک", 59182)
            End If

        Catch ex As Exception

        End Try

        TiebackUserCheck.Checked = section.Stages(i).Use_UserTiebackSTRFS
        ' The analysis label is its Tag followed by the soil code text built above, which stays
        ' empty if that block failed early.
        f = AnalysisLabel.Tag.ToString & f
        AnalysisLabel.Text = f

        Try
            f = ""
            ' Each known undrained method copies the small and large icons of its ribbon button
            ' onto the secondary drop-down and picks one of two labels by StageCount. Other values
            ' leave the icons unchanged and f empty.
            Select Case section.Stages(i).UndrainedAnalysis
                Case UndrainedAnalysisMethod.φ_zero
                    SecondaryDropDown.SmallImages.SetImage(RibbonGroupState.Normal, DrainedDrainedButton.SmallImages.GetImage(RibbonGroupState.Normal))
                    SecondaryDropDown.LargeImages.SetImage(RibbonGroupState.Normal, DrainedDrainedButton.LargeImages.GetImage(RibbonGroupState.Normal))
                    If UnitConversions.StageCount = 1 Then
                        f = TextDecoder.Decode("روش فاکتور جرم مؤثر استاتیکی (μZ)", 59605)
                    Else
                        f = TextDecoder.Decode("روش μ-Z هلیکس بهبود و توسعه یافته 2021", 60450)
                    End If

                Case UndrainedAnalysisMethod.Combined_φc_Su_zero
                    SecondaryDropDown.SmallImages.SetImage(RibbonGroupState.Normal, DrainedUndrainedButton.SmallImages.GetImage(RibbonGroupState.Normal))
                    SecondaryDropDown.LargeImages.SetImage(RibbonGroupState.Normal, DrainedUndrainedButton.LargeImages.GetImage(RibbonGroupState.Normal))
                    If UnitConversions.StageCount = 1 Then
                        f = TextDecoder.Decode("روش ترکیبی با نیروی زهکشی شده و زهکشی نشده", 60009)
                    Else
                        f = TextDecoder.Decode("روش ترکیبی φc-Su استاتیکی", 63275)
                    End If


                Case UndrainedAnalysisMethod.β
                    SecondaryDropDown.SmallImages.SetImage(RibbonGroupState.Normal, DrainedSelectUndrainedButton.SmallImages.GetImage(RibbonGroupState.Normal))
                    SecondaryDropDown.LargeImages.SetImage(RibbonGroupState.Normal, DrainedSelectUndrainedButton.LargeImages.GetImage(RibbonGroupState.Normal))

                    If UnitConversions.StageCount = 1 Then
                        f = TextDecoder.Decode("روش سنتی α و β", 62198)
                    Else
                        f = TextDecoder.Decode("روش Su-β پارگیا و احمد", 60309)
                    End If

            End Select
        Catch ex As Exception

        End Try
        ' The final text is the Tag prefix, then a fixed caption, then the method label.
        SecondaryDropDown.Text = SecondaryDropDown.Tag.ToString & TextDecoder.Decode("پارامتر Cu زهکشی نشده گزینه:", 62700) & f


        Try
            MeasurementUnitsComboBox.Text = MeasurementUnitsComboBox.Items(section.ProjectInfo.UnitSystem - 1).ToString
        Catch ex As Exception

        End Try

        ' Positions -1 to 3 each press one custom layer table toggle; any other position presses
        ' none.
        Select Case section.CustomSoilLineTablePosition
            Case -1 : CfTab0ToggleSix.Pressed = True
            Case 0 : CfTab0ToggleOne.Pressed = True
            Case 1 : CfTab0ToggleTwo.Pressed = True
            Case 2 : CfTab0ToggleThree.Pressed = True
            Case 3 : CfTab0ToggleFour.Pressed = True
        End Select


        ViewYInput.Value = section.ViewY
        ViewWidthInput.Value = section.ViewWidth

        ' The helical tab and the torque result buttons show only when the first anchor is
        ' helical. The helical settings are written to their controls in either case.
        HelicalTab.Visible = section.Anchors3(0).IsHelical
        UpdateHelicalPileAnalysisSettings(section.Stages(i).GeneralInfo)
        EnableTorqueResults(section.Anchors3(0).IsHelical)

        ' Only the two named modes press a toggle; other values leave both toggles as they were.
        Select Case section.DeepFNDanalysisMode
            Case Eds.AnalysisMode.NewMode
                DeepModeToggle0.Pressed = True
            Case Eds.AnalysisMode.AllLimited
                DeepModeToggle1.Pressed = 1
        End Select

        ' The pile model presses the Winkler toggle and the pier model presses the FEM toggle; any
        ' other model type changes neither.
        If section.ModelType = Eds.ModelTypeDeepFND.Pile_Model Then
            AnalysisWinklerToggle.Pressed = 1
        ElseIf section.ModelType = Eds.ModelTypeDeepFND.Pier_Model Then
            AnalysisFemToggle.Pressed = 1
        End If

        RotationToggle.Pressed = section.UseModelCheck
        UsePileAnalysisProfilesCheck.Checked = section.UseDeepFoundation

        ' DistrubanceMethodHelical_Clays is shifted by one like the profile indices, so -1 selects
        ' item 0.
        HelicalDisturbanceComboBox.SelectedIndex = section.Stages(i).GeneralInfo.DistrubanceMethodHelical_Clays + 1
        DepthOptionCheck.Checked = section.Stages(i).GeneralInfo.IgnoreStemResistance

        'ADDITIONAL LOADING PAGE
        EquipmentCheck.Checked = section.Stages(i).EQ_Use
        ' The three acceleration components come from the stage being shown.
        AxNumericUpDown.Value = section.Stages(i).EQ_ax
        AyNumericUpDown.Value = section.Stages(i).EQ_ay
        AzNumericUpDown.Value = section.Stages(i).EQ_az

        Try
            ' LimitShaftResistanceMode maps directly to the item index, and negative values show
            ' item 0.
            LimitShaftBox.SelectedIndex = Math.Max(section.Stages(i).GeneralInfo.LimitShaftResistanceMode, 0)
            LimitShaftBox.Text = LimitShaftBox.Items(LimitShaftBox.SelectedIndex)
        Catch ex As Exception

        End Try

        MyTabsAreUpdatingNow = False
    End Sub

    ' Stage.UndrainedAnalysis as the three drained/undrained buttons set it (0, 1 and 3).
    Private Enum UndrainedAnalysisMethod As Integer
        φ_zero = 0
        Combined_φc_Su_zero = 1
        β = 3
    End Enum
    ' Codes the design section tab shows by toggle: the deep foundation analysis mode (toggles 0
    ' and 1), the model type (Winkler 0, FEM 1, as their click handlers set it) and the Texas cone
    ' method (the TexasConeMethod_ codes).
    Private Class Eds
        Public Enum AnalysisMode As Integer
            NewMode = 0
            AllLimited = 1
        End Enum
        Public Enum ModelTypeDeepFND As Integer
            Pile_Model = 0
            Pier_Model = 1
        End Enum
        Public Class TechFHWA_LRFD
            Public Enum Technical_t_x_q As Integer
                ''' <summary>
                ''' The three t-z toggles map to the Helical_Analysis_Settings Texas cone constants,
                ''' so the Select on TXdotMethod compares against the same codes the settings store.
                ''' </summary>
                ICP_Method = MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings.TexasConeMethod_TXDOT
                API_OC_Method = MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings.TexasConeMethod_Salman_2021
                Salman_Method = MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings.TexasConeMethod_Salman_2024
            End Enum
        End Class
    End Class
End Class
