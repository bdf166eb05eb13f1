Partial Public Class FRM_HelicalPileSupport
	Inherits System.Windows.Forms.Form

	''AXIAL
	''''''''''''''''''Validation of standard TextBoxes

	Private Sub ValidateNumber(ByVal target As Object)
		If target.Text = vbNullString Then
			''Null String
			target.Text = "0"

		ElseIf Not IsNumeric(target.Text) Then
			Throw New Exception(HelperLanguage.HelperMessage(82))
			''Non-Numeric
		End If
	End Sub

	''Xo TEXTBOX
	Private Sub TXT_X_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles XTextBox.Validated, PileXTextBox.Validated
		ValidationErrors.SetError(CType(sender, Control), "")
	End Sub

	Private Sub TXT_X_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles XTextBox.Validating
		Try
			'' TextBox Must not be empty and must be numeric
			ValidateNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text
			Dim zValue As Double = ZTextBox.Text

			''''' CHECK IF Xo IS INSIDE ACCEPTED VALUES
			If XTextBox.Enabled = True Then
				If (value < ShaftLength) Or (value > ShaftDiameter) Then
					'' Canceled if Out of range
					Throw New Exception(HelperLanguage.HelperMessage(139) + Math.Round(ShaftLength, 3).ToString + HelperLanguage.HelperMessage(174) + Math.Round(ShaftDiameter, 3).ToString)
				End If
			End If
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub

	''Zo TEXTBOX
	Private Sub TXT_Z_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ZTextBox.Validated, PileZTextBox.Validated
		ValidationErrors.SetError(CType(sender, Control), "")
	End Sub

	Private Sub TXT_Z_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ZTextBox.Validating
		Try
			'' TextBox Must not be empty and must be numeric
			ValidateNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text

			''''' CHECK IF Zo IS INSIDE ACCEPTED VALUES
			If ZTextBox.Enabled = True Then
				If (value < ThicknessValue) Or (value > PitchValue) Then
					'' Canceled if Out of range
					Throw New Exception(HelperLanguage.HelperMessage(140) + Math.Round(ThicknessValue, 3).ToString + HelperLanguage.HelperMessage(174) + Math.Round(PitchValue, 3).ToString)
				End If
			End If
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub

	Private Sub TXT_X3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PileXTextBox.Validating
		Try
			'' TextBox Must not be empty and must be numeric
			ValidateNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text
			Dim zValue As Double = PileZTextBox.Text

			''''' CHECK IF Xo IS INSIDE ACCEPTED VALUES
			If PileXTextBox.Enabled = True Then
				If (value < ShaftLength) Or (value > ShaftDiameter) Then
					'' Canceled if Out of range
					Throw New Exception(HelperLanguage.HelperMessage(141) + Math.Round(ShaftLength, 3).ToString + HelperLanguage.HelperMessage(175) + Math.Round(ShaftDiameter, 3).ToString)
				End If
			End If
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub
	Private Sub TXT_Z3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PileZTextBox.Validating
		Try
			'' TextBox Must not be empty and must be numeric
			ValidateNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text
			''''' CHECK IF Zo IS INSIDE ACCEPTED VALUES
			If PileZTextBox.Enabled = True Then
				If (value < ThicknessValue) Or (value > PitchValue) Then
					'' Canceled if Out of range
					Throw New Exception(HelperLanguage.HelperMessage(142) + Math.Round(ThicknessValue, 3).ToString + HelperLanguage.HelperMessage(174) + Math.Round(PitchValue, 3).ToString)
				End If
			End If
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub

	''Slotheadlenght
	Private Sub TXT_S_Validated(ByVal sender As Object, ByVal e As System.EventArgs)
		ValidationErrors.SetError(CType(sender, Control), "")
	End Sub

	Private Sub TXT_S_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
		Try
			'' TextBox Must not be empty and must be numeric
			ValidatePositiveNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text
			Select Case CountryLookup.DesignSections(RowCount).ProjectInfo.UnitSystem
				Case 0
					''MKS
					If value < 60 Then
						Dim result As MsgBoxResult = MsgBox(HelperLanguage.HelperMessage(143) + HelperLanguage.HelperMessage(176), MsgBoxStyle.Exclamation)
						If result = MsgBoxResult.Cancel Then
							sender.Text = 16
						End If
					End If

				Case Else
					''IMPERIAL
					If (value < 60 / 0.7286) Then
						Dim result As MsgBoxResult = MsgBox(HelperLanguage.HelperMessage(84) + HelperLanguage.HelperMessage(146), MsgBoxStyle.Exclamation)
						If result = MsgBoxResult.Cancel Then
							sender.Text = 83
						End If
					End If
			End Select
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub
	Private Sub TXT_Lfree_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExternalLengthTextBox.Validated, FreeLengthTextBox.Validated
		ValidationErrors.SetError(CType(sender, Control), "")
	End Sub
	Private Sub TXT_Lfree_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FreeLengthTextBox.Validating
		Try
			'' TextBox Must not be empty and must be numeric
			ValidatePositiveNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text
			''''' CHECK IF Lfree and Lexternal go under 60MM
			Dim message As String
			Dim title As String = UnitConversions.AppTitle + HelperLanguage.HelperMessage(46)
			If UnitConversions.StageCount = 0 Then
				title = UnitConversions.AppTitle + HelperLanguage.HelperMessage(45)
			End If
			''MKS
			Select Case CountryLookup.DesignSections(RowCount).ProjectInfo.UnitSystem
				Case 0
					''MKS
					If value < 60 Then
						message = HelperLanguage.HelperMessage(150)
						message += HelperLanguage.HelperMessage(28)
						If UnitConversions.StageCount = 0 Then
							message = HelperLanguage.HelperMessage(148)
							message += HelperLanguage.HelperMessage(26)
						End If
						Dim metricResult As MsgBoxResult = MsgBox(message, MsgBoxStyle.Exclamation, title)
						If metricResult = MsgBoxResult.Cancel Then
							sender.Text = 16
							value = 60
						End If
					End If
				Case Else
					''IMPERIAL
					If value < 60 Then
						message = HelperLanguage.HelperMessage(85)
						message += HelperLanguage.HelperMessage(132)
						If UnitConversions.StageCount = 0 Then
							message = HelperLanguage.HelperMessage(102)
							message += HelperLanguage.HelperMessage(60)
						End If

						Dim imperialResult As MsgBoxResult = MsgBox(message, MsgBoxStyle.Exclamation, title)
						If imperialResult = MsgBoxResult.Cancel Then
							sender.Text = 83
							value = 60 / 0.7286
						End If
					End If
			End Select
			If value < 16 Then
				sender.Text = 16
			End If
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub

	''That values may be corrected automatically to a minimum
	Private Sub TXT_Lexternal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ExternalLengthTextBox.Validating
		Try
			'' TextBox Must not be empty and must be numeric
			ValidatePositiveNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text

			''''' CHECK IF LExternal goes under 60MM
			Dim message As String
			Dim title As String = UnitConversions.AppTitle + HelperLanguage.HelperMessage(62)
			If UnitConversions.StageCount = 0 Then
				title = UnitConversions.AppTitle + HelperLanguage.HelperMessage(128)
			End If

			''MKS
			Select Case CountryLookup.DesignSections(RowCount).ProjectInfo.UnitSystem
				Case 0
					''MKS
					If value < 60 Then
						message = HelperLanguage.HelperMessage(147)
						message += HelperLanguage.HelperMessage(43)
						If UnitConversions.StageCount = 0 Then
							message = HelperLanguage.HelperMessage(152)
							message += HelperLanguage.HelperMessage(31)
						End If
						Dim result As MsgBoxResult
						result = MsgBox(message, MsgBoxStyle.Exclamation, title)
						If result = MsgBoxResult.Cancel Then
							sender.Text = 16
							value = 60
						End If
					End If
				Case Else
					''IMPERIAL
					If value < 60 Then
						message = HelperLanguage.HelperMessage(86)
						message += HelperLanguage.HelperMessage(164)
						If UnitConversions.StageCount = 0 Then
							message = HelperLanguage.HelperMessage(110)
							message += HelperLanguage.HelperMessage(51)
						End If
						Dim result As MsgBoxResult
						result = MsgBox(message, MsgBoxStyle.Exclamation, title)
						If result = MsgBoxResult.Cancel Then
							sender.Text = 83
							value = 60 / 0.7286
						End If
					End If
			End Select
			If value < 16 Then
				sender.Text = 16
			End If
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub
	Private Sub TXT_Lfix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FixedLengthTextBox.Validated
		ValidationErrors.SetError(CType(sender, Control), "")
	End Sub
	Private Sub TXT_Lfix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FixedLengthTextBox.Validating
		Try
			'' TextBox Must not be empty and must be numeric
			ValidatePositiveNumber(sender)

			'' Take Value of TextBox into account
			Dim value As Double = sender.Text

			''Minimum Lfix
			Dim message As String
			Dim title As String = UnitConversions.AppTitle + HelperLanguage.HelperMessage(69)
			If UnitConversions.StageCount = 0 Then
				title = UnitConversions.AppTitle + HelperLanguage.HelperMessage(71)
			End If

			Dim minLfix As Double = Math.Round(ModMain.HelicalAnchors(Math.Max(AnchorComboBox.SelectedIndex, 1)).Return_MinFixedLength, 3)

			If value < minLfix Then
				message = HelperLanguage.HelperMessage(81) + (minLfix).ToString + HelperLanguage.HelperMessage(29) + MOD_3D_Project.GeneralInfo.pan + HelperLanguage.HelperMessage(25)

				If UnitConversions.StageCount = 0 Then
					message = HelperLanguage.HelperMessage(119) + (minLfix).ToString + HelperLanguage.HelperMessage(29) + MOD_3D_Project.GeneralInfo.pan + HelperLanguage.HelperMessage(25)
				End If
				MsgBox(message, MsgBoxStyle.Exclamation)
				FixedLengthTextBox.Text = minLfix.ToString()
			End If
		Catch ex As Exception
			''Retain Focus
			e.Cancel = True
			''Error Handling
			ValidationErrors.SetError(CType(sender, Control), ex.Message)
		End Try
	End Sub

End Class
