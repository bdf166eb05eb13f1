Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

#Region "Form Control"

    ''' <summary>
    ''' Commits the dialog. It compares the edited _layers with the project's Sleeves, asks before
    ''' discarding calculated design sections, passes the soils on through GetSoils(1) and the
    ''' boring and layer-line updates, then resets all design sections and hides the form.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim IsSame As Boolean = True
        Dim i As Integer
        Dim IsChanged As Boolean = False
        Dim msg As String
        Dim updateSoils As Boolean = True

        ' These display options are written before the prompt, so they take effect even if the
        ' user later cancels the soil update.
        UnitConversions.ShowOutputPane = AutoCheckBox.Checked
        UnitConversions.ShowSearchBar = ButteeCheckBox.Checked

        ' check if the soils are the same with original soils
        Try
            ' A count mismatch alone marks the soils as changed. Otherwise layers are compared
            ' pairwise from index 1 up to EarthPressure.LayerCount, and the first mismatch ends
            ' the loop.
            If CountryLookup.Project3D.Sleeves.Count <> Me._layers.Count Then
                IsSame = False
            Else
                For i = 1 To EarthPressure.LayerCount
                    If Not EarthPressure.CompareSoils(Me._layers(i), CountryLookup.Project3D.Sleeves(i)) Then
                        IsSame = False
                        Exit For
                    End If
                Next
            End If
        Catch ex As Exception
            ' Any exception during the comparison is treated as a difference, so the user is asked
            ' instead of the dialog failing.
            IsSame = False
        End Try

        ' IsChanged becomes True only if at least one design section is already calculated. With
        ' none calculated there is nothing to lose, so no prompt appears.
        For i = 0 To CountryLookup.Project3D.DesignSections.GetUpperBound(0)
            If CountryLookup.Project3D.DesignSections(i).IsCalculated Then
                IsChanged = True
                Exit For
            End If
        Next

        Dim msg2 As String
        ' The prompt needs both conditions. For example, if soils differ but no section has been
        ' calculated, updateSoils stays True and the soils are written without asking.
        If Not IsSame And IsChanged Then
            ' the soils has been changed, ask user to redefine design section
            msg = "Your soil parameters have been changed, this will empty your design sections but will not change your borings or soil layers."
            msg += "You will have to manually identify your design sections again but will not have to redefine your borings and/or soil layers."
            msg += "Do you wish to continue?"
            msg2 = UnitConversions.AppTitle & " - Save Project"
            If UnitConversions.StageCount = 1 Then
                msg = ""
                msg += ""
                msg2 = UnitConversions.AppTitle & ""
            End If
            ' OK clears the calculated sections. Cancel sets updateSoils to False, which skips
            ' GetSoils and the boring and layer-line updates, but the Ko reset, ShowSpringSymbols,
            ' ResetALLDesignSections and Hide below still run.
            If MsgBox(msg, MsgBoxStyle.OkCancel, msg2) = MsgBoxResult.Ok Then
                ' delete design sections
                SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.Project3D.DesignSections)
            Else
                updateSoils = False
            End If
        End If

        If updateSoils Then
            ' Runs before the two SurfaceLineModule calls, which receive _indexList and the
            ' project's borings, design sections and sleeves.
            GetSoils(1)

            SurfaceLineModule.UpdateBoringsforNewSoils(Me._indexList, CountryLookup.Project3D)
            SurfaceLineModule.UpdateLayerLinesforNewSoils(Me._indexList, CountryLookup.Project3D.DesignSections, CountryLookup.Project3D.Sleeves)
        End If

        ' update reducing factor for clay
        EarthPressure.SoilLayer2.ResetKoForClaysIfZero(CountryLookup.Project3D.Sleeves)

        UnitConversions.ShowSpringSymbols = ShowTestDataToggle.Pressed
        CountryLookup.Project3D.ResetALLDesignSections()
        Me.Hide()

    End Sub

    ''' <summary>
    ''' Only hides the form. Edits the handlers below already wrote into _layers stay in this form
    ''' and are not passed on here.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub CHK_Undrained_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndrainedRadio.Click
        ' The list is zero-based but _layers is used from index 1, so list row 2 maps to
        ' _layers(3). With nothing selected, SelectedIndex is -1, which gives 0 and skips the
        ' update.
        Dim i As Integer = LayerListBox.SelectedIndex + 1
        If i >= 1 Then
            If UndrainedRadio.Checked Then
                ' The two flags are always set as opposites, so a layer is never both drained and
                ' undrained through this control.
                Me._layers(i).IsDrained = False
                Me._layers(i).IsUndrained = True
            Else
                Me._layers(i).IsDrained = True
                Me._layers(i).IsUndrained = False
            End If
        End If
    End Sub

    Private Sub CHKvary_Clicked_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseVariationCheck.Click
        Dim i As Integer = LayerListBox.SelectedIndex + 1
        If i >= 1 Then
            If UseVariationCheck.Checked = True Then
                Me._layers(i).UseInVariation = True
            Else
                Me._layers(i).UseInVariation = False
            End If
        End If
    End Sub

    Private Sub CHK_Caquot_KeriselKP_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButteeCheckBox.Click
        ' Caquot-Kerisel requires the auto Ka/Kp option, so ticking it forces Auto on;
        ' CHK_AutoKaKP_Click keeps the reverse rule.
        If Me.ButteeCheckBox.Checked = True Then AutoCheckBox.Checked = True
        If AutoCheckBox.Checked = True AndAlso ButteeCheckBox.Checked = True Then
            Dim result As Integer = MsgBox("both auto Ka/Kp option and Caquot-Kerisel Kp option are selected. " & "HelixPile will use Caquot Kerisel Kp method " & "to calculate Ka/Kp", MsgBoxStyle.YesNoCancel, "HelixPile - Kp Option")
            Dim startindex As Integer
            Dim endindex As Integer
            ' Yes recomputes k from 0 to _layers.Count - 1, No recomputes only the selected layer
            ' at its one-based index, and Cancel leaves every layer unchanged.
            Select Case result
                Case MsgBoxResult.Yes
                    startindex = 0
                    endindex = Me._layers.Count - 1
                Case MsgBoxResult.No
                    startindex = LayerListBox.SelectedIndex + 1
                    endindex = LayerListBox.SelectedIndex + 1
                Case Else
                    Exit Sub
            End Select
            Dim k As Integer

            Dim Fr As Double
            Dim Kp As Double
            Dim KaCV As Double
            Dim KpCV As Double
            For k = startindex To endindex
                Fr = Me._layers(k).FrictionAngle
                ' Layers whose SoilType is not 1 use FrictionAngle as Fr; SoilType 1 uses FRpeak.
                ' Both branches derive the constant-volume coefficients from
                ' ConstantVolumeFrictionAngle.
                If Me._layers(k).SoilType <> 1 Then
                    EarthPressure.Rankine_Ka(Fr)
                    Kp = EarthPressure.Caquot_Kp(Fr, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, False)
                    KaCV = EarthPressure.Rankine_Ka(Me._layers(k).ConstantVolumeFrictionAngle)
                    KpCV = EarthPressure.Caquot_Kp(Me._layers(k).ConstantVolumeFrictionAngle, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, False)
                    ' Rounded to three decimals before storing, so a computed 3.2456 is saved and
                    ' shown as 3.246.
                    Me._layers(k).ActiveCoefficientCv = Math.Round(KaCV, 3)
                    Me._layers(k).PassiveCoefficientCv = Math.Round(KpCV, 3)
                    Me._layers(k).RankinePassiveCoefficient = Math.Round(Kp, 3)
                Else
                    Fr = Me._layers(k).FRpeak
                    EarthPressure.Rankine_Ka(Fr)
                    Kp = EarthPressure.Caquot_Kp(Fr, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, False)
                    KaCV = EarthPressure.Rankine_Ka(Me._layers(k).ConstantVolumeFrictionAngle)
                    KpCV = EarthPressure.Caquot_Kp(Me._layers(k).ConstantVolumeFrictionAngle, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), False, False)
                    Me._layers(k).ActiveCoefficientCv = Math.Round(KaCV, 3)
                    Me._layers(k).PassiveCoefficientCv = Math.Round(KpCV, 3)
                    Me._layers(k).RankinePassiveCoefficient = Math.Round(Kp, 3)
                End If

            Next
            ' After the loop, the text boxes show the currently selected layer whether or not the
            ' Yes branch changed others.
            k = LayerListBox.SelectedIndex + 1
            KaCvText.Text = Me._layers(k).ActiveCoefficientCv
            KaPText.Text = Me._layers(k).RankineActiveCoefficient
            KpCvText.Text = Me._layers(k).PassiveCoefficientCv
            KpPText.Text = Me._layers(k).RankinePassiveCoefficient
        End If
    End Sub

    Private Sub CHK_AutoKaKP_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutoCheckBox.Click
        ' Clearing Auto also clears Caquot-Kerisel, preserving the rule that Caquot-Kerisel is on
        ' only with Auto.
        If Me.AutoCheckBox.Checked = False Then
            Me.ButteeCheckBox.Checked = False
        End If

    End Sub

    Private Sub BTN_EST_EsandNSPT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_EST_EsandNSPT.Click
        Dim estE As Double
        Dim nSPT As Double
        Dim v As Double = CDbl(InputBox05.Text)
        Try
            nSPT = CDbl(NsptTextBox.Text)
            ' Estimates E from the NSPT box, v and the project unit system, rounded to one
            ' decimal, then writes it to the selected layer and the E box.
            estE = Math.Round(EarthPressure.Soil_EST_E_RandolphNSPT(nSPT, v, CountryLookup.Project3D.GeneralInfo.UnitSystem), 1)
            Dim index As Integer = LayerListBox.SelectedIndex + 1
            Me._layers(index).ElasticModulus = estE
            ETextBox.Text = estE
            ' Switches to the tab at index 2 and selects the E box so the user sees the new value
            ' at once.
            MainTabs.SelectTab(2)

            ETextBox.Select()
        Catch ex1 As Exception
            ' A parse failure or an exception from the estimator lands here, and the layer's
            ' ElasticModulus stays unchanged.
            MsgBox("Incorrect input value for Estimate E!", MsgBoxStyle.OkOnly, "Update E")
            ETextBox.Focus()
        End Try
    End Sub

    Private Sub BTN_EST_Eqc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_EST_Eqc.Click
        Try
            Dim estE As Double
            Dim qc As Double = CDbl(QcBox.Text)
            Dim v As Double = CDbl(InputBox05.Text)
            ' Same flow as the NSPT estimate, but E is derived from the qc box. Both inputs are
            ' parsed inside the Try, so a bad value only shows the message.
            estE = Math.Round(EarthPressure.Soil_EST_E_qC(qc, v, CountryLookup.Project3D.GeneralInfo.UnitSystem), 1)
            Dim index As Integer = LayerListBox.SelectedIndex + 1
            Me._layers(index).ElasticModulus = estE
            ETextBox.Text = estE

            MainTabs.SelectTab(2)
            ETextBox.Select()
        Catch ex1 As Exception
            MsgBox("Incorrect input value for Estimate E!", MsgBoxStyle.OkOnly, "Update E")
            ETextBox.Focus()
            Exit Sub
        End Try

    End Sub

    Private Sub LooseSand05ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LooseSand05MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        ' ToolStripItem.ToString returns the item's Text, so the menu caption must parse with CDbl
        ' in the current culture. Otherwise InvalidCastException is thrown before anything is
        ' written. The other menu handlers here follow the same rule.
        mvalue = CDbl(sender.ToString())

        MoistureBox.Text = mvalue
        ' Written to both the box and the selected one-based layer, keeping the two in step
        ' without a separate text-changed pass.
        Me._layers(index).ModulusExponent = mvalue
    End Sub

    Private Sub MediumSand045ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MediumSand045MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString)

        MoistureBox.Text = mvalue
        Me._layers(index).ModulusExponent = mvalue
    End Sub

    Private Sub DenseSand040ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DenseSand040MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString)


        MoistureBox.Text = mvalue
        Me._layers(index).ModulusExponent = mvalue
    End Sub

    Private Sub LooseSandAndGravel045ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LooseSandAndGravel045MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString())

        MoistureBox.Text = mvalue
        Me._layers(index).ModulusExponent = mvalue
    End Sub

    Private Sub MediumDenseSandAndGravel040ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MediumDenseSandAndGravel040MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString())

        MoistureBox.Text = mvalue
        Me._layers(index).ModulusExponent = mvalue
    End Sub

    Private Sub DenseSandAndGravel035ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DenseSandAndGravel035MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString())

        MoistureBox.Text = mvalue
        Me._layers(index).ModulusExponent = mvalue
    End Sub

    Private Sub NCClay10ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NcClay10MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString())

        MoistureBox.Text = mvalue
        Me._layers(index).ModulusExponent = mvalue
    End Sub

    Private Sub OCClayToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OcClayMenuItem.Click

    End Sub

    Private Sub BTN_EST_exp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_EST_exp.Click

        SoilContextMenu.Left = BTN_EST_exp.Left + BTN_EST_exp.Width
        SoilContextMenu.Top = BTN_EST_exp.Top
        ' The coordinates given to Show, relative to the form, decide where the menu opens. For
        ' example, with this button 30 wide, BTN_EST_Eqc.Left 200 and Width 40, x is 30 + 65 + 200
        ' + 40 = 335, and y is 13 below this button's bottom edge.
        SoilContextMenu.Show(Me, BTN_EST_exp.Width + 65 + BTN_EST_Eqc.Left + BTN_EST_Eqc.Width, BTN_EST_exp.Height + BTN_EST_exp.Top + 13)
    End Sub

    Private Sub SandAndGravel0ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SandAndGravel0MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString)
        InputBox15.Text = mvalue
        ' Vertical coefficient picked from the menu. InputBox15 and the layer's Coefv are updated
        ' together.
        Me._layers(index).Coefv = mvalue

    End Sub

    Private Sub Clays1ToolStripMenuItem_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Clays1MenuItem.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString)
        InputBox15.Text = mvalue
        Me._layers(index).Coefv = mvalue
    End Sub

    Private Sub BTN_EST_AlphaV_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_EST_AlphaV.Click
        Dim g As Point = Nothing

        g = MousePosition

        g.X = g.X - Me.Left
        ' Opens at an x computed from BTN_EST_Eqc, as in BTN_EST_exp_Click, and 13 below this
        ' button.
        PrimarySoilMenu.Show(Me, BTN_EST_AlphaV.Width + 65 + BTN_EST_Eqc.Left + BTN_EST_Eqc.Width, BTN_EST_AlphaV.Height + BTN_EST_AlphaV.Top + 13)
    End Sub

    Private Sub BTN_EST_AlphaH_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_EST_AlphaH.Click
        SecondarySoilMenu.Show(Me, BTN_EST_AlphaH.Width + 65 + BTN_EST_Eqc.Left + BTN_EST_Eqc.Width, BTN_EST_AlphaH.Height + BTN_EST_AlphaH.Top + 13)
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString)
        InputBox14.Text = mvalue
        ' Horizontal coefficient picked from the secondary menu. InputBox14 and the layer's Coefh
        ' are updated together.
        Me._layers(index).Coefh = mvalue

    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim index As Integer = LayerListBox.SelectedIndex + 1
        Dim mvalue As Double

        mvalue = CDbl(sender.ToString)

        InputBox14.Text = mvalue
        Me._layers(index).Coefh = mvalue
    End Sub


#End Region

End Class
