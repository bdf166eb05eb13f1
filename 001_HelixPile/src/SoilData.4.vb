Imports System.Math

Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

#Region "Events Layer"

    Private Sub Recheck_SoilKlat(ByRef layerIndex As Integer, ByVal FR As Double, ByVal FRcv As Double, ByVal FRpeak As Double)
        Dim temp = FR
        Dim tempold = _layers(layerIndex).FR
        Dim AP, PP, CP As Double
        Dim KoNC As Double

        If Not _layers(layerIndex).SoilType = 1 Then
            If AutoCheckBox.Checked And temp = _layers(layerIndex).FR = 0 Then
                _layers(layerIndex).FR = temp
                If Not ButteeCheckBox.Checked Then
                    AP = EarthPressure.Rankine_Ka(temp)
                    PP = EarthPressure.Rankine_Kp(temp)
                    CP = EarthPressure.Rankine_Ka(_layers(layerIndex).FRcv)
                    CP = EarthPressure.Rankine_Kp(_layers(layerIndex).FRcv)
                Else
                    AP = EarthPressure.Rankine_Ka(temp)
                    PP = EarthPressure.Kp_ButteeTable(0, 0, temp, False, True)
                    CP = EarthPressure.Rankine_Ka(_layers(layerIndex).FRcv)
                    CP = EarthPressure.Kp_ButteeTable(0, 0, _layers(layerIndex).FRcv, False, True)
                End If
                _layers(layerIndex).KaP = Math.Round(AP, 3)
                _layers(layerIndex).KpP = Math.Round(PP, 3)
                KoNC = 1 - Sin(_layers(layerIndex).FR * PI / 180)

                If tempold = _layers(layerIndex).FRpeak Then
                    _layers(layerIndex).FRpeak = _layers(layerIndex).FR
                End If
                If tempold = _layers(layerIndex).FRcv Then
                    _layers(layerIndex).KaCV = Math.Round(AP, 3)
                    _layers(layerIndex).KpCV = Math.Round(PP, 3)
                    _layers(layerIndex).FRpeak = _layers(layerIndex).FR
                End If
                _layers(layerIndex).KoNC = Math.Round(KoNC, 3)
            End If
            _layers(layerIndex).FR = FR
            _layers(layerIndex).FRpeak = FRpeak
            _layers(layerIndex).FRcv = FRcv
        ElseIf _layers(layerIndex).SoilType = 1 Then
            If AutoCheckBox.Checked Then
                Dim oldFRcv = _layers(layerIndex).FRcv
                Dim oldFRpeak = _layers(layerIndex).FRpeak
                Dim newKoNC = _layers(layerIndex).KoNC
                If Not temp = _layers(layerIndex).FR Then
                    _layers(layerIndex).FR = temp
                    If newKoNC = 1 - Sin(_layers(layerIndex).FR * PI / 180) Then
                        newKoNC = True
                    Else
                        newKoNC = False
                    End If
                Else
                    newKoNC = _layers(layerIndex).KoNC
                End If
                If Not oldFRcv = FRcv Then
                    If Not ButteeCheckBox.Checked Then
                        CP = EarthPressure.Rankine_Ka(FRcv)
                        AP = EarthPressure.Rankine_Kp(FRcv)
                    Else
                        CP = EarthPressure.Rankine_Ka(FRcv)
                        AP = EarthPressure.Kp_ButteeTable(0, 0, FRcv, False, True)
                    End If
                    _layers(layerIndex).KaCV = Math.Round(CP, 3)
                    _layers(layerIndex).KpCV = Math.Round(AP, 3)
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
                    _layers(layerIndex).KaP = Math.Round(CP, 3)
                    _layers(layerIndex).KpP = Math.Round(AP, 3)
                    _layers(layerIndex).FRpeak = FRpeak
                End If
                _layers(layerIndex).KoNC = Math.Round(newKoNC, 3)
            End If
            _layers(layerIndex).FR = FR
            _layers(layerIndex).FRpeak = FRpeak
            If Not FRcv = _layers(layerIndex).FRcv Then
                KoNC = 1 - Sin(FRcv * PI / 180)
            Else
                KoNC = _layers(layerIndex).KoNC
            End If
            _layers(layerIndex).KoNC = KoNC
            _layers(layerIndex).FRcv = FRcv
        End If
        _layers(layerIndex).yAngle = _layers(layerIndex).FRpeak - _layers(layerIndex).FRcv
        DefaultValueText.Text = _layers(layerIndex).FR

        If Not _layers(layerIndex).FRcv = _layers(layerIndex).FR Then
            AngleTextBox.Text = _layers(layerIndex).FRcv
        Else
            AngleTextBox.Text = MH20
        End If

        If Not _layers(layerIndex).FRpeak = _layers(layerIndex).FR Then
            FRpeakText.Text = _layers(layerIndex).FRpeak
        Else
            FRpeakText.Text = MH20
        End If

        KaCvText.Text = _layers(layerIndex).KaCV
        KaPText.Text = _layers(layerIndex).KaP
        KpCvText.Text = _layers(layerIndex).KpCV
        KpPText.Text = _layers(layerIndex).KpP
        KoNcText.Text = _layers(layerIndex).KoNC
    End Sub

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

    Private Sub TXTgt_Validated(ByVal sender As System.Object, ByVal args As System.EventArgs) Handles GtTextBox.Validated
        InputErrors.SetError(sender, System.String.Empty)
        '' calculating Layer
        Dim e = CObj(sender)
        Dim sl = e.Name
        Dim layerIndex As Integer = LayerListBox.SelectedIndex + 1
        _layers(layerIndex).gt = e.Text
        Try
            If GdTextBox.Text > _layers(layerIndex).gt Then
                _layers(layerIndex).gd = _layers(layerIndex).gt
                GdTextBox.Text = _layers(layerIndex).gd
            End If
        Catch

        End Try
        DepthTrackBar.Text = _layers(layerIndex).gt
        ''Groundwater
        Try
            WaterDepthText.Text = Math.Round((_layers(layerIndex).gt - CountryLookup.DesignSections(SelectedLoadCase).Water().g), 3)
        Catch ex As Exception

        End Try
    End Sub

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

    Private Sub TXTgd_Validated(ByVal sender As System.Object, ByVal args As System.EventArgs) Handles GdTextBox.Validated
        InputErrors.SetError(sender, System.String.Empty)
        '' calculating Layer
        Dim e = CObj(sender)
        Dim sl = e.Name
        Dim layerIndex As Integer = LayerListBox.SelectedIndex + 1
        _layers(layerIndex).gd = e.Text
        Try
            If GtTextBox.Text < _layers(layerIndex).gd Then
                _layers(layerIndex).gt = _layers(layerIndex).gd
                GtTextBox.Text = _layers(layerIndex).gd
                DepthTrackBar.Text = _layers(layerIndex).gt
                Try
                    WaterDepthText.Text = Math.Round((_layers(layerIndex).gt - CountryLookup.DesignSections(SelectedLoadCase).Water().g), 3)
                Catch ex As Exception

                End Try
            End If
        Catch

        End Try
    End Sub

#End Region

End Class
