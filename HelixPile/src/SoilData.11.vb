Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    Private Sub TRC_Nspt_Scroll(sender As Object, e As System.EventArgs) Handles NsptTrackBar.Scroll
        ' Index maps the list-box selection onto _layers through the resource offset. Every
        ' handler here uses the same mapping, so the list order and the _layers order must stay
        ' aligned.
        Dim Index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

        ' The design section's unit system is passed to each estimator below, together with the
        ' N-value.
        Dim Unit As Integer = CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.UnitSystem
        Dim RFR, RNspt, RNu, RSu, RE, RrEur, RC, Rgt As Double

        ' All current layer values are loaded first. Any property whose option box is unchecked
        ' keeps its stored value and is written back unchanged below.
        RFR = _layers(Index).FrictionAngle
        RNu = _layers(Index).PoissonRatio
        RNspt = NsptTrackBar.Value
        RFR = _layers(Index).FrictionAngle
        RC = _layers(Index).Cohesion
        RSu = _layers(Index).UndrainedShearStrength
        RE = _layers(Index).ElasticModulus
        RrEur = _layers(Index).EurRatio
        Rgt = _layers(Index).UnitWeightTotal

        ' Three independent If blocks are tested in order against the soil-type index. Inside
        ' each, a checkbox enables one estimate, and only the enabled results replace the loaded
        ' values.
        If SoilTypeComboBox.SelectedIndex = 0 Then
            If OptionCheckBox4.Checked Then RFR = EarthPressure.Soil_EST_FR_Sand_Nspt(RNspt)
            ' For this soil type undrained strength is not estimated; it is set to a fixed
            ' resource value.
            RSu = BinaryResources.GetDouble(8)
            If OptionCheckBox1.Checked Then RE = EarthPressure.Soil_EST_E_RandolphNSPT(RNspt, RNu, Unit)
            If OptionCheckBox5.Checked Then Rgt = EarthPressure.Soil_EST_GT_Nspt(RNspt, BinaryResources.GetInt(1), Unit)
            ' Assigning a TrackBar value outside its Minimum..Maximum range raises
            ' ArgumentOutOfRangeException. The Double is rounded to Integer when assigned, so the
            ' slider shows a rounded copy while RFR keeps full precision.
            FrTrackBar.Value = RFR
            SuTrackBar.Value = RSu
        End If

        If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(3) Then
            ' Friction is the sand N-value estimate scaled by a resource factor. When its box is
            ' checked, cohesion is the Su estimate scaled by another resource factor.
            If OptionCheckBox4.Checked Then RFR = EarthPressure.Soil_EST_FR_Sand_Nspt(RNspt) * BinaryResources.GetDouble(251)
            If OptionCheckBox3.Checked Then RC = EarthPressure.Soil_EST_Su_Nspt(RNspt, Unit) * BinaryResources.GetDouble(1)
            If OptionCheckBox1.Checked Then RE = EarthPressure.Soil_EST_E_RandolphNSPT(RNspt, RNu, Unit)
            If OptionCheckBox5.Checked Then Rgt = EarthPressure.Soil_EST_GT_Nspt(RNspt, BinaryResources.GetInt(0), Unit)
            FrTrackBar.Value = RFR
            ' The Su slider takes a fixed resource value here, while the cohesion slider follows
            ' RC.
            SuTrackBar.Value = BinaryResources.GetInt(1)
            CTrackBar.Value = RC
        End If

        ' In this branch only Su, E and unit weight can change; friction and cohesion keep their
        ' stored values.
        If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(0) Then
            If OptionCheckBox2.Checked Then RSu = EarthPressure.Soil_EST_Su_Nspt(RNspt, Unit)
            If OptionCheckBox1.Checked Then RE = EarthPressure.Soil_EST_E_RandolphNSPT(RNspt, RNu, Unit)
            If OptionCheckBox5.Checked Then Rgt = EarthPressure.Soil_EST_GT_Nspt(RNspt, BinaryResources.GetInt(3), Unit)
            SuTrackBar.Value = RSu
        End If

        ' Peak and constant-volume angles come from the text boxes. Text that cannot convert to
        ' Double throws, and the fallback uses the new friction angle, so Recheck_SoilKlat still
        ' receives three numbers.
        Dim RLL, RPL As Double
        Try
            RLL = FRpeakText.Text
        Catch ex As Exception
            RLL = RFR : End Try
        Try
            RPL = AngleTextBox.Text
        Catch ex As Exception
            RPL = RFR : End Try
        ' This runs before the layer is updated, with the candidate friction angle and the peak
        ' and constant-volume angles read above.
        Recheck_SoilKlat(Index, RFR, RPL, RLL)

        ' Strengths and modulus are rounded before storage, while unit weight is stored as
        ' computed. Dry unit weight is kept equal to the total, and Eu mirrors the rounded
        ' modulus.
        _layers(Index).FrictionAngle = Math.Round(RFR, BinaryResources.GetInt(0))
        _layers(Index).Cohesion = Math.Round(RC, BinaryResources.GetInt(0))
        _layers(Index).UndrainedShearStrength = Math.Round(RSu, BinaryResources.GetInt(0))
        _layers(Index).UnitWeightTotal = Rgt
        _layers(Index).UnitWeightDry = Rgt
        _layers(Index).ElasticModulus = Math.Round(RE, BinaryResources.GetInt(1))
        _layers(Index).Eu = _layers(Index).ElasticModulus


        ' The panel is redrawn from the updated layer so the text boxes match the sliders.
        TransferSoiltoPanel(Index)
    End Sub

    Public Sub Link_Trackbars(ByRef N As Double)
    End Sub

    ''' <summary>
    ''' Pushes a layer's strengths onto the sliders under the same TrackBar range rule. The depth
    ''' slider shows unit weight, scaled by a resource factor only when the index offset is 1. Other
    ''' cases from 0 to 4 copy it unchanged, and any value outside that range leaves the slider as
    ''' it was.
    ''' </summary>
    Private Sub Soil_ToTrackbars(ByRef layer As EarthPressure.SoilLayer2, ByRef index As Integer)
        SuTrackBar.Value = layer.UndrainedShearStrength
        CTrackBar.Value = layer.Cohesion
        FrTrackBar.Value = layer.FrictionAngle
        Select Case index - BinaryResources.GetInt(0)
            Case 3
                DepthTrackBar.Value = layer.UnitWeightTotal
            Case 1
                DepthTrackBar.Value = layer.UnitWeightTotal * BinaryResources.GetDouble(85)
            Case 2
                DepthTrackBar.Value = layer.UnitWeightTotal
            Case 4
                DepthTrackBar.Value = layer.UnitWeightTotal
            Case 0
                DepthTrackBar.Value = layer.UnitWeightTotal
        End Select
    End Sub

    Private Sub TRC_Gt_Scroll(sender As Object, e As System.EventArgs) Handles DepthTrackBar.Scroll
        ' Donset is the divisor that turns the slider position into unit weight. It starts at the
        ' default, so a unit-system case outside 0 to 4 still divides by it.
        Dim Donset As Double = BinaryResources.GetDouble(9)
        Dim b_Sc As Integer
        Dim Index As Integer
        Try
            b_Sc = CountryLookup.DesignSections(BinaryResources.GetInt(1)).ProjectInfo.UnitSystem
            ' Unit systems whose offset is 1 or 4 use the second resource factor; 0, 2 and 3 keep
            ' the default.
            Select Case b_Sc - BinaryResources.GetInt(0)
                Case 0
                    Donset = BinaryResources.GetDouble(9)
                Case 1
                    Donset = BinaryResources.GetDouble(85)
                Case 2
                    Donset = BinaryResources.GetDouble(9)
                Case 3
                    Donset = BinaryResources.GetDouble(9)
                Case 4
                    Donset = BinaryResources.GetDouble(85)
            End Select
            Index = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' The slider position divided by Donset, then rounded, becomes the stored total
            ' weight, and the dry weight is set equal to it. For instance, a position of 180 with
            ' a divisor of 10 stores 18.
            _layers(Index).UnitWeightTotal = Math.Round(DepthTrackBar.Value / Donset, BinaryResources.GetInt(3))
            _layers(Index).UnitWeightDry = _layers(Index).UnitWeightTotal

        Catch ex As Exception
        End Try
        ' This runs even when the Try failed and the exception was swallowed. In that case Index
        ' is 0 if the failure came before it was computed.
        TransferSoiltoPanel(Index)
    End Sub

    Private Sub TRC_Fr_Scroll(sender As Object, e As System.EventArgs) Handles FrTrackBar.Scroll
        Dim Index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        ' The slider position becomes the new friction angle. As in the N-value handler,
        ' unparsable peak and constant-volume text falls back to that angle before the
        ' cross-check.
        Dim Ds As Double = Math.Round(FrTrackBar.Value, BinaryResources.GetInt(3))
        Dim RLL, RPL As Double
        Try
            RLL = FRpeakText.Text
        Catch ex As Exception
            RLL = Ds : End Try
        Try
            RPL = AngleTextBox.Text
        Catch ex As Exception
            RPL = Ds : End Try
        Recheck_SoilKlat(Index, Ds, RPL, RLL)

        _layers(Index).FrictionAngle = Ds

        TransferSoiltoPanel(Index)
    End Sub

    Private Sub TRC_C_Scroll(sender As Object, e As System.EventArgs) Handles CTrackBar.Scroll
        Dim Index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        ' Cohesion and Su sliders store their integer positions directly, with no rounding and no
        ' Recheck_SoilKlat call.
        Dim Ds As Double = CTrackBar.Value
        _layers(Index).Cohesion = Ds

        TransferSoiltoPanel(Index)
    End Sub

    Private Sub TRC_Su_Scroll(sender As Object, e As System.EventArgs) Handles SuTrackBar.Scroll
        Dim Index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        Dim Ds As Double = SuTrackBar.Value
        _layers(Index).UndrainedShearStrength = Ds

        TransferSoiltoPanel(Index)
    End Sub

    ''' <summary>
    ''' Three menu items share this handler; each item's Tag supplies the divisor u.
    ''' </summary>
    Private Sub FRFRcvFRpeakFRcv13ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles FrFrcvMenuItem.Click, FrFrcvSecondMenuItem.Click, FrFrcvThirdMenuItem.Click
        Dim u As Double
        Dim TXT As String
        Dim Index As Integer
        Dim Fpeak, Fcv As Double
        Try
            u = sender.tag
            ' Index and TXT are set before each parse. If a conversion throws, the Catch then
            ' shows the matching formula and focuses that text box.
            Index = BinaryResources.GetInt(0) : TXT = "+@Fcv:=val(@fr,@Fcv,@Fpeak,1/(" & u & "))"
            Fcv = AngleTextBox.Text
            Index = BinaryResources.GetInt(3) : TXT = "+@Fpeak:=val(@fr,@Fcv,@Fpeak,(" & u & "))"
            Fpeak = FRpeakText.Text
            ' The design angle lies between Fcv and Fpeak: Fcv + (Fpeak - Fcv) / u. With Fcv 30,
            ' Fpeak 36 and u 3 this gives 32; a larger u moves the result toward Fcv.
            Dim FR As Double = Fcv + (Fpeak - Fcv) / u
            FR = Math.Round(FR, BinaryResources.GetInt(0))
            ' Index is reassigned to the layer position only after both parses have succeeded.
            Index = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            Recheck_SoilKlat(Index, FR, Fcv, Fpeak)
            _layers(Index).FrictionAngle = FR
            ' Only the default-value box is updated here; TransferSoiltoPanel is not called.
            DefaultValueText.Text = FR
        Catch ex As Exception
            ' The message shows the formula text for the field being parsed. The test-data toggle
            ' is then forced on so the inputs are visible before focus moves.
            MsgBox(TXT,
                   CType(BinaryResources.GetInt(1), MsgBoxStyle), "Estimation Error Value")
            If Not ShowTestDataToggle.Pressed Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0) <> 0
            If Index = BinaryResources.GetInt(0) Then AngleTextBox.Focus()
            If Index = BinaryResources.GetInt(3) Then FRpeakText.Focus()
        End Try

    End Sub

    Private Sub BTN_FRestimate_Click(sender As Object, e As System.EventArgs) Handles BTN_FRestimate.Click
        ' The menu pops up beside the button. X goes past the button's right edge; Y adds the tab
        ' and section origins plus a resource offset. Any error from Show is swallowed.
        Dim x As Integer = MainTabs.Location.X + sender.Location.X + BinaryResources.GetInt(3) + sender.Width
        Dim y As Integer = MainTabs.Location.Y + EstimateSection.Location.Y + sender.Location.Y + BinaryResources.GetInt(69)
        Try : CNTM_FRestimate.Show(Me, x, y)


        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTN_FRcv_Estimate_Click(sender As Object, e As System.EventArgs) Handles BTN_FRcv_Estimate.Click
        Dim x As Integer = MainTabs.Location.X + sender.Location.X + BinaryResources.GetInt(3) + sender.Width
        Dim y As Integer = MainTabs.Location.Y + EstimateSection.Location.Y + sender.Location.Y + BinaryResources.GetInt(69)
        ' The soil type at this resource index gets CntmContextMenu; every other type gets the Fcv
        ' menu.
        If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(0) Then
            Try : CntmContextMenu.Show(Me, x, y) : Catch ex As Exception : End Try
        Else
            Try : FrcvContextMenu.Show(Me, x, y) : Catch ex As Exception : End Try
        End If
    End Sub

    Private Sub MN_FRcv1_Click(sender As Object, e As System.EventArgs) Handles FrcvOneMenuItem.Click, FrcvTwoMenuItem.Click, FrcvThreeMenuItem.Click, FrcvFourMenuItem.Click
        Dim Value_Filled_INPUT As Double
        Dim Index As Integer
        Dim CancelArgs As System.ComponentModel.CancelEventArgs

        Try
            Index = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' The item's Tag value is written into the Fcv box, and that box's Validated handler
            ' is called directly. A menu pick therefore follows the same path as typed input, and
            ' any error is swallowed silently.
            Value_Filled_INPUT = sender.tag
            AngleTextBox.Text = Value_Filled_INPUT
            TXT_FrCV_Validated(AngleTextBox, CancelArgs)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub CNTM_FrCV_Clay1_Click(sender As Object, e As System.EventArgs) Handles FrCvClay1MenuItem.Click
        Try
            Dim EstimatedFrcv As Double
            Dim PI, Frcv As Double
            Dim Index As Integer
            Index = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' PI must convert to Double; otherwise the Catch asks the user to check the value and
            ' focuses the PI box.
            PI = PiTextBox.Text
            Frcv = _layers(Index).ConstantVolumeFrictionAngle
            ' The dialog is seeded with PI and the layer's current Fcv. Its PI and Fcv are stored
            ' only when Result is true, and the dialog is disposed either way.
            Dim EstimateForm As New ESTform_FRcv_from_PI(PI, Frcv)
            If EstimateForm.Result Then

                EstimatedFrcv = EstimateForm.FRcv
                _layers(Index).PIindex = UnitConversions.TEXT_ReturnParameterWhenDifferent(
                                       _layers(Index).PIindex, EstimateForm.PIindex, "SOIL_DATA.frm",
                                       "Estimated Value From CNTM_FRcv_Clay1_Click")
                ' The estimate is checked against the layer's current friction and peak angles
                ' before the new Fcv is stored.
                Recheck_SoilKlat(Index, _layers(Index).FrictionAngle, EstimatedFrcv, _layers(Index).FRpeak)
                _layers(Index).ConstantVolumeFrictionAngle = EstimatedFrcv
                AngleTextBox.Text = _layers(Index).ConstantVolumeFrictionAngle
                PiTextBox.Text = _layers(Index).PIindex
            End If
            EstimateForm.Dispose()
        Catch ex As Exception
            MsgBox("Check Value in Ll.",
                   CType(BinaryResources.GetInt(1), MsgBoxStyle), "Estimation Error Value")
            PiTextBox.Focus()
        End Try
    End Sub

    Private Sub FR2528NsptlamdaXSigmav05ToolStripMenuItem_Click(sender As Object, e As System.EventArgs) Handles FR2528NsptlamdaXSigmav05ToolStripMenuItem.Click
        Dim Index As Integer
        Dim Formula As String

        Try
            ' Formula and Index name the field being parsed, so the Catch can report and focus it:
            ' the N60 box first, then the vertical-stress box.
            Index = BinaryResources.GetInt(0)
            Formula = "+@fr:=fem_4_soil(@Nspt,@Sigma_v)"
            Dim Nspt As Double = N60TextBox.Text
            Index = BinaryResources.GetInt(3)
            Formula = "+@Sigma_v:=val(@fr,@Sv,@ns)"
            Dim Sigma_v As Double = KaInputText.Text

            ' Friction is estimated from the N-value and vertical stress using the project's
            ' general info, then rounded before storage.
            Dim z As Double = (EstimateFrictionFromSPT(Nspt, Sigma_v, CountryLookup.Project3D.GeneralInfo, BinaryResources.GetInt(1) <> 0))
            z = Math.Round(z, BinaryResources.GetInt(0))


            Index = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            Dim FRcv As Double = _layers(Index).ConstantVolumeFrictionAngle
            Dim FRpeak As Double = _layers(Index).FRpeak

            ' The candidate is checked against the layer's stored Fcv and Fpeak, not against the
            ' text boxes as the slider handlers do.
            Recheck_SoilKlat(Index, z, FRcv, FRpeak)

            _layers(Index).FrictionAngle = z
            DefaultValueText.Text = z

        Catch ex As Exception
            MsgBox(Formula,
                   CType(BinaryResources.GetInt(1), MsgBoxStyle), "Estimation Error Value")
            If Not ShowTestDataToggle.Pressed Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0) <> 0

            If Not ShowTestDataToggle.Pressed Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0) <> 0

            If Index = BinaryResources.GetInt(0) Then N60TextBox.Focus()
            If Index = BinaryResources.GetInt(3) Then KaInputText.Focus()
        End Try
    End Sub

    Private Sub MN_FRpeak_Bolton_Click(sender As Object, e As System.EventArgs) Handles FrPeakBoltonMenuItem.Click
        Dim Value As Double
        Dim Message As String
        Dim Field As Integer
        Dim Caption As String = "Invalid Value in FRpeak Calculation"
        Try
            ' Only soil-type index 0 proceeds; other types get a message and exit without touching
            ' the layer.
            If SoilTypeComboBox.SelectedIndex <> 0 Then
                Message = "DR value is required for soil of Granular Type to estimate Fpeak"
                MsgBox(Message, CType(BinaryResources.GetInt(1), MsgBoxStyle), "Invalid Type of Soil")
                Exit Sub
            End If
            Field = BinaryResources.GetInt(0)
            Message = vbCr + "DR-value To FRpeak Relation"
            Message += vbCr + "ln(1/DR+1)=ln(1/{1-DR)+Q*ln(1/P}"
            Value = DrTextBox.Text
            ' DR must exceed a resource threshold. Throwing here sends control to the Catch with
            ' Field still marking the DR box.
            If Value <= BinaryResources.GetDouble(8) Then Throw New Exception
            Field = BinaryResources.GetInt(3)
            Message = vbCr + "Fcv-Value To FRpeak Relation"
            Message += vbCr + "FRpeak/Fcv=(1+DR)*[(1+Fcv/100)^lamda]"
            Message += vbCr + "FRpeak=(1+DR)*[(1+Fcv/this.FR)^lamda]*Fcv"
            Dim DFR, FRcv, FRpeak, FR As Double
            Dim DR As Double
            ' The Fcv and default-angle text are converted only to check that they are numeric. A
            ' failure is reported under the Fcv message and focuses the Fcv box.
            FRcv = AngleTextBox.Text
            FR = DefaultValueText.Text
            Dim Y As Integer
            Y = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' The current gap between the peak and constant-volume angles seeds the dialog. The
            ' returned gap is added back to Fcv, so Fcv 30 with DFR 4 gives FRpeak 34.
            DFR = (_layers(Y).FRpeak - _layers(Y).ConstantVolumeFrictionAngle)
            Dim BoltonForm As New ESTform_FpeakFromDR_Bolton(Value, DFR)
            If BoltonForm.Result Then
                DFR = BoltonForm.DFR
                Value = BoltonForm.DR
                DR = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers(Y).DR, Value,
                                                      "SOIL_DATA.frm",
                                                      "DR estimated value  Then FRpeak")

                ' DR is stored here, but this method never assigns the layer's FRpeak. The peak
                ' box shows whatever the layer holds after Recheck_SoilKlat.
                _layers(Y).DR = DR

                FRpeak = DFR + _layers(Y).ConstantVolumeFrictionAngle

                Recheck_SoilKlat(Y, _layers(Y).FrictionAngle, _layers(Y).ConstantVolumeFrictionAngle, FRpeak)


                FRpeakText.Text = _layers(Y).FRpeak
                DrTextBox.Text = _layers(Y).DR
            End If
            BoltonForm.Dispose()
        Catch ex As Exception
            MsgBox(Message,
                   CType(BinaryResources.GetInt(1), MsgBoxStyle), Caption)
            ' On error the Catch switches tab, shows the test data and focuses the box named by
            ' Field.
            MainTabControl.SelectTab(BinaryResources.GetInt(1))
            If Not ShowTestDataToggle.Pressed Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0) <> 0
            If Field = BinaryResources.GetInt(0) Then DrTextBox.Focus()
            If Field = BinaryResources.GetInt(3) Then AngleTextBox.Focus()
        End Try
    End Sub

End Class
