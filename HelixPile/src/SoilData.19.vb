Partial Public Class SoilData
    Inherits Form

    Private Sub BTN_DeleteALl_Click(a As Object, b As EventArgs) Handles DeleteAllButton.Click
        ' RedimPreserve shrinks _layers to size 1, keeping the earlier entries, and _indexList is
        ' trimmed to its first two entries. RemoveRange needs _indexList to hold at least two
        ' items.
        EarthPressure.SoilLayer2.RedimPreserve(_layers, 1)
        _indexList.RemoveRange(2, _indexList.Count - 2)
        LayerListBox.Items.Clear()
        ' The list is rebuilt with _layers(1) alone. In this file, list index i maps to _layers(i
        ' + 1), so slot 0 never appears in the list.
        LayerListBox.Items.Add(_layers(1).Name)
        LayerListBox.SelectedIndex = 0
        ' _layerCount2 is kept in step with the single listed layer.
        _layerCount2 = 1
    End Sub


    Private Sub RB_PYmodelClick(a As Object, b As EventArgs) Handles PyModelRadioOne.Click, PyModelRadioTwo.Click, RadioThree.Click, RadioFour.Click, RadioFive.Click, RadioSix.Click, RadioSeven.Click
        ' With no selection, so is 0 and nothing is stored. Each radio's Tag carries its model
        ' number.
        Dim so As Integer = LayerListBox.SelectedIndex + 1                   'soil object:  so
        If so >= 1 Then _layers(so).PYmodel = a.Tag
    End Sub
    Private Sub UpdateLateralPYpileModelData(ByRef a As EarthPressure.SoilLayer2)
        Dim m3 As Boolean, m4 As Boolean, m5 As Boolean, m6 As Boolean
        Dim PyModelDef As Integer
        ' The soil type sets one allowed-group flag and a default model. Sand-like types 0, 3 and
        ' 4 allow the m3 models with default 1, silt allows m4 with default 2, clay allows m5 with
        ' default 6, and rock allows m6 with default 5.
        Select Case a.SoilType
            Case 0   'sand
                m3 = True : PyModelDef = 1
            Case 2   'silt
                m4 = True : PyModelDef = 2
            Case 4
                m3 = True : PyModelDef = 1
            Case 1   'clay
                m5 = True : PyModelDef = 6
            Case 3
                m3 = True : PyModelDef = 1
            Case 5   'rock
                m6 = True : PyModelDef = 5
        End Select
        ' The ratio panel appears only for rock.
        RatioPanel.Visible = If(a.SoilType = 5, True, False)
        Dim redo As Boolean = True
        Dim IsSandRad As Boolean = False : Dim IsClayRad As Boolean = False : Dim IsRockRad As Boolean = False
        ' This loop checks the stored model against the soil's group. An allowed model leaves redo
        ' True and the loop exits. A disallowed one resets PYmodel to the default, shows a message
        ' and checks again. For example, clay with PYmodel 0: m3 is False, so PYmodel becomes 6,
        ' and the second pass checks RadioSeven and exits. A PYmodel outside 0 to 6 matches no
        ' case, and the loop exits with no radio changed.
        Do While redo = True
            IsSandRad = False : IsClayRad = False : IsRockRad = False
            Select Case a.PYmodel
                Case 0
                    PyModelRadioTwo.Checked = True
                    If Not m3 Then redo = False
                    IsSandRad = True
                Case 1
                    PyModelRadioOne.Checked = True
                    If Not m3 Then redo = False
                    IsSandRad = True
                Case 2
                    RadioFive.Checked = True
                    If Not m4 Then redo = False
                    IsSandRad = True
                Case 3
                    RadioFour.Checked = True
                    If Not m5 Then redo = False
                    IsClayRad = True
                Case 6
                    RadioSeven.Checked = True
                    If Not m5 Then redo = False
                    IsClayRad = True
                Case 4
                    RadioThree.Checked = True
                    If Not m5 Then redo = False
                    IsClayRad = True
                Case 5
                    RadioSix.Checked = True
                    If Not m6 Then redo = False
                    IsRockRad = True
            End Select
            If redo = True Then Exit Do
            redo = True
            Dim msg As String = "This py generation model is not considered for this soil type, please select another"
            ' a is passed ByRef, so the reset model is written back to the caller's layer.
            a.PYmodel = PyModelDef
            If MsgBox(msg, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, UnitConversions.AppTitle & " G E O T E C H N I C A L    D A T A") <> MsgBoxResult.Ok Then MainTabs.SelectedTab = SecondTab
        Loop
        ' The groups follow the soil-type flags, while the three panels follow the category of the
        ' model finally chosen.
        RadioGroupOne.Visible = m5
        RadioGroupTwo.Visible = m4
        RadioGroupThree.Visible = m6
        MaterialGroup.Visible = m3
        TopPanel.Visible = IsClayRad
        FooterPanel.Visible = IsRockRad
        MiddlePanel.Visible = IsSandRad

        ' Rock fields are loaded for every soil type, not just rock.
        RockQuTextBox.Text = a.RockQu
        RockUseCheckBox.Checked = a.RockDoNotUseQu
        KrmTextBox.Text = a.Krm
        RqdTextBox.Text = a.RQD
    End Sub
    Private Sub GetLatPileData(ByRef a As EarthPressure.SoilLayer2)     'based on the currently selected radio button (py_Model), assign to data object, A
        ' This is the inverse of the mapping in UpdateLateralPYpileModelData. If more than one
        ' radio were checked, the later test would win, with RadioSix tested last.
        If PyModelRadioTwo.Checked = True Then a.PYmodel = 0

        If PyModelRadioOne.Checked = True Then a.PYmodel = 1
            If RadioFive.Checked = True Then a.PYmodel = 2
            If RadioFour.Checked = True Then a.PYmodel = 3
            If RadioThree.Checked = True Then a.PYmodel = 4
            If RadioSeven.Checked = True Then a.PYmodel = 6
            If RadioSix.Checked = True Then a.PYmodel = 5
    End Sub
    Private Sub CHK_RockUse_c_Friction_CheckedChanged(a As Object, b As EventArgs) Handles RockUseCheckBox.CheckedChanged
        ' This handler only sets visibility; the layer write is in the next handler.
        If RockUseCheckBox.Checked = True Then
            BottomPanel.Visible = True
        Else
            BottomPanel.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' This is also bound to CheckedChanged, so any change of Checked writes RockDoNotUseQu to the
    ''' selected layer, including the change made by UpdateLateralPYpileModelData.
    ''' </summary>
    Private Sub CHK_RockUse_c_Friction_Click(a As Object, b As EventArgs) Handles RockUseCheckBox.CheckedChanged
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).RockDoNotUseQu = RockUseCheckBox.Checked
    End Sub

    Private Sub Est_KlateralSandsTool_Click(a As Object, b As EventArgs) Handles KlateralMenuItemOne.Click, KlateralMenuItemTwo.Click, KlateralMenuItemThree.Click, KlateralMenuItemFour.Click, KlateralMenuItemFive.Click, KlateralMenuItemSix.Click
        ' Tag holds the imperial value. For unit systems above 1, it is scaled by the
        ' FrictionFactor of the converter from MaterialTable(0) to the current system's entry,
        ' then rounded to the project's rounding digits plus two.
        Dim t As Double = a.Tag 'kreese value which is PSI/in in imperial units
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then   'if metric then 
            Dim cvt = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1))
            t *= cvt.FrictionFactor 'convert lb/in3 to kN/m3
            t = Math.Round(t, CountryLookup.Project3D.GeneralInfo.RoundingDigits + 2)
        End If
        KReeseTextBox.Text = t
        ' The layer reads back the box text so it keeps the same rounded figure that is shown.
        ' There is no selection check before this write.
        _layers(LayerListBox.SelectedIndex + 1).kReese = CDbl(KReeseTextBox.Text)
    End Sub
    Private Sub BTN_EST_Kreese_Click(a As Object, b As EventArgs) Handles EstKreeseButton.Click
        ' Fixed offsets place the menu beside EstKreeseButton within RadioGroupFour; the e50
        ' button uses the same offsets.
        MainContextMenu.Show(Me, RadioGroupFour.Left + EstKreeseButton.Location.X + 76 + 38, RadioGroupFour.Top + EstKreeseButton.Location.Y + 435)
    End Sub
    Private Sub SoftClays002ToolStripMenuItem_Click(a As Object, b As EventArgs) Handles SoftClays002MenuItem.Click, SoftClaysSecondMenuItem.Click, SoftClaysThirdMenuItem.Click, SoftClaysFourthMenuItem.Click, SoftClaysFifthMenuItem.Click
        ' Tag carries the e50 value. It is always shown, but stored only when a layer is selected.
        Dim e50Value As Double = a.Tag
        E50Box.Text = e50Value
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        If so >= 1 Then _layers(so).e50 = e50Value
    End Sub
    Private Sub BTN_EST_e50_Click(a As Object, b As EventArgs) Handles EstE50Button.Click
        SecondContextMenu.Show(Me, RadioGroupFour.Left + EstE50Button.Location.X + 76 + 38, RadioGroupFour.Top + EstE50Button.Location.Y + 435)
    End Sub
    Private Sub CHK_JointsOpen_Click(a As Object, b As EventArgs) Handles JointsOpenCheckBox.Click        'true/false  joints are open
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        If so >= 1 Then _layers(so).Rock_JointsOpen = JointsOpenCheckBox.Checked
    End Sub
    Private Sub CHK_UseSuSVE_CheckedChanged(a As Object, b As EventArgs) Handles UseSuSveCheckBox.CheckedChanged
        ' CheckedChanged only enables BearingPanel; the layer flag is written on Click. Setting
        ' Checked in code therefore changes the panel without touching the layer.
        BearingPanel.Enabled = UseSuSveCheckBox.Checked
    End Sub
    Private Sub CHK_UseSuSVe_Clicked(a As Object, b As EventArgs) Handles UseSuSveCheckBox.Click
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        ' a.checked is read late-bound from the sender, and the layer flag mirrors it.
        If a.checked = True Then _layers(so).UseClaySVEslope = True Else _layers(so).UseClaySVEslope = False
    End Sub
    Private Sub TXTSuStart_Validated(a As Object, b As EventArgs) Handles SuStartTextBox.Validated
        ' Validated follows a Validating pass that was not cancelled, so the error mark is cleared
        ' and a.Value, read late-bound, is stored in the layer.
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).SuStart = a.Value
    End Sub
    Private Sub TXT_fclaySuSVE_Validated(a As Object, b As EventArgs) Handles FclaySuSveTextBox.Validated
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).fClaySVEslope = a.Value
    End Sub
    Private Sub TXT_fclaySuSVE_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles FclaySuSveTextBox.Validating
        Try ' Check for a proper number.  
            ' An exception from ValidateNumber or from converting a.Value sets Cancel, which keeps
            ' focus in the box. The ErrorProvider then shows the exception's message until the
            ' Validated handler clears it.
            Call UnitConversions.ValidateNumber(a)
            Dim v As Double = CDbl(a.Value)     'Note: Value always returns us: Val(txtNumber.Text).  We use value here to signal a program error if text is not a number 
        Catch ex As Exception
            b.Cancel = True
            InputErrors.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub SinfrForUncementedSandsSiltsToolStripMenuItem_Click(a As Object, b As EventArgs) Handles SinfrMenuItem.Click
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        ' This stores the sine of the friction angle in degrees, rounded to three decimals: 30
        ' gives 0.5 and 35 gives 0.574.
        Dim F As Double = Math.Sin(_layers(so).FrictionAngle * Math.PI / 180)
        _layers(so).NormalisedOcr = Math.Round(F, 3)
        InputBox16.Text = _layers(so).NormalisedOcr
    End Sub
    Private Sub CHK_UseStrainSoftening_CheckedChanged(a As Object, b As EventArgs) Handles UseStrainSofteningCheckBox.CheckedChanged
        ' Visibility follows CheckedChanged; the layer flag is written in the Click handler.
        StrainSofteningGroupBox.Visible = UseStrainSofteningCheckBox.Checked
    End Sub
    Private Sub CHK_UseStrainSoftening_Click(a As Object, b As EventArgs) Handles UseStrainSofteningCheckBox.Click
        'yes click on the button so change the current soils use strain softening value
        Dim strSoil As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        ' Setting Checked in code does not raise Click, so loading a layer that sets this box does
        ' not write back here.
        _layers(so).UseStrainSoftening = UseStrainSofteningCheckBox.Checked
    End Sub
    Private Sub TXT_ePeak_Validated(a As Object, b As EventArgs) Handles EpeakTextBox.Validated
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        ' The three strain-softening inputs follow the same pattern, each storing a.Value in its
        ' own layer field.
        _layers(so).ePeak = a.Value
    End Sub
    Private Sub TXT_eResidual_Validated(a As Object, b As EventArgs) Handles EresidualTextBox.Validated
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).eResidual = a.Value
    End Sub
    Private Sub TXT_ResidualStrengthReduce_Validated(a As Object, b As EventArgs) Handles ResidualStrengthTextBox.Validated
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).RatioResidualReduce = a.Value
    End Sub
    Private Sub TXT_epeak_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles EpeakTextBox.Validating, EresidualTextBox.Validating, ResidualStrengthTextBox.Validating
        Try ' Check for a proper number.  
            Call UnitConversions.ValidateNumber(a)
            Dim v As Double = CDbl(a.Value)     'Note: Value always returns us: Val(txtNumber.Text).  We use value here to signal a program error if text is not a number 
        Catch ex As Exception
            b.Cancel = True
            InputErrors.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub TXT_PercentGravel_Validated(a As Object, b As EventArgs) Handles PercentGravelTextBox.Validated
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).PercentGravel = a.Value
    End Sub
    Private Sub TXT_PercentGravel_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles PercentGravelTextBox.Validating
        Try ' Check for a proper number.  
            Call UnitConversions.ValidateNumber(a)
            Dim v = CDbl(a.Value)     'Note: Value always returns us: Val(txtNumber.Text).  We use value here to signal a program error if text is not a number 
            ' The accepted range is a fraction from 0.08 to 0.88 inclusive: 0.5 passes and 50 is
            ' rejected.
            If v < 0.08 Or v > 0.88 Then Throw New Exception("Percent gravel must be between 8% and 88%")
        Catch ex As Exception
            b.Cancel = True
            InputErrors.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub CBX_ExactRockType_SelectedIndexChanged(a As Object, b As EventArgs) Handles ExactRockTypeComboBox.SelectedIndexChanged
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        ' Each rock combo stores its SelectedIndex straight into the layer, with no selection
        ' check.
        _layers(so).RockExactType = ExactRockTypeComboBox.SelectedIndex
    End Sub
    Private Sub CBX_RockType_SelectedIndexChanged(a As Object, b As EventArgs) Handles RockTypeComboBox.SelectedIndexChanged
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).RockType = RockTypeComboBox.SelectedIndex
    End Sub
    Private Sub CBX_RockQuality_SelectedIndexChanged(a As Object, b As EventArgs) Handles RockQualityComboBox.SelectedIndexChanged
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).RockQuality = RockQualityComboBox.SelectedIndex
    End Sub
    Private Sub TXT_Joint_Sv_Validated(a As Object, b As EventArgs) Handles JointSvTextBox.Validated
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).RockJoint_Spacing = a.Value
    End Sub
    Private Sub TXT_Joint_Tv_Validated(a As Object, b As EventArgs) Handles JointTvTextBox.Validated
        InputErrors.SetError(a, "")
        Dim value As String = a.Text
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        _layers(so).RockJoint_Thickness = a.Value
    End Sub
    Private Sub TXT_Joint_Tv_Sv_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles JointTvTextBox.Validating, JointSvTextBox.Validating
        Try ' Check for a proper number.  
            Call UnitConversions.ValidateNumber(a)
            ' Values below 0.08 are rejected, and exactly 0.08 passes. The comparison is made
            ' late-bound on a.Value.
            If a.Value < 0.08 Then Throw New Exception("Rock Joint sp0acing and Thickness must be > 8 percent of the Diameter ")
        Catch ex As Exception
            b.Cancel = True
            InputErrors.SetError(a, ex.Message)
        End Try
    End Sub
    Private Sub CBX_SoilType_SelectedIndexChanged(a As Object, b As EventArgs) Handles SoilTypeComboBox.SelectedIndexChanged
        Dim m2 As Boolean
        ' Only index 0 shows AstmClassComboBox.
        Dim m1 As Boolean : If SoilTypeComboBox.SelectedIndex = 0 Then m1 = True

        Select Case SoilTypeComboBox.SelectedIndex
            ' Sand-like indices 0, 3 and 4 share one branch. Clay calls only its Clicked routine;
            ' its CheckedChanged routine runs below with m2, so every non-clay type passes False
            ' to it.
            Case 0, 3, 4   'sand
                RB_Sand_CheckedChanged(True)
                RB_Sand_Clicked(True)
            Case 2   'silt
                RB_Silt_CheckedChanged(True)
                RB_Silt_Clicked(True)
            Case 1   'clay
                m2 = True
                RB_Clay_Clicked(True)
            Case 5   'rock
                RB_Rock_CheckedChanged(True)
                RB_Rock_Clicked(True)
        End Select
        AstmClassComboBox.Visible = m1
        RB_Clay_CheckedChanged(m2)
        Dim so As Integer = LayerListBox.SelectedIndex + 1
        ' UpdateLateralPYpileModelData reads a.SoilType, which still holds this layer's value from
        ' before the change. SoilType is written only after that call returns.
        UpdateLateralPYpileModelData(_layers(so))
        _layers(so).SoilType = SoilTypeComboBox.SelectedIndex

    End Sub


    Private Sub BTN_PASS_Click(a As Object, b As EventArgs) Handles PassButton.Click

        ' Class index 0 or no selection exits at once, and the prompt returns only Yes or No.
        If SoilClassComboBox.SelectedIndex <= 0 Then Exit Sub
        If MsgBox("OVERWRITE THE LIBRARY NAME AND DATA?", vbYesNo, UnitConversions.AppTitle & "    S A V E    S O I L") = MsgBoxResult.No Then Exit Sub

        Dim so As Integer = LayerListBox.SelectedIndex + 1
        ' A negative result from CheckDingoDBdescription stops the overwrite. Otherwise the layer
        ' takes the known soil's parameters for the class index, and the panel is reloaded from
        ' it.
        Dim je As Integer = CheckDingoDBdescription(SoilClassComboBox.SelectedIndex)
        If je < 0 Then Exit Sub
        _layers(so).SetParametersFromKnownSoil(CountryLookup.Project3D.GeneralInfo, SoilClassComboBox.SelectedIndex)
        Me.TransferSoiltoPanel(so)
    End Sub
End Class
