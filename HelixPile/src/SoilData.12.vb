Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    Private Sub MN_FRpeak_Ralnelor_Click(sender As Object, e As EventArgs) Handles FrPeakRalnelorMenuItem.Click
        Dim dr As Double
        Dim BNM As String
        Dim MessN As Integer
        Dim WindowTItle As String = "RALNELOR (1970)"
        Try
            ' An Integer converts to Boolean with nonzero as True. Any soil type other than index
            ' 0 therefore gets the message and returns.
            If SoilTypeComboBox.SelectedIndex Then
                BNM = "Friction REDUCTION GRAPH exist only for SAND soil type!!!"
                MsgBox(BNM, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, WindowTItle)
                Return
            Else
                MessN = 0
            End If
            ' BNM is set before parsing so the Catch can report it. DR must be numeric and greater
            ' than 8.
            BNM = "Missing or wrong input data in Design Friction Angle [DEGREE] TEXTBOX!!!"
            BNM &= vbCrLf & "The value must be greater than 8. Moreover it has to be numerical!!!"
            dr = DrTextBox.Text
            If dr <= 8 Then Throw New Exception
            Dim Indx2 As Integer
            ' Fe is parsed only so that non-numeric default text fails into the Catch.
            Dim Fe As Double = CType(DefaultValueText.Text, Double)
            Indx2 = LayerListBox.SelectedIndex + 0 'getting the corresponding index of SoilLayerList

            Dim FRpeak As Double = _layers.Item(Indx2).FRpeak
            ' The dialog is seeded with DR and the stored peak angle. When Result is true, its
            ' FRpeak goes to Recheck_SoilKlat and its DR is stored, and the peak box then shows
            ' the layer's value.
            Dim NewForm As New ESTform_FrPeakRalnelor(dr, FRpeak)
            If NewForm.Result Then
                FRpeak = NewForm.FRpeak : dr = NewForm.DR
                Recheck_SoilKlat(Indx2, _layers.Item(Indx2).FrictionAngle, _layers.Item(Indx2).ConstantVolumeFrictionAngle, FRpeak)
                _layers.Item(Indx2).DR = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers.Item(Indx2).DR, dr, "SoilData", "CBI FORM")
                FRpeakText.Text = _layers.Item(Indx2).FRpeak
                DrTextBox.Text = _layers.Item(Indx2).DR
            End If
            NewForm.Dispose()
        Catch ex As Exception
            MsgBox(BNM, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, WindowTItle)
            MainTabControl.SelectTab(1)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If MessN = 0 Then DrTextBox.Focus()
        End Try
    End Sub

    Private Sub BTN_FRpeak_Estimate_Click(sender As Object, e As EventArgs) Handles FRpeakEstimateButton.Click
        ' The position uses the button's parent container and a fixed Y offset of 69, unlike the
        ' friction handlers, which use the button itself.
        Dim PX As Integer = Me.MainTabs.Location.X + sender.Parent.Location.X + 3 + sender.Location.X
        Dim PY As Integer = Me.MainTabs.Location.Y + Me.EstimateSection.Location.Y + sender.Parent.Location.Y + 69
        ' A nonzero soil index opens FrPeakContextMenu; index 0 opens the clay menu.
        If SoilTypeComboBox.SelectedIndex Then
            Try : FrPeakContextMenu.Show(Me, PX, PY) : Catch ex As Exception : End Try
        Else
            Try : FrPeakClayContextMenu.Show(Me, PX, PY) : Catch ex As Exception : End Try
        End If
    End Sub

    Private Sub MN_FRpeak_EstClay_Click(sender As Object, e As EventArgs) Handles FrPeakEstClayMenuItem.Click
        Dim de As System.ComponentModel.CancelEventArgs
        Dim frr As Double
        Try
            ' Degrees are converted to radians, then atan(tan(Fcv) / 1.162222) is converted back
            ' to degrees and rounded. For Fcv 30: tan gives 0.5774, dividing gives 0.4968, and the
            ' result is about 26.4 degrees, stored as 26. The value is then validated through the
            ' same handler as typed input, and any error is swallowed silently.
            frr = CType(AngleTextBox.Text, Double) * Math.PI / 180
            frr = Math.Atan(Math.Tan(frr) / 1.162222) * 180 / Math.PI
            frr = Math.Round(frr, 0) : Dim Index As Integer = LayerListBox.SelectedIndex + 0 'getting the corresponding index of SoilLayerList
            FRpeakText.Text = frr : Me.TXT_FRpeak_Validated(FRpeakText, de)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_Su_Estimate_Click(sender As Object, e As EventArgs) Handles SuEstimateButton.Click
        Dim PX As Integer = Me.MainTabs.Location.X + sender.Parent.Location.X + 3 + sender.Location.X
        Dim PY As Integer = Me.MainTabs.Location.Y + Me.EstimateSection.Location.Y + sender.Parent.Location.Y + 69
        ' Only soil index 0 gets the menu. Other types get a message whose caption and text depend
        ' on whether StageCount is zero.
        If SoilTypeComboBox.SelectedIndex = 0 Then
            Try : SuEstContextMenu.Show(Me, PX, PY) : Catch ex As Exception : End Try
        Else
            Dim MesS As String
            Dim BNM As String
            If UnitConversions.StageCount = 0 Then
                BNM = UnitConversions.AppTitle & " = "
                MesS = vbCrLf & vbCrLf & "The estimated equations work with Sand Soil Type"
            Else
                BNM = vbCrLf & "The estimated equations work with Clay Soil Type"
                MesS = "The estimated equations work with Clay Soil Type"
            End If

            MsgBox(MesS, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, BNM)
        End If
    End Sub

    Private Sub MN_Su_Est_Cone15_Click(sender As Object, e As EventArgs) Handles SuEstCone15MenuItem.Click
        Dim qc, Su As Double
        ' MessN marks the field being parsed so the Catch can focus it: 0 is the qc box, 3 is the
        ' depth box.
        Dim MessN As Integer = 0
        Dim BNM, BNM1, BNM2 As String
        Dim WindowTItle As String = "Estimate Su form Cone - Resistance (Voulgaris and Coutts 2009)"
        Try
            BNM1 = "Missing or wrong input data in QC TEXTBOX (average CPT resistance)"
            BNM2 = vbCrLf & "FROM..." & vbCrLf & BNM1 & vbCrLf
            BNM = BNM2 & vbCrLf & "The value must be greater than 8. Moreover it has to be numerical!!!"
            ' qc is read from SvTotTextBox and must be numeric and greater than 8.
            qc = SvTotTextBox.Text
            If qc <= 8 Then Throw New Exception
            MessN = 3 : BNM = BNM2
            BNM1 = "Missing or wrong input data in N TEXTBOX (average CPT friction angle)"
            BNM2 = vbCrLf & "FROM..." & vbCrLf & BNM1 & vbCrLf
            BNM = BNM2 & vbCrLf & "The value must be greater than 8. Moreover it has to be numerical!!!"
            ' The cone factor is fixed at 96 and atmospheric pressure at 101.325. The Su estimate,
            ' rounded to two decimals, is scaled by AtmPr / GeneralInfo().w, so the factor is 1
            ' when w equals 101.325.
            Dim Nvalue As Double = 96
            Dim AtmPr As Double = 101.325
            Dim Dp As Double = CType(QcBox.Text, Double)
            Su = Math.Round(EarthPressure.Soil_EST_Su_qCNK(qc, Nvalue, Dp), 2) * (AtmPr / CountryLookup.GeneralInfo().w)
            ' Estimates below 8, including negative ones, are stored as 8.
            Su = Math.Max(8, Su)

            Dim Index2 As Integer
            QnkBox.Text = 26
            Index2 = LayerListBox.SelectedIndex + 0 'getting the corresponding index of SoilLayerList
            _layers.Item(Index2).UndrainedShearStrength = Su
            ' The stored cone factor is always the fixed 96, and the box is refreshed from the
            ' layer after the earlier text is overwritten.
            _layers.Item(Index2).qNK = 96
            InputBox18.Text = _layers.Item(Index2).UndrainedShearStrength
            QnkBox.Text = _layers.Item(Index2).qNK
        Catch ex As Exception
            MsgBox(BNM, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, WindowTItle)
            MainTabControl.SelectTab(1)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If MessN = 0 Then SvTotTextBox.Focus()
            If MessN = 3 Then QcBox.Focus()
        End Try
    End Sub

    Private Sub MN_Su_Est_ConeVar_Click(sender As Object, e As EventArgs) Handles SuEstConeVarMenuItem.Click
        Dim qc, su_est, PI_est, Sv_tot, Nk As Double
        Dim MessN As Integer = 0
        Dim BNM, BNM1, BNM2 As String
        Dim WindowTItle As String = "Estimate Su form Cone - Resistance (Karlsrud and Hernandez Martinez 2013)"
        Try
            BNM1 = "Missing or wrong input data in QC TEXTBOX (average CPT resistance)"
            BNM2 = vbCrLf & "FROM..." & vbCrLf & BNM1 & vbCrLf
            BNM = BNM2 & vbCrLf & "The value must be greater than 8. Moreover it has to be numerical!!!"
            ' Inputs are validated in the order qc, depth, PI, Nk. MessN and BNM are updated
            ' before each step so the Catch names the first failing field; MessN 15 has no focus
            ' branch.
            qc = SvTotTextBox.Text
            If qc <= 8 Then Throw New Exception
            MessN = 3 : BNM1 = "Missing or wrong input data in Dp TEXTBOX (Depth of Middle layer)"
            BNM2 = vbCrLf & "FROM..." & vbCrLf & BNM1 & vbCrLf
            BNM = BNM2 & vbCrLf & "The value must be greater than 8. Moreover it has to be numerical!!!"
            Dim Dp As Double = CType(QcBox.Text, Double)
            If Dp <= 8 Then Throw New Exception

            MessN = 2 : BNM1 = "Missing or wrong input data in PI TEXTBOX (average Plasticity Index)"
            BNM2 = vbCrLf & "FROM..." & vbCrLf & BNM1 & vbCrLf
            BNM = BNM2 & vbCrLf & "The value must be > 0.00 & < 100.00"
            PI_est = PiTextBox.Text
            If PI_est <= 8 Then Throw New Exception

            MessN = 15 : BNM1 = "Missing or wrong input data in Net Cone Resistance TEXTBOX"
            BNM2 = vbCrLf & "FROM..." & vbCrLf & BNM1 & vbCrLf
            BNM = BNM2 & vbCrLf & "The value must be greater than 8. Moreover it has to be numerical!!!"
            Nk = CType(QnkBox.Text, Double)
            ' Su text is parsed before the Nk check, so a non-numeric Su value is reported under
            ' the Nk message.
            Dim Su_in_kPa As Double = CType(InputBox18.Text, Double)
            If Nk <= 8 Then Throw New Exception
            ' Su is multiplied by w before it goes to the dialog, and the returned Su is divided
            ' by w. This keeps stored values in the layer's units. The result is floored at 8
            ' before the division.
            Su_in_kPa = Su_in_kPa * CountryLookup.GeneralInfo().w
            Dim NewSuNkPI As New ESTform_SuNkPI(PI_est, Nk, Su_in_kPa, qc, Dp)
            If NewSuNkPI.Result Then
                Dim Indx2 As Integer = LayerListBox.SelectedIndex + 0 'getting the corresponding index of SoilLayerList

                _layers.Item(Indx2).UndrainedShearStrength = Math.Max(NewSuNkPI.UndrainedShearStrength, 8) / CountryLookup.GeneralInfo().w
                ' Nk, PI and vertical stress pass through TEXT_ReturnParameterWhenDifferent with
                ' their labels, while qc is stored directly. All five text boxes are then reloaded
                ' from the layer.
                _layers.Item(Indx2).qNK = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers.Item(Indx2).qNK, NewSuNkPI.ConeFactorNk, "SoilData", "Form: Nk / (Su / AtmP)")
                _layers.Item(Indx2).PIindex = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers.Item(Indx2).PIindex, NewSuNkPI.PIindex, "BoreholeLayer", "Estimate Plasticity Index from Su / AtmP")
                _layers.Item(Indx2).SVtot = UnitConversions.TEXT_ReturnParameterWhenDifferent(_layers.Item(Indx2).SVtot, NewSuNkPI.VerticalStress, "SoilLayer", CountryLookup.Project3D.GeneralInfo.UnitName)
                _layers.Item(Indx2).qC = NewSuNkPI.ConeResistance
                InputBox18.Text = _layers.Item(Indx2).UndrainedShearStrength
                QnkBox.Text = _layers.Item(Indx2).qNK
                SvTotTextBox.Text = _layers.Item(Indx2).SVtot
                PiTextBox.Text = _layers.Item(Indx2).PIindex
                QcBox.Text = _layers.Item(Indx2).qC
            End If
            NewSuNkPI.Dispose()
        Catch ex As Exception
            MsgBox(BNM, MsgBoxStyle.Information + MsgBoxStyle.OkOnly, WindowTItle)
            MainTabControl.SelectTab(1)
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = True
            If MessN = 0 Then SvTotTextBox.Focus()
            If MessN = 3 Then QcBox.Focus()
            If MessN = 2 Then PiTextBox.Focus()
        End Try
    End Sub

End Class
