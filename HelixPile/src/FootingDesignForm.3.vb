Partial Friend Class FootingDesignForm
    Inherits System.Windows.Forms.Form

    '______________________Focus Validating Validated Events____________________________________________
    Private Sub ValidatePositiveNumber(ByVal box As Object)
        ' Throws on an empty string, on text that IsNumeric rejects, and on a value below zero
        ' after CLng rounding, so "-0.4" rounds to 0 and passes. The box is taken as Object, so
        ' Text is read late-bound. A numeric string too large for a Long makes CLng throw an
        ' overflow exception, and the caller shows that message instead.
        If box.Text = vbNullString Then Throw New Exception("this field cannot be empty")
        Dim isNum = IsNumeric(box.Text)
        If Not isNum Then Throw New Exception("Enter a valid element")
        If isNum AndAlso CLng(box.Text) < 0 Then Throw New Exception("Only positive numbers are accepted")
    End Sub
    ''' <summary>
    ''' Unlike ValidatePositiveNumber, an empty box is silently filled with "0.0" and accepted, and
    ''' negative numbers pass. Only non-numeric text throws.
    ''' </summary>
    Private Sub ValidateNumber(ByVal box As Object)
        If box.Text = vbNullString Then box.Text = "0.0" : Exit Sub
        If Not IsNumeric(box.Text) Then Throw New Exception("Enter a valid element")
    End Sub

    ''' <summary>
    ''' Validated fires only when Validating did not cancel, so clearing the provider's message here
    ''' removes any error left by an earlier failed attempt.
    ''' </summary>
    Private Sub TXT_X_Validated(sender As Object, e As System.EventArgs) Handles XTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub

    ''' <summary>
    ''' Each Validating handler follows the same pattern: any exception from the checks or the
    ''' Double conversion sets e.Cancel, which keeps focus in the box. The exception message is then
    ''' shown through InputErrorProvider until a later Validated clears it.
    ''' </summary>
    Private Sub TXT_X_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles XTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim MyValue As Double = CDbl(sender.Text)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Y_Validated(sender As Object, e As System.EventArgs) Handles YTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub

    Private Sub TXT_Y_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles YTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim MyValue As Double = CDbl(sender.Text)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Z_Validated(sender As Object, e As System.EventArgs) Handles ZTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub

    Private Sub TXT_Z_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ZTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim MyValue As Double = CDbl(sender.Text)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr1_Validated(sender As Object, e As System.EventArgs) Handles MinStagesTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' The text is rounded to an Integer with CInt and written back normalised, so "3.6" becomes
    ''' "4". The lower bound is 0 and the upper bound is the larger of the max-stage box and
    ''' nStages. Example: max box 5 and nStages 8 give iMax 8, so 9 is rejected and 7 accepted. A
    ''' non-integer max box makes CInt throw, which cancels this box instead.
    ''' </summary>
    Private Sub TXT_Pr1_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MinStagesTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim myTEXT As Integer = CInt(sender.Text)
            sender.Text = myTEXT
            Dim iMax As Integer = CInt(MaxStagesTextBox.Text)
            iMax = Math.Max(iMax, nStages)
            Dim iMin As Integer = 0
            If myTEXT < iMin Or myTEXT > iMax Then
                Throw New Exception("excavation begins at " & iMin &
                                ". the maximum permitted value is " & iMax)
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Pr2_Validated(sender As Object, e As System.EventArgs) Handles MaxStagesTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' The upper bound is nStages and the lower bound is the min-stage box clamped at zero.
    ''' Example: min box 3 and nStages 8 reject 2 and 9 and accept 3 through 8. The two stage boxes
    ''' therefore check each other, and the min box must already hold an integer.
    ''' </summary>
    Private Sub TXT_Pr2_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles MaxStagesTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim myTEXT As Integer = CInt(sender.Text)
            sender.Text = myTEXT
            Dim iMax As Integer = nStages
            Dim iMin As Integer = CInt(MinStagesTextBox.Text)
            iMin = Math.Max(0, iMin)
            If myTEXT < iMin Or myTEXT > iMax Then
                Throw New Exception("infill excavation begins at " & iMin &
                                ". the maximum permitted value is " & iMax)
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_P_Validated(sender As Object, e As System.EventArgs) Handles PTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' The load value may be negative. An empty box becomes 0.0 through ValidateNumber.
    ''' </summary>
    Private Sub TXT_P_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles PTextBox.Validating
        Try
            ValidateNumber(sender)
            Dim myTEXT As Double = CDbl(sender.Text)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' One handler pair serves all four Bx boxes, so they share the rule of a non-empty,
    ''' non-negative number.
    ''' </summary>
    Private Sub TXT_Bx_Validated(sender As Object, e As System.EventArgs) Handles BxTextBox1.Validated, BxTextBox2.Validated, BxValueTextBox.Validated, BxTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub
    Private Sub TXT_Bx_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles BxValueTextBox.Validating, BxTextBox.Validating, BxTextBox1.Validating, BxTextBox2.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim myTEXT As Double = CDbl(sender.Text)
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_Dx_Validated(sender As Object, e As System.EventArgs) Handles DxMaxTextBox.Validated, DxMinTextBox.Validated, DxTextBox.Validated
        InputErrorProvider.SetError(sender, "") : Dim u = CStr(sender.Text)
    End Sub
    ''' <summary>
    ''' The three Dx boxes share these bounds. Besides the non-negative check, the value must lie
    ''' within a unit-dependent range.
    ''' </summary>
    Private Sub TXT_Dx_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DxMaxTextBox.Validating, DxMinTextBox.Validating, DxTextBox.Validating

        Try
            ValidatePositiveNumber(sender)
            Dim myTEXT As Double = CDbl(sender.Text)

            Dim MinD, maxD As Double
            Dim myUnits As String
            ' The bounds and the unit label depend on the current design section's UnitSystem.
            ' Value 1 selects one pair of resource doubles labelled "M", and any other value
            ' selects a second pair labelled "FT".
            If CountryLookup.DesignSections(SectionIndex).ProjectInfo.UnitSystem = 1 Then MinD = BinaryResources.GetDouble(16) : maxD = BinaryResources.GetDouble(9) : myUnits = "M" Else MinD = BinaryResources.GetDouble(69) : myUnits = "FT" : maxD = BinaryResources.GetDouble(1)
            Dim myString As String
            ' Below the minimum the user may accept replacement of the text with MinD. Declining
            ' throws the prompt text, so the box is cancelled and shows it as the error.
            If myTEXT < MinD Then
                myString = "strip wall tickness cannot be less than " & MinD & " " & myUnits
                myString &= vbNewLine & "Do you want to adjust automatically to " & MinD & " " & myUnits & " ?"
                If MsgBox(myString, vbYesNo, "Critical warning") = MsgBoxResult.Yes Then
                    sender.Text = MinD
                Else : Throw New Exception(myString) : End If
            End If
            ' The comparison still uses the value read before any adjustment to MinD. Answering
            ' Yes here overwrites the text with maxD.
            If myTEXT > maxD Then
                myString = "strip wall tickness cannot be greater than " & maxD & " " & myUnits
                myString &= vbNewLine & "Do you want to adjust automatically to " & maxD & " " & myUnits & " ?"
                If MsgBox(myString, MsgBoxStyle.YesNo, "Critical warning") = MsgBoxResult.Yes Then
                    sender.Text = maxD
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_nMin_Validated(sender As Object, e As System.EventArgs) Handles NMinTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' The value is rounded with CInt and written back, and anything under 2 is rejected. Example:
    ''' "1.4" becomes "1" and fails, while "2.4" becomes "2" and passes.
    ''' </summary>
    Private Sub TXT_nMin_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles NMinTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim myTEXT As Integer = CInt(sender.Text)
            sender.Text = myTEXT
            Dim iMin As Integer = 2
            If myTEXT < iMin Then
                Throw New Exception("It is recommended to have at least " & iMin)
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_THETA_Validated(sender As Object, e As System.EventArgs) Handles ThetaTextBox.Validated
        InputErrorProvider.SetError(sender, "")
    End Sub
    ''' <summary>
    ''' The arc angle is rounded to an integer, written back, and must lie between two bounds read
    ''' from BinaryResources.
    ''' </summary>
    Private Sub TXT_THETA_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles ThetaTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim myTEXT As Integer = CInt(sender.Text)
            sender.Text = myTEXT
            Dim iMin As Integer = BinaryResources.GetInt(3151)
            If myTEXT < iMin Or myTEXT > BinaryResources.GetInt(362) Then
                Throw New Exception("Wrong arc angle")
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrorProvider.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Unit strings come from CountryLookup.GeneralInfo(): length for the dimension labels, stress
    ''' for three labels, temperature for three others, and the angle unit for the embedment column.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal unitIndex As Integer)
        Dim str = CountryLookup.GeneralInfo().LengthUnit
        Dim stp = CountryLookup.GeneralInfo().StressUnit
        HeightLabel.Text = str
        ModulusLabel.Text = str
        DepthLabel.Text = str
        BxLabel.Text = str
        PanLabelDy.Text = str
        PanLabelFr.Text = str
        DxLabel.Text = str
        PanLabelEz.Text = str
        BxLabel4.Text = str
        BxLabel3.Text = str
        PanLabelCs.Text = str
        PanLabelCo.Text = str
        PanLabelKa.Text = str
        FourthValueLabel.Text = str
        PanLabelKr.Text = str
        SecondaryUnitLabelDk.Text = stp
        PLabel3.Text = stp
        SecondaryUnitLabelDo.Text = stp
        RUnitLabelDl.Text = CountryLookup.GeneralInfo().TemperatureUnit
        RUnitLabelDh.Text = CountryLookup.GeneralInfo().TemperatureUnit
        RUnitLabelDe.Text = CountryLookup.GeneralInfo().TemperatureUnit
        ' The header uses +=, so every call appends another " (unit)" suffix to the existing
        ' header text.
        EmbedmentColumn.HeaderText += " (" & CountryLookup.GeneralInfo().AngleUnit & ")"
    End Sub

End Class
