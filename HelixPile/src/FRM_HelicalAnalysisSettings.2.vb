Partial Public Class FRM_HelicalAnalysisSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the settings object and fills the controls, then blocks in ShowDialog until the OK or
    ''' Cancel handler hides the form. Only after that does it read GetValues and write the controls
    ''' back. With nDES below 0 the per-stage write is skipped. A ticked CalculateSectionsCheck then
    ''' also writes the settings to every design section.
    ''' </summary>
    Public Sub New(ByRef H As Object, ByRef nDES As Integer, ByRef iST As Integer)
        InitializeComponent()
        ' H receives this new object through Update. UpdateForm then reads the control values from
        ' H, not from _analysisSettings.
        _analysisSettings = New MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings(CountryLookup.GeneralInfo())
        H.Update(_analysisSettings, CountryLookup.GeneralInfo())
        UpdateMyUnits(CountryLookup.GeneralInfo())
        ' UpdateForm's parameter is typed Helical_Analysis_Settings, so H, passed as Object, must
        ' hold that type at run time or the conversion throws InvalidCastException.
        UpdateForm(H)
        Update_PileAcceptanceCriteria(CriteriaList, CodeTables.PileSettlementCriteria)


        ' Items are removed from the highest index down so each earlier index still names the same
        ' item: removing 15 first would shift the item at 16 down to 15. BearingCapCombo needs at
        ' least 18 items and AdhesionModeBox at least 23, or RemoveAt throws.
        If Not UnitConversions.UseSiUnits Then
            BearingCapCombo.Items.RemoveAt(17)
            BearingCapCombo.Items.RemoveAt(16)
            BearingCapCombo.Items.RemoveAt(15)

            ' Indices 22 down to 16 go the same way, last one first.
            AdhesionModeBox.Items.RemoveAt(22)
            AdhesionModeBox.Items.RemoveAt(21)
            AdhesionModeBox.Items.RemoveAt(20)
            AdhesionModeBox.Items.RemoveAt(19)
            AdhesionModeBox.Items.RemoveAt(18)
            AdhesionModeBox.Items.RemoveAt(17)
            AdhesionModeBox.Items.RemoveAt(16)
        End If

        Me.ShowDialog()
        ' GetValues is set by the OK and Cancel handlers just before they hide the form.
        If GetValues = True Then
            If nDES >= 0 Then
                ' nDES is mapped to its parent section, and that index is kept in _sectionIndex,
                ' which the OK handler also reads.
                _sectionIndex = MOD_DesignSection.GetMyDSparent(CountryLookup.DesignSections(), nDES)
                GetFormValues(CountryLookup.DesignSections(_sectionIndex), CountryLookup.DesignSections(_sectionIndex).Stages(iST).GeneralInfo)
                ' ExamineAllLinks is given the section index only after that section's stage has
                ' received the new values.
                Call SummaryTableBuilder.ExamineAllLinks(_sectionIndex, CountryLookup.DesignSections())
            End If

            If CalculateSectionsCheck.Checked = True Then
                ' The reset comes first; each section from 0 to the upper bound then goes through
                ' GetFormValues with _analysisSettings itself as the CopyTo target.
                Call SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.DesignSections())
                For ii As Integer = 0 To CountryLookup.DesignSections().GetUpperBound(0)
                    GetFormValues(CountryLookup.DesignSections(ii), _analysisSettings)
                Next
            End If

        End If
    End Sub

    ''' <summary>
    ''' Copies each stored setting into its control. Assigning Checked or SelectedIndex here raises
    ''' the CheckedChanged and SelectedIndexChanged handlers, which set panel visibility to match,
    ''' but not the Click handlers. A stored index outside -1 to Items.Count-1 throws.
    ''' </summary>
    Private Sub UpdateForm(ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
        If settings.UseTorqueRatingMethod = True Then
            TorqueRadio.Checked = True
        Else
            AlternateRatingRadio.Checked = True
        End If

        LimitSveBox.Text = settings.LimitSVE
        LimitEffectiveStressCheck.Checked = settings.UseLimitingEffectiveStress

        IncludeShaftCheck.Checked = settings.IncludeShaftFriction
        CorrosionCheck.Checked = settings.ExamineDesignLife
        BearingTextBox.Text = settings.TimeDesign
        CorrosionApproachBox.SelectedIndex = settings.CorrosionApproach
        UseSoilBondsCheck.Checked = settings.UseSoilBonds
        IsPressuredCheck.Checked = settings.MyTB.IsPressured
        DfrpBox.Text = settings.DFRP
        DfrcBox.Text = settings.DFRC
        CorrosionOptionCheck.Checked = settings.IncludeTipResistance
        ShaftDisturbanceCheck.Checked = settings.UseShaftDisturbanceFactor
        ShaftDisturbTextBox.Text = settings.ShaftDistrurbanceFactor
        CylinderCombo.SelectedIndex = settings.Shaft_Friction_Method
        DepthTextBox.Text = settings.LimitFactorBearingDgamma
        BearingLimitCheck.Checked = settings.OptionLimitBearingDgamma
        BearingCapCombo.SelectedIndex = settings.BearingCapEquation
        DepthAnalysisCheck.Checked = settings.PerformDepthAnalysis
        DeltaDepthBox.Text = settings.DeltaDepth
        ForceTextBox.Text = settings.MaxDepth
        UpdateTBform(settings.MyTB)

        ' EnableItems sets the Enabled states from the flags copied above, before the settlement
        ' and soil options are filled.
        EnableItems(settings)

        SecondaryCheck.Checked = settings.PerformSettlementAnalysis
        DefineCapFromSettlementCheck.Checked = settings.DefineCapFromSettlement
        DisturbanceEffectsCheck.Checked = settings.ConsiderDisturbanceEffects
        SettlementShaftRmBox.Text = settings.Settlement_Shaft_RM
        SettlementShaftExpBox.Text = settings.Settlement_Shaft_EXP
        SettlementYmaxBox.Text = settings.Settlement_Ymax
        SettlementAeffectBox.Text = settings.Settlement_Aeffect
        SettlementCorrosionCheck.Checked = settings.Settlement_IncludeCorrosion
        SettlementExpRfBox.Text = settings.Settlement_EXP_Rf
        SoilFrictionSptBox.SelectedIndex = settings.SoilFrictionFromSPT
        EstimateECheck.Checked = settings.Soil_EstimateE_FromSPT
        EstimateSuCheck.Checked = settings.Soil_EstimateSu_FromSPT
        EstimateOcrCheck.Checked = settings.Soil_EstimateOCR_FromSPT
        BearingFormulationBox.SelectedIndex = settings.BearingCapacityFormulation
        ' The adhesion index comes from the tieback's Adhesion_Mode, and GetTiebackParam writes
        ' the combo back to that same field.
        AdhesionModeBox.SelectedIndex = settings.MyTB.Adhesion_Mode
        SteelAdhBox.Text = settings.DrilledPile_SteelADH
        CfactorRockBox.Text = settings.DrilledPile_Cfactor_Rock
        NcrRockBox.Text = settings.DrilledPile_NcrRock
        QRockMethodBox.SelectedIndex = settings.DrilledPile_QRockMethod
        PercentUpliftBox.Text = settings.PercentMaxUpliftSVE
        LimitTensionSveCheck.Checked = settings.UseMaximumUpliftQultAsPercentageOfSVE
        NorlandMethodBox.SelectedIndex = settings.NorlandAdjustmentMethod
    End Sub

    ''' <summary>
    ''' Fills the tieback controls; GetTiebackParam reads the same controls back into the same
    ''' fields.
    ''' </summary>
    Private Sub UpdateTBform(ByVal tieback As Calculations.Tieback)
        IsPressuredCheck.Checked = tieback.IsPressured
        PressureBox.Text = tieback.Pressure
        AllStrBox.Text = tieback.AllSTR
        FixColorButton.BackColor = tieback.FixColor
        FreeColorButton.BackColor = tieback.StrandColor
        FallGeoBox.Text = tieback.FallGEO
        FmaxGeoBox.Text = tieback.FmaxGEO
        FsGeoTextBox.Text = tieback.GeoSafetyFactor
        ' The two geotechnical capacity boxes are editable only while UserGeoCap is set.
        If tieback.UserGeoCap = True Then
            UserGeoCapCheck.Checked = True
            FallGeoBox.Enabled = True
            FmaxGeoBox.Enabled = True
        Else
            UserGeoCapCheck.Checked = False
            FallGeoBox.Enabled = False
            FmaxGeoBox.Enabled = False
        End If
        AdhesionC1Box.Text = tieback.AdhesionAtLimit1
        AdhesionC2Box.Text = tieback.AdhesionAtLimit2
        CmultBox.Text = tieback.Cmult
        Clim1Box.Text = tieback.Clim1
        Clim2Box.Text = tieback.Clim2
    End Sub

    ''' <summary>
    ''' Each pair of unit labels shares one project-info field, e.g. both capacity labels show
    ''' info.Material.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal info As ProjectInfoHelper.ProjectInfo2)
        CapacityMaxLabel.Text = info.Material
        CapacityUnitLabel.Text = info.Material
        GeneralBondLabel.Text = info.Finishing
        ShaftFrictionLabel.Text = info.Grade
        CmultUnitLabel.Text = info.Grade
        AreaUnitLabel.Text = info.Panel
        ForceUnitLabel.Text = info.Panel
        DiameterUnitLabel.Text = info.Finish
    End Sub
    ' One row per pile acceptance criterion: its name, then the terms the criteria editor
    ' (FRM_PileCriteria) shows in the same order: A, Bp, Bs, El and whether it is active.
    Private Sub Update_PileAcceptanceCriteria(ByRef a As ListView, ByRef b() As FailureCriteria.CriterionSettings)
        ' Clearing first means a refresh after the criteria editor does not add a second copy of
        ' each row. A Nothing array leaves the list empty.
        a.Items.Clear()
        If b Is Nothing Then Exit Sub
        ' CStr formats with the current culture, so IsActive appears as True or False.
        For i As Integer = 0 To b.GetUpperBound(0)
            Dim item As New ListViewItem(b(i).Name)
            item.SubItems.Add(CStr(b(i).InterceptTerm))
            item.SubItems.Add(CStr(b(i).FirstCoefficient))
            item.SubItems.Add(CStr(b(i).SecondCoefficient))
            item.SubItems.Add(CStr(b(i).Modulus))
            item.SubItems.Add(CStr(b(i).IsActive))
            a.Items.Add(item)
        Next
    End Sub

End Class
