Partial Public Class FRM_HelicalAnalysisSettings
    Inherits Form
    ''' <summary>
    ''' NL starts and joins the lines of the MsgBox prompts and exception texts.
    ''' </summary>
    Private Const NL As String = vbCrLf

    ''' <summary>
    ''' With nothing calculated, OK accepts at once. When IsCalculated is set, the user must confirm
    ''' with OK or Cancel. Only OK sets GetValues and clears IsCalculated on the section at
    ''' _sectionIndex and on its current stage. Cancel at the prompt leaves GetValues as it was, and
    ''' the form still hides.
    ''' </summary>
    Private Sub BTNOk_Click(a As Object, b As System.EventArgs) Handles OkButton.Click
        Dim strR As String
        If IsCalculated Then
            Dim G As Integer
            If UnitConversions.StageCount = 1 Then
                strR = NL + "Analysis results are not cleared with the new limiting methods."
                strR += NL + "Uplift limits will be adjusted based on QSUs."
                G = MsgBox(strR, MsgBoxStyle.OkCancel, AppTitle + " - Error Checking")
            Else
                strR = NL + "Analysis results are not cleared with the new limiting methods."
                strR += NL + "Uplift limits will be adjusted based on QSUs."
                G = MsgBox(strR, MsgBoxStyle.OkCancel, AppTitle + " - Error Checking")
            End If

            Select Case G
                Case MsgBoxResult.Ok
                    GetValues = True
                    CountryLookup.DesignSections(_sectionIndex).IsCalculated = False
                    CountryLookup.DesignSections(_sectionIndex).Stages(CountryLookup.DesignSections(_sectionIndex).CurrentStage).IsCalculated = False
            End Select
        Else
            GetValues = True
        End If

        ' Hide ends the ShowDialog call in the constructor, and the controls stay readable for
        ' GetFormValues.
        Me.Hide()

    End Sub
    Private Sub BTNCancel_Click(a As System.Object, b As System.EventArgs) Handles CancelButton.Click
        ' False makes the constructor skip every write back.
        GetValues = False
        Me.Hide()

    End Sub
    ''' <summary>
    ''' Reads every control into _analysisSettings, then the tieback fields, then copies the whole
    ''' object into gen, and with RockOptionCheck ticked into each wall's stages too. Text reaches
    ''' the settings through VB's implicit conversion, so non-numeric text for a numeric setting
    ''' throws and stops before CopyTo runs.
    ''' </summary>
    Private Sub GetFormValues(ByRef S As SummaryTableBuilder.DesignSection, ByRef gen As Helical_Analysis_Settings)
        ' HI is the last stage index of S and bounds the stage loop for every wall, so each wall
        ' needs at least S.Stages.Count stages.
        Dim HI As Integer = S.Stages.Count - 1

        ' Limiting Effective Stress
        _analysisSettings.LimitSVE = LimitSveBox.Text
        _analysisSettings.UseLimitingEffectiveStress = LimitEffectiveStressCheck.Checked
        _analysisSettings.IncludeShaftFriction = IncludeShaftCheck.Checked

        ' General Information  

        _analysisSettings.TimeDesign = BearingTextBox.Text
        _analysisSettings.ExamineDesignLife = CorrosionCheck.Checked
        _analysisSettings.CorrosionApproach = CorrosionApproachBox.SelectedIndex

        _analysisSettings.UseSoilBonds = UseSoilBondsCheck.Checked
        _analysisSettings.MyTB.IsPressured = IsPressuredCheck.Checked

        _analysisSettings.DFRP = DfrpBox.Text
        _analysisSettings.DFRC = DfrcBox.Text

        _analysisSettings.IncludeTipResistance = CorrosionOptionCheck.Checked
        ' Math.Max turns -1 (no selection) into 0. The other SelectedIndex values below, such as
        ' BearingCapEquation, are stored as they are, -1 included.
        _analysisSettings.Shaft_Friction_Method = Math.Max(CylinderCombo.SelectedIndex, 0)


        _analysisSettings.UseShaftDisturbanceFactor = ShaftDisturbanceCheck.Checked
        _analysisSettings.ShaftDistrurbanceFactor = ShaftDisturbTextBox.Text


        _analysisSettings.LimitFactorBearingDgamma = DepthTextBox.Text
        _analysisSettings.OptionLimitBearingDgamma = BearingLimitCheck.Checked
        _analysisSettings.BearingCapEquation = BearingCapCombo.SelectedIndex
        _analysisSettings.BearingCapacityFormulation = Me.BearingFormulationBox.SelectedIndex
        _analysisSettings.PerformDepthAnalysis = DepthAnalysisCheck.Checked
        _analysisSettings.MaxDepth = ForceTextBox.Text
        _analysisSettings.DeltaDepth = DeltaDepthBox.Text
        _analysisSettings.PerformSettlementAnalysis = SecondaryCheck.Checked
        _analysisSettings.DefineCapFromSettlement = DefineCapFromSettlementCheck.Checked
        _analysisSettings.ConsiderDisturbanceEffects = DisturbanceEffectsCheck.Checked
        _analysisSettings.Settlement_Shaft_RM = SettlementShaftRmBox.Text
        _analysisSettings.Settlement_Shaft_EXP = SettlementShaftExpBox.Text
        _analysisSettings.Settlement_Ymax = SettlementYmaxBox.Text
        _analysisSettings.Settlement_Aeffect = SettlementAeffectBox.Text
        _analysisSettings.Settlement_IncludeCorrosion = SettlementCorrosionCheck.Checked
        _analysisSettings.Settlement_EXP_Rf = SettlementExpRfBox.Text

        _analysisSettings.SoilFrictionFromSPT = SoilFrictionSptBox.SelectedIndex
        _analysisSettings.Soil_EstimateE_FromSPT = EstimateECheck.Checked
        _analysisSettings.Soil_EstimateSu_FromSPT = EstimateSuCheck.Checked
        _analysisSettings.Soil_EstimateOCR_FromSPT = EstimateOcrCheck.Checked


        _analysisSettings.DrilledPile_SteelADH = SteelAdhBox.Text
        _analysisSettings.DrilledPile_Cfactor_Rock = CfactorRockBox.Text
        _analysisSettings.DrilledPile_NcrRock = NcrRockBox.Text
        _analysisSettings.DrilledPile_QRockMethod = QRockMethodBox.SelectedIndex

        _analysisSettings.PercentMaxUpliftSVE = PercentUpliftBox.Text
        _analysisSettings.UseMaximumUpliftQultAsPercentageOfSVE = LimitTensionSveCheck.Checked
        _analysisSettings.NorlandAdjustmentMethod = NorlandMethodBox.SelectedIndex

        ' Tieback extraction  
        Call GetTiebackParam(_analysisSettings.MyTB)

        ' Runs after the tieback is filled and before CopyTo, so whatever it changes on
        ' _analysisSettings from the project sleeves is copied as well.
        _analysisSettings.IntegrityTestSoilForPY(CountryLookup.Project3D.Sleeves)


        ' CopyTo runs only after every field is set, so gen receives the complete set.
        _analysisSettings.CopyTo(gen)

        If RockOptionCheck.Checked Then
            ' p runs from 0 through GetNumberOfWalls inclusive, and q from 0 through HI.
            For p = 0 To S.GetNumberOfWalls
                For q = 0 To HI
                    _analysisSettings.CopyTo(S.Walls(p).Stages(q).GeneralInfo)
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' The inverse of UpdateTBform: each control goes back to the tieback field it was filled from,
    ''' plus Adhesion_Mode from AdhesionModeBox, which UpdateForm fills.
    ''' </summary>
    Private Sub GetTiebackParam(ByRef g As Calculations.Tieback)
        g.IsPressured = IsPressuredCheck.Checked
        g.Pressure = PressureBox.Text
        g.AllSTR = AllStrBox.Text
        g.FixColor = FixColorButton.BackColor
        g.StrandColor = FreeColorButton.BackColor

        g.FallGEO = FallGeoBox.Text
        g.FmaxGEO = FmaxGeoBox.Text
        g.GeoSafetyFactor = FsGeoTextBox.Text

        g.AdhesionAtLimit1 = AdhesionC1Box.Text
        g.AdhesionAtLimit2 = AdhesionC2Box.Text
        g.Cmult = CmultBox.Text
        g.Clim1 = Clim1Box.Text
        g.Clim2 = Clim2Box.Text

        g.Adhesion_Mode = AdhesionModeBox.SelectedIndex

    End Sub

    ''' <summary>
    ''' Runs only after Validating has accepted the text. The stored factor is floored at 2: 1.5
    ''' becomes 2 and the box is rewritten to show 2, while 3 stays 3.
    ''' </summary>
    Private Sub TXT_FSgeo_Validated(a As Object, b As System.EventArgs) Handles FsGeoTextBox.Validated
        ValidationErrors.SetError(a, "")
        Dim strText As String
        strText = a.Text
        Dim safetyFactor As Double
        safetyFactor = a.Text

        Try
            _analysisSettings.MyTB.GeoSafetyFactor = Math.Max(safetyFactor, 2)
            FsGeoTextBox.Text = _analysisSettings.MyTB.GeoSafetyFactor
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' When ValidatePositiveNumber throws, Cancel keeps focus in the box and its message shows
    ''' through ValidationErrors; Validated does not run. The FmaxGEO and FallGEO checks below
    ''' follow the same pattern.
    ''' </summary>
    Private Sub TXT_FSgeo_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles FsGeoTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Select Case converts a.Checked to a number: False is 0 and True is -1, so Case Else means
    ''' checked. EnableItems then refreshes the Enabled states from the changed settings.
    ''' </summary>
    Private Sub RB_Torque_Click(a As Object, b As System.EventArgs) Handles TorqueRadio.Click
        Select Case a.Checked
            Case 0
                _analysisSettings.UseTorqueRatingMethod = False
            Case Else
                _analysisSettings.UseTorqueRatingMethod = True
        End Select
        EnableItems(_analysisSettings)
    End Sub
    ''' <summary>
    ''' Case -1 matches True, so only checking this button clears UseTorqueRatingMethod; unchecking
    ''' it changes nothing here.
    ''' </summary>
    Private Sub RB_Shaft_Click(a As Object, b As System.EventArgs) Handles AlternateRatingRadio.Click
        Select Case a.Checked
            Case -1
                _analysisSettings.UseTorqueRatingMethod = False
        End Select
        EnableItems(_analysisSettings)
    End Sub
    Private Sub CHK_IncludeShaft_Click(a As Object, b As System.EventArgs) Handles IncludeShaftCheck.Click
        Select Case a.Checked
            Case 0
                _analysisSettings.IncludeShaftFriction = False
            Case Else
                _analysisSettings.IncludeShaftFriction = True
        End Select
        EnableItems(_analysisSettings)
    End Sub

    Private Sub CHK_UseGeneralBond_Click(a As Object, b As System.EventArgs) Handles UseSoilBondsCheck.Click
        Select Case a.Checked
            Case 0
                _analysisSettings.UseSoilBonds = False
            Case Else
                _analysisSettings.UseSoilBonds = True
        End Select
        EnableItems(_analysisSettings)
    End Sub

    ''' <summary>
    ''' EnableItems reads MyTB.IsPressured to decide whether PressureBox is enabled.
    ''' </summary>
    Private Sub CHK_IsPressured_Click(a As Object, b As System.EventArgs) Handles IsPressuredCheck.Click
        Select Case a.Checked
            Case 0
                _analysisSettings.MyTB.IsPressured = False
            Case Else
                _analysisSettings.MyTB.IsPressured = True
        End Select
        EnableItems(_analysisSettings)
    End Sub
    Private Sub CHK_UseLimitSVE_Click(a As Object, b As System.EventArgs) Handles LimitEffectiveStressCheck.Click
        Select Case a.Checked
            Case 0
                _analysisSettings.UseLimitingEffectiveStress = False
            Case Else
                _analysisSettings.UseLimitingEffectiveStress = True
        End Select
        EnableItems(_analysisSettings)
    End Sub

    ''' <summary>
    ''' Re-enables the three groups first, then narrows by the flags. Torque method on: FsGeoGroup
    ''' is disabled. Torque off with shaft friction: soil bonds on disables both the pressured box
    ''' and PressureBox. Bonds off but pressured enables the box, and PressureBox follows
    ''' IsPressured. Neither set makes LimitSveBox follow UseLimitingEffectiveStress. Controls not
    ''' reached keep their last Enabled state.
    ''' </summary>
    Private Sub EnableItems(ByRef g As Helical_Analysis_Settings)

        Me.GeoGroup.Enabled = True
        Me.GeneralBondGroup.Enabled = True
        Me.ShaftGroup.Enabled = True

        If g.UseTorqueRatingMethod Then
            Me.FsGeoGroup.Enabled = False

        Else
            Me.FsGeoGroup.Enabled = True

            If g.IncludeShaftFriction Then
                If g.UseSoilBonds Or g.MyTB.IsPressured Then
                    If g.UseSoilBonds Then
                        Me.IsPressuredCheck.Enabled = False
                        Me.PressureBox.Enabled = False
                    Else
                        Me.IsPressuredCheck.Enabled = True
                        Me.PressureBox.Enabled = g.MyTB.IsPressured
                    End If
                Else
                    Me.LimitSveBox.Enabled = g.UseLimitingEffectiveStress
                End If
            End If
        End If

        ' A Boolean set to Nothing is False, so mode 2 or any unlisted value hides both adhesion
        ' panels, the same mapping the adhesion combo handler uses. This reads the stored
        ' Adhesion_Mode, not the combo.
        Dim adhStr As Boolean = Nothing
        Dim adhAlpha As Boolean = Nothing

        Select Case g.MyTB.Adhesion_Mode
            Case 0
                adhStr = True
            Case 1
                adhAlpha = True
            Case 2
        End Select
        Me.AdhesionPanel.Visible = adhAlpha
        Me.AdhesionPanelOne.Visible = adhStr
    End Sub

    Private Sub CHK_UserGeoCap_Click(a As Object, b As System.EventArgs) Handles UserGeoCapCheck.Click
        Select Case a.Checked
            Case 0
                _analysisSettings.MyTB.UserGeoCap = False
            Case Else
                _analysisSettings.MyTB.UserGeoCap = True
        End Select
        EnableItems(_analysisSettings)
    End Sub
    ''' <summary>
    ''' Once validation passes, clears the error and stores the text as a Double in MyTB.FmaxGEO.
    ''' FallGEO and AllSTR below work the same way.
    ''' </summary>
    Private Sub TXT_FmaxGEO_Validated(a As Object, b As System.EventArgs) Handles FmaxGeoBox.Validated
        ValidationErrors.SetError(a, "")
        Dim strText As String
        strText = a.Text
        Dim t_forces As Double = a.Text
        _analysisSettings.MyTB.FmaxGEO = t_forces
    End Sub
    Private Sub TXT_FmaxGEO_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles FmaxGeoBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try

    End Sub
    Private Sub TXT_FallGEO_Validated(a As Object, b As System.EventArgs) Handles FallGeoBox.Validated
        ValidationErrors.SetError(a, "")
        Dim strText As String
        strText = a.Text
        Dim t_forces As Double = a.Text
        _analysisSettings.MyTB.FallGEO = t_forces
    End Sub
    Private Sub TXT_FallGEO_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles FallGeoBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub

    Private Sub TXT_AllSTR_Validated(a As Object, b As System.EventArgs) Handles AllStrBox.Validated
        ValidationErrors.SetError(a, "")
        Dim strText As String
        strText = a.Text
        Dim t_forces As Double = a.Text
        _analysisSettings.MyTB.AllSTR = t_forces
    End Sub

    ''' <summary>
    ''' After the positive-number check, any value above 44 is rejected with the Da message: 50
    ''' cancels the edit and shows that text, while 30 passes.
    ''' </summary>
    Private Sub TXT_AllSTR_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles AllStrBox.Validating
        Dim Msg As String
        Try
            UnitConversions.ValidatePositiveNumber(a)
            Dim s As Double = a.Text
            If s > 44.0 Then Throw New System.Exception(NL + "Da parameter is too large. Expected 25 to 40 ksi.")
            If s > 5000 Then
                Msg = NL + "Consider a lower Da parameter. " + NL + "Typical values are 25 to 45 ksi."
                If MsgBox(Msg, MsgBoxStyle.OkCancel, AppTitle + " - Error Checking") = MsgBoxResult.Ok Then
                    a.text = 5000
                End If
            End If
        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' The dialog opens at the button's current color with only the basic palette. Its DialogResult
    ''' is not read, so the button and MyTB.FixColor take whatever Color holds when it closes.
    ''' </summary>
    Private Sub BTN_FixColor_Click(a As Object, b As System.EventArgs) Handles FixColorButton.Click
        Dim MyDialog As New ColorDialog()
        ' Keeps the user from selecting a custom color.

        MyDialog.AllowFullOpen = False
        ' Allows the user to get help. (The default is false.)

        MyDialog.ShowHelp = True

        MyDialog.Color = FixColorButton.BackColor

        MyDialog.ShowDialog()
        FixColorButton.BackColor = MyDialog.Color

        _analysisSettings.MyTB.FixColor = FixColorButton.BackColor
    End Sub

    ''' <summary>
    ''' Same steps as the fixed color, stored in MyTB.StrandColor.
    ''' </summary>
    Private Sub BTN_FreeColor_Click(a As Object, b As System.EventArgs) Handles FreeColorButton.Click
        Dim MyDialog As New ColorDialog()
        ' Keeps the user from selecting a custom color.

        MyDialog.AllowFullOpen = False
        ' Allows the user to get help. (The default is false.)

        MyDialog.ShowHelp = True

        MyDialog.Color = FreeColorButton.BackColor

        MyDialog.ShowDialog()
        FreeColorButton.BackColor = MyDialog.Color

        _analysisSettings.MyTB.StrandColor = FreeColorButton.BackColor
    End Sub


    ''' <summary>
    ''' The Try drops a failed conversion, so ElasticModification keeps its previous value when the
    ''' text is not a number.
    ''' </summary>
    Private Sub TXT_EMOD_Validated(a As Object, b As System.EventArgs) Handles EmodBox.Validated
        ValidationErrors.SetError(a, "")
        Dim strText As String
        strText = a.Text
        Try
            Dim elasticModification As Double = a.Text
            _analysisSettings.ElasticModification = elasticModification
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' ValidateNumber is given 8.0, 443 and "ksi"; if it throws, focus stays in the box. Above 85
    ''' the user must confirm: 100 with OK is accepted, 100 with Cancel throws the prompt text as
    ''' the error, and 50 passes with no prompt.
    ''' </summary>
    Private Sub TXT_EMOD_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles EmodBox.Validating

        Try
            UnitConversions.ValidateNumber(a, 8.0, 443, "ksi")
            Dim x As Double = a.text
            Dim msg As String
            If x > 85 Then
                msg = "Expected modification factor reduction: 0.85 to 0.95." & NL & NL
                msg = msg & "A value of " & x & " seems to be too high." & NL & "A modification factor reduction of ' & x &' will be used."
                If MsgBox(msg, MsgBoxStyle.Exclamation + MsgBoxStyle.OkCancel, AppTitle + " - Error Checking") <> MsgBoxResult.Ok Then
                    Throw New System.Exception(msg)
                End If
            End If
        Catch ex As Exception
            b.Cancel = True
            ValidationErrors.SetError(a, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Checked drives both Visible and Enabled of TopPanel, and LimitSveBox's Enabled is then read
    ''' back from TopPanel.Visible.
    ''' </summary>
    Private Sub CHK_UseLimitSVE_CheckedChanged(a As System.Object, b As System.EventArgs) Handles LimitEffectiveStressCheck.CheckedChanged
        Select Case CType(a, CheckBox).Checked
            Case 0
                TopPanel.Visible = False
                TopPanel.Enabled = False

            Case Else
                TopPanel.Visible = True
                TopPanel.Enabled = True

        End Select

        Me.LimitSveBox.Enabled = Me.TopPanel.Visible
    End Sub
    ''' <summary>
    ''' Only MiddlePanel visibility changes here; the Enabled states of the pressure controls come
    ''' from EnableItems.
    ''' </summary>
    Private Sub CHK_Pressure_CheckedChanged(a As System.Object, b As System.EventArgs) Handles IsPressuredCheck.CheckedChanged
        Select Case CType(a, CheckBox).Checked
            Case 0
                MiddlePanel.Visible = False

            Case Else
                MiddlePanel.Visible = True

        End Select
    End Sub
    ''' <summary>
    ''' FsGeoGroup is shown only while the alternate method is checked; EnableItems sets its Enabled
    ''' state separately.
    ''' </summary>
    Private Sub RB_Method_Resistance_CheckedChanged(a As System.Object, b As System.EventArgs) Handles AlternateRatingRadio.CheckedChanged
        Select Case CType(a, RadioButton).Checked
            Case 0
                FsGeoGroup.Visible = False
            Case Else
                FsGeoGroup.Visible = True

        End Select

    End Sub

    ''' <summary>
    ''' Visibility only; EnableItems re-enables these two groups on each call.
    ''' </summary>
    Private Sub CHK_IncludeShaftFriction_CheckedChanged(a As System.Object, b As System.EventArgs) Handles IncludeShaftCheck.CheckedChanged
        Select Case CType(a, CheckBox).Checked
            Case 0
                GeneralBondGroup.Visible = False
                ShaftGroup.Visible = False
            Case Else
                GeneralBondGroup.Visible = True
                ShaftGroup.Visible = True
        End Select
    End Sub
    Private Sub CHK_ExamineCorrosion_CheckedChanged(a As System.Object, b As System.EventArgs) Handles CorrosionCheck.CheckedChanged
        Select Case CType(a, CheckBox).Checked
            Case 0
                CylinderGroup.Visible = False
                BearingGroup.Visible = False
            Case Else
                CylinderGroup.Visible = True
                BearingGroup.Visible = True
        End Select
    End Sub
    ''' <summary>
    ''' CapPanel and DepthTextBox follow the check together.
    ''' </summary>
    Private Sub CHK_OptionUseBearingLimit_CheckedChanged(a As System.Object, b As System.EventArgs) Handles BearingLimitCheck.CheckedChanged
        Select Case CType(a, CheckBox).Checked
            Case 0
                CapPanel.Visible = False
                DepthTextBox.Enabled = False
            Case Else
                CapPanel.Visible = True
                DepthTextBox.Enabled = True
        End Select


    End Sub

    Private Sub CHK_DepthAnalysis_CheckedChanged(a As System.Object, b As System.EventArgs) Handles DepthAnalysisCheck.CheckedChanged
        LoadGroup.Enabled = DepthAnalysisCheck.Checked
    End Sub

    ''' <summary>
    ''' When GetVals on FRM_PileCriteria returns True, every design section is reset and the list is
    ''' rebuilt from PileSettlementCriteria; False leaves both as they were.
    ''' </summary>
    Private Sub Button1_Click(a As System.Object, b As System.EventArgs) Handles CalculateButton.Click
        Dim f As New FRM_PileCriteria
        If f.GetVals Then
            Call SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)
            Call Update_PileAcceptanceCriteria(Me.CriteriaList, PileSettlementCriteria)
        End If

    End Sub

    Private Sub CHK_Distrubance_CheckedChanged(a As System.Object, b As System.EventArgs) Handles DisturbanceEffectsCheck.CheckedChanged
        DistributeFactorsButton.Visible = DisturbanceEffectsCheck.Checked
    End Sub

    ''' <summary>
    ''' Does the same reset as the criteria button, but there is no list to refresh.
    ''' </summary>
    Private Sub BTN_DistrurbFactors_Click(a As System.Object, b As System.EventArgs) Handles DistributeFactorsButton.Click
        Dim f As New FRM_PlateDistrurbanceEffectsvb
        If f.GetVals Then
            Call SummaryTableBuilder.ResetALLDesignSections(CountryLookup.DesignSections)
        End If

    End Sub

End Class
