Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies one layer's stored properties into the panel's controls, so that the panel shows the
    ''' layer chosen by index. Callers pass the array slot, not the list position; BTNColor_Click_1
    ''' uses SelectedIndex + 1 for the same mapping. Only the Description, water-depth and trackbar
    ''' steps are guarded, so a bad index or an out-of-range combo value throws out of this method.
    ''' </summary>
    Private Sub TransferSoiltoPanel(ByVal index As Integer)
        ' SoilType is used directly as a combo position. It must lie within the combo's item
        ' count, or -1 to clear the selection; otherwise the WinForms SelectedIndex setter throws
        ' ArgumentOutOfRangeException.
        SoilTypeComboBox.SelectedIndex = _layers(index).SoilType
        ' Only SoilType 1 enables the drained/undrained choice. Any other value disables both
        ' radios, but one of them is still checked further down from IsUndrained.
        If _layers(index).SoilType = 1 Then
            UndrainedRadio.Enabled = True
            DrainedRadio.Enabled = True
        Else
            UndrainedRadio.Enabled = False
            DrainedRadio.Enabled = False
        End If
        NameTextBox.Text = _layers(index).Name
        ' A failure while reading Description leaves the box empty instead of stopping the
        ' transfer of the remaining fields.
        Try
            DescribeTextBox.Text = _layers(index).Description
        Catch ex As Exception
            DescribeTextBox.Text = ""
        End Try
        ' Numeric properties are assigned straight to Text, so Visual Basic's implicit conversion
        ' formats them with the current culture. The boxes written later through
        ' UnitConversions.WriteTextBox are formatted by that helper instead.
        CTextBox.Text = _layers(index).Cohesion
        DefaultValueText.Text = _layers(index).FrictionAngle
        AngleTextBox.Text = _layers(index).yAngle
        GdTextBox.Text = _layers(index).UnitWeightDry
        GtTextBox.Text = _layers(index).UnitWeightTotal
        ColorButton.BackColor = _layers(index).Color
        UseVariationCheck.Checked = _layers(index).UseInVariation
        KxBox.Text = _layers(index).ShearStiffnessX
        KyBox.Text = _layers(index).ShearStiffnessZ
        InputBox18.Text = _layers(index).UndrainedShearStrength
        BondTextBox.Text = _layers(index).Bond
        BondNailsTextBox.Text = _layers(index).BondNails
        ModelCombo.SelectedIndex = _layers(index).Model
        ' Exactly one of the two radios is set checked from the Boolean, whether or not they were
        ' enabled above.
        If _layers(index).IsUndrained = True Then
            UndrainedRadio.Checked = True
        Else
            DrainedRadio.Checked = True
        End If

        ETextBox.Text = _layers(index).ElasticModulus
        ErTextBox.Text = _layers(index).EurRatio
        EoedTextBox.Text = _layers(index).Eoed
        InputBox05.Text = _layers(index).PoissonRatio
        VurBox.Text = _layers(index).PoissonRatioUnload
        MoistureBox.Text = _layers(index).ModulusExponent
        CcTextBox.Text = _layers(index).Cc
        CrTextBox.Text = _layers(index).Cr
        CvTextBox.Text = _layers(index).Cv
        ChTextBox.Text = _layers(index).Ch
        JointsOpenCheckBox.Checked = _layers(index).Rock_JointsOpen
        KReeseTextBox.Text = _layers(index).kReese
        E50Box.Text = _layers(index).e50
        BaseValueBox.Text = _layers(index).InterfaceFriction
        KaCvText.Text = _layers(index).ActiveCoefficientCv
        KpCvText.Text = _layers(index).PassiveCoefficientCv
        KpPText.Text = _layers(index).RankinePassiveCoefficient
        KaPText.Text = _layers(index).RankineActiveCoefficient
        InputBox13.Text = _layers(index).Kwu
        KsnailsTextBox.Text = _layers(index).Ks_Nails
        InputBox14.Text = _layers(index).Coefh
        InputBox15.Text = _layers(index).Coefv
        KoNcText.Text = _layers(index).KoNormallyConsolidated
        InputBox16.Text = _layers(index).NormalisedOcr
        AtmValueBox.Text = _layers(index).Pref
        MinShTextBox.Text = _layers(index).MinSh
        MinKTextBox.Text = _layers(index).MinK
        EurTextBox.Text = _layers(index).Eu
        NHammerTextBox.Text = _layers(index).nHammer
        ParatieCheckBox.Checked = _layers(index).UseParatieResistance
        _layers(index).UseParatieResistance = False
        ' The box is left blank when the constant-volume angle equals FrictionAngle. For example,
        ' 30 and 30 gives "", while 28 and 30 gives "28". This write replaces the yAngle text put
        ' in the same box earlier.
        If _layers(index).ConstantVolumeFrictionAngle = _layers(index).FrictionAngle Then
            AngleTextBox.Text = ""
        Else
            AngleTextBox.Text = _layers(index).ConstantVolumeFrictionAngle
        End If
        ' Same blank-when-equal rule for FRpeak. A peak angle of 32 over a friction angle of 30
        ' shows "32"; 30 over 30 shows an empty box.
        If _layers(index).FRpeak = _layers(index).FrictionAngle Then
            FRpeakText.Text = ""
        Else
            FRpeakText.Text = _layers(index).FRpeak
        End If
        OcrTextBox.Text = _layers(index).OCR
        ' The value comes from the water height of the currently selected load case's design
        ' section, rounded to one decimal. Any lookup or conversion error is swallowed, leaving
        ' the previous text in place.
        Try
            WaterDepthText.Text = Math.Round(_layers(index).UnitWeightTotal - CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).Water.Height, 1)
        Catch ex As Exception
        End Try
        ' From here on, values pass through UnitConversions.WriteTextBox. Every call gives it 8
        ' and a per-field Boolean, which is True only for nSPT, PIindex, qC and qS in this group.
        UnitConversions.WriteTextBox(_layers(index).nSPT, NsptTextBox, 8, True)
        UnitConversions.WriteTextBox(_layers(index).SVeff, KaInputText, 8, False)
        UnitConversions.WriteTextBox(_layers(index).SVtot, SvTotTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).PIindex, PiTextBox, 8, True)
        UnitConversions.WriteTextBox(_layers(index).N60, N60TextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).D50, D50TextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).DR, DrTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).qC, QcBox, 8, True)
        UnitConversions.WriteTextBox(_layers(index).qS, QsBox, 8, True)
        UnitConversions.WriteTextBox(_layers(index).qNK, QnkBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).PL, PlTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).Cu, CuTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).Ccc, CccTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).D10, D10TextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).D30, D30TextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).D60, D60TextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).eVoid, VoidTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).PLlimit, PlLimitTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).LLlimit, LowerLimitBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).gSolids, GsolidsTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).nSPTmin, NMinTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).nSPTmax, NMaxTextBox, 8, False)

        QBearingUltTextBox.Text = _layers(index).qBearingULT
        ErfTextBox.Text = _layers(index).eRF
        RfTextBox.Text = _layers(index).rF
        ' SpringType 0 selects ClayEuRadio. Any other value, not just 1, selects ClayUsRadio.
        If _layers(index).SpringType = 0 Then
            ClayEuRadio.Checked = True
        Else
            ClayUsRadio.Checked = True
        End If
        ' ClayGroup is enabled here for SoilType 1, but nothing in this method disables it for
        ' other types. Its enabled state therefore carries over from an earlier layer.
        If _layers(index).SoilType = 1 Then
            ClayGroup.Enabled = True
        End If
        ' Trackbars take the unit system from design section 0, not from the selected load case.
        ' Errors are ignored, so the trackbars may keep the previous layer's positions.
        Try
            Soil_ToTrackbars(_layers(index), CountryLookup.DesignSections(0).ProjectInfo.UnitSystem)
        Catch ex As Exception
        End Try

        ' Both sections are hidden while UpdateLateralPYpileModelData runs. EurSection is shown
        ' again a few lines down, and ClayGroup stays hidden when this method returns.
        EurSection.Visible = False
        ClayGroup.Visible = False

        UpdateLateralPYpileModelData(_layers(index))
        UseSuSveCheckBox.Checked = _layers(index).UseClaySVEslope
        SuStartTextBox.Text = _layers(index).SuStart
        FclaySuSveTextBox.Text = _layers(index).fClaySVEslope
        UnitConversions.WriteTextBox(_layers(index).PercentFines, PercentFinesTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).WellGradedPercent, WellGradedPercentTextBox, 8, False)
        EurSection.Visible = True
        UnitConversions.WriteTextBox(_layers(index).RatioErock_Side, RatioEsideRockTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).ePeak, EpeakTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).eResidual, EresidualTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).RatioResidualReduce, ResidualStrengthTextBox, 8, False)
        UseStrainSofteningCheckBox.Checked = _layers(index).UseStrainSoftening
        JointSvTextBox.Text = _layers(index).RockJoint_Spacing
        JointTvTextBox.Text = _layers(index).RockJoint_Thickness

        ' The rock combos follow the same rule as the other combos: stored codes must be valid
        ' item positions or -1.
        RockTypeComboBox.SelectedIndex = _layers(index).RockType
        RockQualityComboBox.SelectedIndex = _layers(index).RockQuality
        PercentGravelTextBox.Text = _layers(index).PercentGravel
        ExactRockTypeComboBox.SelectedIndex = _layers(index).RockExactType

        UnitConversions.WriteTextBox(_layers(index).REC, RecTextBox, 8, False)
        UnitConversions.WriteTextBox(_layers(index).MC, McTextBox, 8, False)

        ' The classification combos below take their positions straight from the layer's stored
        ' codes. Reordering the items in any of these combos changes what the saved numbers mean.
        AstmClassComboBox.SelectedIndex = _layers(index).SandCharacter

        SoilClassComboBox.SelectedIndex = _layers(index).KnownSoilType
        UscsCombo.SelectedIndex = _layers(index).USCS_Code
        AstmCombo.SelectedIndex = _layers(index).ColorCode
        FhwaDescribeCombo.SelectedIndex = _layers(index).SoilDescriptionFHWADFLT2
        PlasticityCombo.SelectedIndex = _layers(index).SoilPlasticityDescribe
        FhwaCodeCombo.SelectedIndex = _layers(index).SoilDescriptionFHWADFLT2_FULL
        SecondaryCombo.SelectedIndex = _layers(index).SoilDescriptionFHWADFLT2_Secondary
        UnitConversions.WriteTextBox(_layers(index).RockQt, RockQtTextBox, 8, False)

    End Sub

    ''' <summary>
    ''' Rebuilds _layers and the list box from the project's sleeves. Sleeve t becomes _layers(t)
    ''' and list item t - 1, and slot 0 gets a fresh default layer that is never listed. The
    ''' parameter i is not read here.
    ''' </summary>
    Public Sub UpdateSoilsForm(ByVal i As Integer)
        ' Sleeve 0 is excluded from the count. With 4 sleeves, k = 3, so the list shows sleeves 1
        ' to 3 and list position p maps to _layers(p + 1).
        EarthPressure.LayerCount = CountryLookup.Project3D.Sleeves.Count - 1
        Dim k As Integer = EarthPressure.LayerCount
        ' The list is cleared before re-adding, so repeated calls do not duplicate entries.
        LayerListBox.Items.Clear()
        ' The resize must leave room for index k, because the loop below writes _layers(k).
        ' _layerCount2 mirrors the same count for the rest of the form.
        EarthPressure.SoilLayer2.RedimPreserve(_layers, k)
        _layerCount2 = EarthPressure.LayerCount
        _layers(0) = New EarthPressure.SoilLayer2(False)
        For t = 1 To k
            ' Each slot gets its own new object before CopyTo fills it, so no two slots share one
            ' layer instance. When k is 0, the loop does not run and the list stays empty.
            _layers(t) = New EarthPressure.SoilLayer2(False)
            LayerListBox.Items.Add(CountryLookup.Project3D.Sleeves(t).Name.ToString())
            CountryLookup.Project3D.Sleeves(t).CopyTo(_layers(t), False, False)
        Next
    End Sub

    ''' <summary>
    ''' Sets the unit captions next to the soil inputs and, for i of 3 or more, rescales the
    ''' trackbar ranges and their tick labels. i = 1 blanks the five shared captions.
    ''' </summary>
    Public Sub UpdateSoilUnits(ByVal i As Integer)

        Dim B1 As String
        Dim B2 As String
        Dim B3 As String
        Dim B4 As String
        Dim B5 As String


        ' The i = 1 branch only blanks B1 to B5. The modulus, molarity, pressure and
        ' shear-strength captions below are set from GeneralInfo whatever i is.
        If i = 1 Then
            B1 = ""
            B2 = ""
            B3 = ""
            B4 = ""
            B5 = ""

        Else
            B1 = CountryLookup.GeneralInfo.Density
            B2 = CountryLookup.GeneralInfo.UnitWeight
            B3 = CountryLookup.GeneralInfo.Length
            ' B4 is the force unit with a trailing slash, and B5 is length squared per force. With
            ' "kN" and "m", B4 is "kN/" and B5 is "m^2/kN".
            B4 = CountryLookup.GeneralInfo.ForceUnit + "/"
            B5 = CountryLookup.GeneralInfo.LengthUnit + "^2/" + CountryLookup.GeneralInfo.ForceUnit
        End If

        StatusLabelThree.Text = B3
        LabelCaption28.Text = B3
        FooterLabel2.Text = B2
        StatusLabelFour.Text = B2
        StatusLabelTwo.Text = B4
        StatusLabelOne.Text = B4
        MoistureLabel.Text = B1
        ScaleLabel.Text = B1
        MinShLabel.Text = B1
        CaptionLabel13.Text = B1
        CaptionLabel16.Text = B1
        ValueUnitLabel.Text = B1
        StressUnitLabel.Text = B1
        QBearingValueLabel.Text = B1
        RockUseLabel.Text = B1
        RockQtNote.Text = B1
        LabelCaption18.Text = B5
        LabelCaption16.Text = B5
        LabelCaption14.Text = B5
        FrameCaptionLabel.Text = B5
        CaptionLabel07.Text = CountryLookup.GeneralInfo.Modulus
        BondValueLabel.Text = CountryLookup.GeneralInfo.Modulus
        MolarityLabel.Text = CountryLookup.GeneralInfo.Molarity
        InfoLabelTwo2.Text = CountryLookup.GeneralInfo.Pressure
        JointSvUnitLabel.Text = CountryLookup.GeneralInfo.ShearStrength
        JointTvLabel.Text = CountryLookup.GeneralInfo.ShearStrength
        ' For i below 3, the trackbar ranges and tick labels keep their previous values. Otherwise
        ' each number is a base value times MaterialTable(1).L / MaterialTable(i - 1).L, rounded
        ' to a whole number. With a ratio of 0.5, Minimum = -5 and Maximum = 5. Math.Round uses
        ' banker's rounding, so 2.5 becomes 2.
        If i >= 3 Then
            DepthTrackBar.SmallChange = Math.Round(1 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            DepthTrackBar.TickFrequency = Math.Round(5 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            DepthTrackBar.Minimum = Math.Round(-10 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            DepthTrackBar.Maximum = Math.Round(10 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            ParameterLabel25.Text = Math.Round(-5 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            ParameterLabel23.Text = Math.Round(-1 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            ParameterLabel22.Text = Math.Round(-1 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            ParameterLabel21.Text = Math.Round(1 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            ParameterLabel20.Text = Math.Round(-1 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            ParameterLabel19.Text = Math.Round(-5 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)
            ParameterLabel24.Text = Math.Round(1 * UnitConversions.MaterialTable(1).L / UnitConversions.MaterialTable(i - 1).L, 0)

            ' This block scales by the SectionModulus ratio instead of L. Values with a 0.001 or
            ' -0.002 base round to 0 unless the ratio exceeds 500 or 250 respectively. For
            ' example, 0.001 × 400 = 0.4 gives 0.
            ParameterLabel10.Text = Math.Round(5 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            ParameterLabel09.Text = Math.Round(0.001 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            ParameterLabel08.Text = Math.Round(-0.002 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            ParameterLabel12.Text = Math.Round(0.001 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            CTrackBar.SmallChange = Math.Round(1 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            CTrackBar.TickFrequency = Math.Round(5 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            CTrackBar.Minimum = 0
            CTrackBar.Maximum = Math.Round(0.001 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)

            ParameterLabel16.Text = Math.Round(0.001 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            ParameterLabel18.Text = Math.Round(0.4 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            ParameterLabel14.Text = Math.Round(1.5 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            ParameterLabel15.Text = Math.Round(10 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)

            ' Minimum is assigned before Maximum. A WinForms TrackBar raises Maximum to match when
            ' a new Minimum exceeds it, and the following Maximum assignment then sets the final
            ' upper bound.
            SuTrackBar.SmallChange = Math.Round(1 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            SuTrackBar.TickFrequency = Math.Round(0.001 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            SuTrackBar.Minimum = Math.Round(8 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)
            SuTrackBar.Maximum = Math.Round(10 * UnitConversions.MaterialTable(1).SectionModulus / UnitConversions.MaterialTable(i - 1).SectionModulus, 0)

        End If

    End Sub

    ''' <summary>
    ''' Lets the user pick a display colour for the selected layer. The choice is written both to
    ''' the button and to the layer object, so the panel and the stored data stay the same.
    ''' </summary>
    Private Sub BTNColor_Click_1(sender As Object, e As EventArgs) Handles ColorButton.Click
        Dim dlg As New ColorDialog
        ' List position p maps to _layers(p + 1), because slot 0 is not listed. With no selection,
        ' SelectedIndex is -1 and the colour goes to slot 0.
        Dim layerIndex As Integer = LayerListBox.SelectedIndex + 1
        dlg.AnyColor = True
        dlg.FullOpen = True
        dlg.AllowFullOpen = True
        dlg.ShowHelp = True
        dlg.Color = ColorButton.BackColor
        ' The dialog result is not checked. On Cancel, the dialog's Color keeps the value set just
        ' above, so the button and the layer are rewritten with their current colour.
        dlg.ShowDialog()
        ColorButton.BackColor = dlg.Color
        _layers(layerIndex).Color = ColorButton.BackColor
    End Sub

End Class
