Imports System.Math

Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

#Region "Events Layer"

    ''' <summary>
    ''' Recalculates a layer's earth pressure coefficients and Ko after the friction, peak (FRpeak)
    ''' or constant-volume (FRcv) angle changes, then writes every value back to the text boxes.
    ''' Callers pass the new angles while the layer still holds the old ones, because the old values
    ''' decide what is recomputed.
    ''' </summary>
    Private Sub Recheck_SoilKlat(ByRef layerIndex As Integer, ByVal FR As Double, ByVal FRcv As Double, ByVal FRpeak As Double)
        Dim temp = FR
        Dim tempold = _layers(layerIndex).FrictionAngle
        Dim AP, PP, CP As Double
        Dim KoNC As Double

        ' For SoilType other than 1, and only with AutoCheckBox checked, coefficients come from
        ' Rankine_Ka and Rankine_Kp. When ButteeCheckBox is checked, the passive value comes from
        ' Kp_ButteeTable instead.
        If Not _layers(layerIndex).SoilType = 1 Then
            If AutoCheckBox.Checked And temp = _layers(layerIndex).FrictionAngle = 0 Then
                _layers(layerIndex).FrictionAngle = temp
                If Not ButteeCheckBox.Checked Then
                    AP = EarthPressure.Rankine_Ka(temp)
                    PP = EarthPressure.Rankine_Kp(temp)
                    CP = EarthPressure.Rankine_Ka(_layers(layerIndex).ConstantVolumeFrictionAngle)
                    CP = EarthPressure.Rankine_Kp(_layers(layerIndex).ConstantVolumeFrictionAngle)
                Else
                    AP = EarthPressure.Rankine_Ka(temp)
                    PP = EarthPressure.Kp_ButteeTable(0, 0, temp, False, True)
                    CP = EarthPressure.Rankine_Ka(_layers(layerIndex).ConstantVolumeFrictionAngle)
                    CP = EarthPressure.Kp_ButteeTable(0, 0, _layers(layerIndex).ConstantVolumeFrictionAngle, False, True)
                End If
                ' Coefficients are stored rounded to three decimal places.
                _layers(layerIndex).RankineActiveCoefficient = Math.Round(AP, 3)
                _layers(layerIndex).RankinePassiveCoefficient = Math.Round(PP, 3)
                ' Ko for normal consolidation is 1 - sin(phi), with phi converted from degrees to
                ' radians. For example, phi 30 gives 1 - 0.5 = 0.5.
                KoNC = 1 - Sin(_layers(layerIndex).FrictionAngle * PI / 180)

                ' If the old friction angle equalled the stored peak angle, the peak follows the
                ' new angle. If it equalled the constant-volume angle, the constant-volume
                ' coefficients take the newly computed values.
                If tempold = _layers(layerIndex).FRpeak Then
                    _layers(layerIndex).FRpeak = _layers(layerIndex).FrictionAngle
                End If
                If tempold = _layers(layerIndex).ConstantVolumeFrictionAngle Then
                    _layers(layerIndex).ActiveCoefficientCv = Math.Round(AP, 3)
                    _layers(layerIndex).PassiveCoefficientCv = Math.Round(PP, 3)
                    _layers(layerIndex).FRpeak = _layers(layerIndex).FrictionAngle
                End If
                _layers(layerIndex).KoNormallyConsolidated = Math.Round(KoNC, 3)
            End If
            ' These three angles are written whether or not the automatic block ran, so the layer
            ' ends with exactly the angles passed in, whatever FRpeak was set to above.
            _layers(layerIndex).FrictionAngle = FR
            _layers(layerIndex).FRpeak = FRpeak
            _layers(layerIndex).ConstantVolumeFrictionAngle = FRcv
        ElseIf _layers(layerIndex).SoilType = 1 Then
            If AutoCheckBox.Checked Then
                Dim oldFRcv = _layers(layerIndex).ConstantVolumeFrictionAngle
                Dim oldFRpeak = _layers(layerIndex).FRpeak
                Dim newKoNC = _layers(layerIndex).KoNormallyConsolidated
                If Not temp = _layers(layerIndex).FrictionAngle Then
                    _layers(layerIndex).FrictionAngle = temp
                    If newKoNC = 1 - Sin(_layers(layerIndex).FrictionAngle * PI / 180) Then
                        newKoNC = True
                    Else
                        newKoNC = False
                    End If
                Else
                    newKoNC = _layers(layerIndex).KoNormallyConsolidated
                End If
                If Not oldFRcv = FRcv Then
                    If Not ButteeCheckBox.Checked Then
                        CP = EarthPressure.Rankine_Ka(FRcv)
                        AP = EarthPressure.Rankine_Kp(FRcv)
                    Else
                        CP = EarthPressure.Rankine_Ka(FRcv)
                        AP = EarthPressure.Kp_ButteeTable(0, 0, FRcv, False, True)
                    End If
                    _layers(layerIndex).ActiveCoefficientCv = Math.Round(CP, 3)
                    _layers(layerIndex).PassiveCoefficientCv = Math.Round(AP, 3)
                    _layers(layerIndex).FRpeak = FRcv
                End If
                If Not oldFRpeak = FRpeak Then
                    If Not ButteeCheckBox.Checked Then
                        CP = EarthPressure.Rankine_Ka(FRpeak)
                        AP = EarthPressure.Rankine_Kp(FRpeak)
                    Else
                        CP = EarthPressure.Rankine_Ka(FRpeak)
                        AP = EarthPressure.Kp_ButteeTable(0, 0, FRpeak, False, True)
                    End If
                    _layers(layerIndex).RankineActiveCoefficient = Math.Round(CP, 3)
                    _layers(layerIndex).RankinePassiveCoefficient = Math.Round(AP, 3)
                    _layers(layerIndex).FRpeak = FRpeak
                End If
                _layers(layerIndex).KoNormallyConsolidated = Math.Round(newKoNC, 3)
            End If
            _layers(layerIndex).FrictionAngle = FR
            _layers(layerIndex).FRpeak = FRpeak
            ' This comparison runs before ConstantVolumeFrictionAngle is overwritten two lines
            ' below. With a new FRcv of 30, Ko becomes 0.5; otherwise the stored Ko is kept.
            If Not FRcv = _layers(layerIndex).ConstantVolumeFrictionAngle Then
                KoNC = 1 - Sin(FRcv * PI / 180)
            Else
                KoNC = _layers(layerIndex).KoNormallyConsolidated
            End If
            _layers(layerIndex).KoNormallyConsolidated = KoNC
            _layers(layerIndex).ConstantVolumeFrictionAngle = FRcv
        End If
        ' yAngle is the gap between the peak and constant-volume angles, for example 36 - 30 = 6.
        _layers(layerIndex).yAngle = _layers(layerIndex).FRpeak - _layers(layerIndex).ConstantVolumeFrictionAngle
        ' DefaultValueText holds the friction angle that the angle Validated handlers read back as
        ' FR.
        DefaultValueText.Text = _layers(layerIndex).FrictionAngle

        ' An angle equal to the friction angle is shown as MH20 rather than a number. The
        ' Validating handlers accept MH20, and when a Validated handler cannot convert a box it
        ' uses FR instead.
        If Not _layers(layerIndex).ConstantVolumeFrictionAngle = _layers(layerIndex).FrictionAngle Then
            AngleTextBox.Text = _layers(layerIndex).ConstantVolumeFrictionAngle
        Else
            AngleTextBox.Text = MH20
        End If

        If Not _layers(layerIndex).FRpeak = _layers(layerIndex).FrictionAngle Then
            FRpeakText.Text = _layers(layerIndex).FRpeak
        Else
            FRpeakText.Text = MH20
        End If

        KaCvText.Text = _layers(layerIndex).ActiveCoefficientCv
        KaPText.Text = _layers(layerIndex).RankineActiveCoefficient
        KpCvText.Text = _layers(layerIndex).PassiveCoefficientCv
        KpPText.Text = _layers(layerIndex).RankinePassiveCoefficient
        KoNcText.Text = _layers(layerIndex).KoNormallyConsolidated
    End Sub

    ''' <summary>
    ''' Collects the three angles from the boxes and recalculates the selected layer. If
    ''' DefaultValueText does not convert, FR stays 0. The peak and constant-volume angles fall back
    ''' to FR when their boxes do not convert.
    ''' </summary>
    Private Sub TXT_FrCV_Validated(ByVal sender As System.Object, ByVal args As System.EventArgs) Handles AngleTextBox.Validated
        InputErrors.SetError(sender, System.String.Empty)
        '' calculating Layer
        Dim e = CObj(sender)
        Dim sl = e.Name
        Dim layerIndex As Integer = LayerListBox.SelectedIndex + 1
        Dim FRpeak As Double
        Dim FRcv As Double
        Dim FR As Double
        Try
            FR = (DefaultValueText.Text)
        Catch ex As Exception

        End Try
        Try
            FRpeak = (FRpeakText.Text)
        Catch ex As Exception
            FRpeak = FR
        End Try

        Try
            FRcv = (AngleTextBox.Text)
        Catch ex As Exception
            FRcv = FR
        End Try

        Recheck_SoilKlat(layerIndex, FR, FRcv, FRpeak)
    End Sub

    ''' <summary>
    ''' MH10 and MH20 are both normalised to MH20 and skip the numeric check. Any other entry must
    ''' be a number of 0 or more.
    ''' </summary>
    Private Sub TXT_FRcv_Validating(ByVal sender As System.Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles AngleTextBox.Validating
        Try
            '' Checking validation
            Dim e = CObj(sender)
            Dim strCellLabel As String = e.Text

            If strCellLabel = MH10 Or strCellLabel = MH20 Then
                e.Text = MH20
            Else
                UnitConversions.ValidateNumber(e)
                Dim fr As Double = DefaultValueText.Text
                If e.Text < 0 Then
                    Throw New System.Exception("The value should be equal 0 or higher.")
                End If
            End If
        Catch ex As Exception
            args.Cancel = True
            InputErrors.SetError(CObj(sender), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Identical to the constant-volume handler, so a change in either box triggers the same full
    ''' recalculation.
    ''' </summary>
    Private Sub TXT_FRpeak_Validated(ByVal sender As System.Object, ByVal args As System.EventArgs) Handles FRpeakText.Validated
        InputErrors.SetError(sender, System.String.Empty)
        '' calculating Layer
        Dim e = CObj(sender)
        Dim sl = e.Name
        Dim layerIndex As Integer = LayerListBox.SelectedIndex + 1
        Dim FRpeak As Double
        Dim FRcv As Double
        Dim FR As Double
        Try
            FR = (DefaultValueText.Text)
        Catch ex As Exception

        End Try
        Try
            FRpeak = (FRpeakText.Text)
        Catch ex As Exception
            FRpeak = FR
        End Try
        Try
            FRcv = (AngleTextBox.Text)
        Catch ex As Exception
            FRcv = FR
        End Try

        Recheck_SoilKlat(layerIndex, FR, FRcv, FRpeak)
    End Sub

    Private Sub TXT_FRpeak_Validating(ByVal sender As System.Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles FRpeakText.Validating
        Try
            '' Checking validation
            Dim e = CObj(sender)
            Dim strCellLabel As String = e.Text

            If strCellLabel = MH10 Or strCellLabel = MH20 Then
                e.Text = MH20
            Else
                UnitConversions.ValidateNumber(e)
                Dim fr As Double = DefaultValueText.Text
                If e.Text < 0 Then
                    Throw New System.Exception("The value should be equal 0 or higher.")
                End If
            End If
        Catch ex As Exception
            args.Cancel = True
            InputErrors.SetError(CObj(sender), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the total unit weight, then keeps the dry weight at or below it: if the dry box holds
    ''' more, the dry weight is lowered to the total and the box is updated. A dry box that does not
    ''' convert is ignored by the empty catch.
    ''' </summary>
    Private Sub TXTgt_Validated(ByVal sender As System.Object, ByVal args As System.EventArgs) Handles GtTextBox.Validated
        InputErrors.SetError(sender, System.String.Empty)
        '' calculating Layer
        Dim e = CObj(sender)
        Dim sl = e.Name
        Dim layerIndex As Integer = LayerListBox.SelectedIndex + 1
        _layers(layerIndex).UnitWeightTotal = e.Text
        Try
            If GdTextBox.Text > _layers(layerIndex).UnitWeightTotal Then
                _layers(layerIndex).UnitWeightDry = _layers(layerIndex).UnitWeightTotal
                GdTextBox.Text = _layers(layerIndex).UnitWeightDry
            End If
        Catch

        End Try
        DepthTrackBar.Text = _layers(layerIndex).UnitWeightTotal
        ''Groundwater
        Try
            ' Shows the total unit weight minus the water Height of
            ' DesignSections(SelectedLoadCase), rounded to three places, for example 19.5 - 2.25 =
            ' 17.25. If that lookup fails, the box keeps its previous text.
            WaterDepthText.Text = Math.Round((_layers(layerIndex).UnitWeightTotal - CountryLookup.DesignSections(SelectedLoadCase).Water().Height), 3)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Caps the total unit weight. The limit is 22000, or 1604 when soil type index 5 is selected.
    ''' For unit system 2 or higher the base is 1048 for index 5 and 113 otherwise, scaled by the
    ''' Gravity of MaterialTable(1) over that of MaterialTable(system - 1) and rounded to one
    ''' decimal.
    ''' </summary>
    Private Sub TXTgt_Validating(ByVal sender As System.Object, ByVal args As System.ComponentModel.CancelEventArgs) Handles GtTextBox.Validating
        Try
            '' Checking validation
            Dim e = CObj(sender)
            UnitConversions.ValidatePositiveNumber(e)
            Dim soilLy As Double = e.Text                                   'Soil Layer
            Dim naturalSoilLy As Double = 22000         'N/m3
            If SoilTypeComboBox.SelectedIndex = 5 Then
                naturalSoilLy = 1604
                If MOD_3D_Project.GeneralInfo().UnitSystem >= 2 Then
                    naturalSoilLy = 1048
                    naturalSoilLy = Math.Round((naturalSoilLy * MaterialTable(1).Gravity) / MaterialTable(MOD_3D_Project.GeneralInfo().UnitSystem - 1).Gravity, 1)
                End If
            Else
                If MOD_3D_Project.GeneralInfo().UnitSystem >= 2 Then
                    naturalSoilLy = 113
                    naturalSoilLy = Math.Round((naturalSoilLy * MaterialTable(1).Gravity) / MaterialTable(MOD_3D_Project.GeneralInfo().UnitSystem - 1).Gravity, 1)
                End If
            End If
            If soilLy > naturalSoilLy Then
                Dim str As String = Netgiatritronglonhon & " (" & CStr(naturalSoilLy) & " " & MOD_3D_Project.GeneralInfo().e & ")"
                Dim message_box_title As String = "Warning"
                If UnitConversions.StageCount = 1 Then
                    str = Netgiatritrenphamvidam & " (" & CStr(naturalSoilLy) & " " & MOD_3D_Project.GeneralInfo().e & ")"
                    message_box_title = AppTitle & " - Warning"
                End If
                ' Style 4 shows Yes and No buttons. Yes replaces the entry with the limit; No
                ' keeps the entry, and validation passes.
                Dim answer = MsgBox(str, 4, message_box_title)
                If answer = vbYes Then
                    e.Text = naturalSoilLy
                End If
            End If

        Catch ex As Exception
            args.Cancel = True
            InputErrors.SetError(CObj(sender), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the total weight handler. If the total box is below the new dry weight, the total is
    ''' raised to match, and only in that case are the depth and water boxes refreshed.
    ''' </summary>
    Private Sub TXTgd_Validated(ByVal sender As System.Object, ByVal args As System.EventArgs) Handles GdTextBox.Validated
        InputErrors.SetError(sender, System.String.Empty)
        '' calculating Layer
        Dim e = CObj(sender)
        Dim sl = e.Name
        Dim layerIndex As Integer = LayerListBox.SelectedIndex + 1
        _layers(layerIndex).UnitWeightDry = e.Text
        Try
            If GtTextBox.Text < _layers(layerIndex).UnitWeightDry Then
                _layers(layerIndex).UnitWeightTotal = _layers(layerIndex).UnitWeightDry
                GtTextBox.Text = _layers(layerIndex).UnitWeightDry
                DepthTrackBar.Text = _layers(layerIndex).UnitWeightTotal
                Try
                    WaterDepthText.Text = Math.Round((_layers(layerIndex).UnitWeightTotal - CountryLookup.DesignSections(SelectedLoadCase).Water().Height), 3)
                Catch ex As Exception

                End Try
            End If
        Catch

        End Try
    End Sub

#End Region

End Class
