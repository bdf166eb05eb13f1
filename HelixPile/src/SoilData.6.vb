Imports System.Math
Imports GeoArea2d.Point2d
Imports System.Windows.Forms.DataVisualization.Charting


Partial Public Class SoilData
	Inherits System.Windows.Forms.Form


#Region "Events"

#Region "Validate"

	''' <summary>
	''' Besides the positive check, compares the value with an upper and a lower bound read from
	''' BinaryResources. For each bound crossed, it asks whether to replace the value with that
	''' bound.
	''' </summary>
	Private Sub TXT_m_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles MExponentTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
			' Reads the control's Value property by late binding rather than Text, so the handled
			' control must expose Value.
			Dim inputValue As Double = CDbl(a.Value)
			Dim maxValue As Double = BinaryResources.GetDouble(9)
			Dim minValue As Double = BinaryResources.GetDouble(82)
			If inputValue > maxValue Then
				' The button style and the answer that counts as acceptance both come from
				' BinaryResources integers, so this check depends on those two entries matching.
				If MsgBox(ChrW(12860) & ChrW(12858) & ChrW(12876) & ChrW(12858) & ChrW(12858) & ChrW(12858) & "" & CStr(maxValue) & "", CType(BinaryResources.GetInt(15), MsgBoxStyle), "") = BinaryResources.GetInt(17) Then
					a.Value = maxValue
				End If
			End If
			' inputValue is not refreshed after the first prompt, so the lower-bound check still
			' uses the typed number.
			If inputValue < minValue Then
				If MsgBox(ChrW(12862) & ChrW(12858) & ChrW(12858) & ChrW(12858) & ChrW(12858) & ChrW(12858) & "" & CStr(minValue) & "", CType(BinaryResources.GetInt(15), MsgBoxStyle), "") = BinaryResources.GetInt(17) Then
					a.Value = minValue
				End If
			End If
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try

	End Sub

	''' <summary>
	''' Each Validated handler in this region clears the control's error mark. It then copies the
	''' control's Value into the matching property of _layers(SelectedIndex + 1), the layer shown at
	''' that list position.
	''' </summary>
	Private Sub TXT_Cc_Validated(a As Object, b As System.EventArgs) Handles CcTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).Cc = a.Value
	End Sub
	Private Sub TXT_Cc_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles CcTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

	Private Sub TXT_Cr_Validated(a As Object, b As System.EventArgs) Handles CrTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).Cr = a.Value
	End Sub
	Private Sub TXT_Cr_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles CrTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

	Private Sub TXT_Cv_Validated(a As Object, b As System.EventArgs) Handles CvTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).Cv = a.Value
	End Sub
	Private Sub TXT_Cv_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles CvTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

	Private Sub TXT_Ch_Validated(a As Object, b As System.EventArgs) Handles ChTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).Ch = a.Value
	End Sub
	Private Sub TXT_Ch_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles ChTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

	Private Sub TXT_Pref_Validated(a As Object, b As System.EventArgs) Handles PrefTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).Pref = a.Value
	End Sub
	Private Sub TXT_Pref_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles PrefTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

	Private Sub TXT_kReese_Validated(a As Object, b As System.EventArgs) Handles KReeseTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).kReese = a.Value
	End Sub
	Private Sub TXT_Kreese_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles KReeseTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

	Private Sub TXT_e50_Validated(a As Object, b As System.EventArgs) Handles E50Box.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).e50 = a.Value
	End Sub
	''' <summary>
	''' Shared by RockQuTextBox and E50Box, so both are held to the same positive-number check
	''' before their Validated handlers store them.
	''' </summary>
	Private Sub TXT_e50_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles RockQuTextBox.Validating, E50Box.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

	Private Sub TXT_RockQu_Validated(a As Object, b As System.EventArgs) Handles RockQuTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).RockQu = a.Value
	End Sub

	''' <summary>
	''' RQD, Krm and qBearingULT have no Validating handler in this region, so their Validated
	''' handlers store whatever Value holds.
	''' </summary>
	Private Sub TXT_RQD_Validated(a As Object, b As System.EventArgs) Handles RqdTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).RQD = a.Value
	End Sub

	Private Sub TXT_Krm_Validated(a As Object, b As System.EventArgs) Handles KrmTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).Krm = a.Value
	End Sub

	Private Sub TXT_qBearingULT_Validated(a As Object, b As System.EventArgs) Handles QBearingUltTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).qBearingULT = a.Value

	End Sub

	Private Sub TXT_f_Validated(a As Object, b As System.EventArgs) Handles FTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).InterfaceFriction = a.Value
	End Sub

	Private Sub TXT_Kur_Validated(a As Object, b As System.EventArgs) Handles KurTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1

	End Sub

	Private Sub TXT_Ksnails_Validated(a As Object, b As System.EventArgs) Handles KsNailsTextBox.Validated
		InputErrors.SetError(a, "")
		Dim pr As String = a.Text
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Me._layers(Me_K).Ks_Nails = a.Value

	End Sub

	''' <summary>
	''' One positive-number check covers FTextBox, KurTextBox and KsNailsTextBox.
	''' </summary>
	Private Sub TXT_f_Validating(a As Object, b As System.ComponentModel.CancelEventArgs) Handles FTextBox.Validating, KurTextBox.Validating, KsNailsTextBox.Validating
		Try
			UnitConversions.ValidatePositiveNumber(a)
		Catch ex As Exception
			b.Cancel = True
			InputErrors.SetError(a, ex.Message)
		End Try
	End Sub

#End Region
	''' <summary>
	''' Keeps IsDrained and IsUndrained opposite each other: a checked radio means undrained,
	''' anything else means drained.
	''' </summary>
	Private Sub CHK_U_Validated(a As Object, b As System.EventArgs) Handles UndrainedRadio.Validated
		Dim Me_K = LayerListBox.SelectedIndex + 1
		If (UndrainedRadio.Checked = True) Then
			Me._layers(Me_K).IsDrained = False
			Me._layers(Me_K).IsUndrained = True
		Else
			Me._layers(Me_K).IsUndrained = False
			Me._layers(Me_K).IsDrained = True
		End If
	End Sub

#Region "RadioButtons"
	''' <summary>
	''' Takes the checked state itself rather than event arguments. When true it applies the sand
	''' layout: strength and minimum boxes disabled, constant-volume Ka/Kp controls disabled and
	''' hidden, and the coefficient panel and ContentPanel2 hidden. The pressure inputs are enabled
	''' only when ShowFootnotes is set.
	''' </summary>
	Private Sub RB_Sand_CheckedChanged(ByVal a As Boolean)
		Dim pKK = LayerListBox.SelectedIndex + 1
		' Any exception while changing controls is swallowed by the empty Catch, which can leave
		' the layout partly applied.
		Try
			' When the flag is false the controls are left exactly as they are.
			If a = True Then
				InputBox18.Enabled = False : MinShTextBox.Enabled = False : MinKTextBox.Enabled = False : CoefficientPanel.Visible = False
				KpCvText.Enabled = False : KaCvText.Enabled = False : KpCvControl.Enabled = False : KaCvControl.Enabled = False
				LabelCaption04.Visible = False : LabelCaption03.Visible = False
				KaPText.Enabled = ShowFootnotes : KpPText.Enabled = ShowFootnotes : PressureControl.Enabled = ShowFootnotes
				KaCvText.Visible = False : KpCvText.Visible = False : KpCvControl.Visible = False : KaCvControl.Visible = False
				AngleTextBox.BackColor = Color.White : FRpeakText.BackColor = Color.White
				ContentPanel2.Visible = False
			End If

		Catch

		End Try

	End Sub
	''' <summary>
	''' Applies the same layout as sand but shows ContentPanel2. It acts only when the soil-type
	''' combo index equals an integer read from BinaryResources, not on the sender's checked state.
	''' </summary>
	Private Sub RB_IGM_CheckedChanged(sender As Object, e As EventArgs)
		Dim pr As String = sender.Text
		Dim pKK = LayerListBox.SelectedIndex + 1
		Try
			If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(15) Then
				InputBox18.Enabled = False : MinShTextBox.Enabled = False : MinKTextBox.Enabled = False
				CoefficientPanel.Visible = False : KpCvText.Enabled = False : KaCvText.Enabled = False
				KpCvControl.Enabled = False : KaCvControl.Enabled = False
				LabelCaption04.Visible = False : LabelCaption03.Visible = False
				KaPText.Enabled = ShowFootnotes : KpPText.Enabled = ShowFootnotes : PressureControl.Enabled = ShowFootnotes
				KaCvText.Visible = False : KpCvText.Visible = False : KpCvControl.Visible = False : KaCvControl.Visible = False
				AngleTextBox.BackColor = Color.White : FRpeakText.BackColor = Color.White
				ContentPanel2.Visible = True
			End If
		Catch

		End Try
	End Sub
	''' <summary>
	''' Records soil type 0 on the selected layer, then refreshes the lateral p-y model data for
	''' that layer.
	''' </summary>
	Private Sub RB_Sand_Clicked(a As Boolean)
			Dim Me_K = LayerListBox.SelectedIndex + 1
			Try
				If a = True Then
					Me._layers(Me_K).SoilType = 0
				End If
			Catch
			End Try
			' This call sits outside the Try, so it runs even when the flag is false and its
			' exceptions are not swallowed.
			UpdateLateralPYpileModelData(Me._layers(Me_K))
		End Sub

	''' <summary>
	''' Silt layout. KpGroup's enabled state is set from ShowFootnotes before the Try, so that
	''' happens regardless of the flag.
	''' </summary>
	Private Sub RB_Silt_CheckedChanged(ByVal a As Boolean)
		Dim pKK = LayerListBox.SelectedIndex + 1
		KpGroup.Enabled = ShowFootnotes
		Try
			If a = True Then
				CoefficientPanel.Visible = False
				InputBox18.Enabled = False : MinShTextBox.Enabled = False : MinKTextBox.Enabled = False
				KpCvText.Enabled = False : KaCvText.Enabled = False : KaPText.Enabled = ShowFootnotes : KpPText.Enabled = ShowFootnotes : PressureControl.Enabled = ShowFootnotes
				KaCvText.Visible = False : KpCvText.Visible = False : KpCvControl.Visible = False : KaCvControl.Visible = False
				ContentPanel2.Visible = False
				' Replaces two label captions with single characters for the silt layout.
				LabelCaption02.Text = ChrW(257)
				LabelCaption01.Text = ChrW(945)
			End If
		Catch ex As Exception
		End Try
	End Sub

	Private Sub RB_Silt_Clicked(a As Boolean)
		Dim Me_K = LayerListBox.SelectedIndex + 1
		KpGroup.Enabled = ShowFootnotes
		Try
			' The silt type code comes from BinaryResources integer 3 rather than a literal.
			If a = True Then Me._layers(Me_K).SoilType = BinaryResources.GetInt(3)
		Catch ex As Exception
		End Try
		UpdateLateralPYpileModelData(Me._layers(Me_K))
	End Sub

	''' <summary>
	''' a is declared ByRef but is only read here.
	''' </summary>
	Private Sub RB_Gravel_Clicked(ByRef a As Boolean)
		Dim Me_K = LayerListBox.SelectedIndex + 1
		Try
			If a = True Then
				Me._layers(Me_K).SoilType = BinaryResources.GetInt(2)
			End If
		Catch
		End Try
		UpdateLateralPYpileModelData(Me._layers(Me_K))
	End Sub

#End Region
#End Region

End Class
