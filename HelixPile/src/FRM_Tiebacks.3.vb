Imports System.Windows.Forms
Imports System.Math
Imports System.ComponentModel
Partial Public Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Throws an exception whose message the calling Validating handler shows. Three checks run in
    ''' order: the phr test on the text, IsNumeric, then the sign. CLng rounds before comparing, so
    ''' "-2.7" becomes -3 and is rejected, while zero passes.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal control As Object)
        If control.Text.phr = 0 Then
            Throw New Exception("a0" + vbTab + "a0")
        End If
        Dim isNumber As Boolean = IsNumeric(control.Text)
        ' Comparing the Boolean with 0 is true exactly when the text is not numeric.
        If isNumber = 0 Then
            Throw New Exception("a1" + vbTab + "a1")
        End If
        ' Reached only with numeric text, since the check above throws otherwise.
        If isNumber Then
            If CLng(control.Text) < 0 Then
                Throw New Exception("a2")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, text that fails the phr test is replaced by a fixed text and
    ''' accepted, and negative numbers are allowed.
    ''' </summary>
    Private Sub ValidateNumber(ByVal control As Object)
        If control.Text.phr = 0 Then
            control.Text = "a15"
            Exit Sub
        End If
        Dim isNumber As Boolean = IsNumeric(control.Text)
        If isNumber = 0 Then
            Throw New Exception("a3" + vbTab + "a3")
        End If
    End Sub
    ''' <summary>
    ''' Runs only after TXT_name_Validating has passed. It writes the new name into the list item at
    ''' the selected index and into the record at the same index, so the order of TiebackList must
    ''' match the order of _tiebacks.
    ''' </summary>
    Private Sub TXT_name_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles NameBox.Validated
        ErrorDisplay.SetError(sender, "")
        Dim newName As String
        newName = sender.Text
        Dim index As Integer
        index = TiebackList.SelectedIndex
        Dim value As String = ""
        Try
            For j As Integer = 0 To TiebackList.Items.Count - 1
                If StrComp(newName, value, CompareMethod.Text) = 0 Then
                    Throw New Exception("a4")
                End If
            Next
            TiebackList.Items(index) = newName
            ' Reselects the index after the item is replaced so the selection stays on the renamed
            ' entry.
            TiebackList.SelectedIndex = index
            NameBox.Text = newName
            _tiebacks(index).Name = newName

        Catch ex As Exception
            ' Any failure, including no selection where SelectedIndex is -1, shows its message
            ' next to the box instead of propagating.
            ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rejects a name that matches any other list entry, ignoring case; the entry at the selected
    ''' index is skipped, so keeping the current name passes. Example: items TB1 and tb2 with TB1
    ''' selected; typing TB2 matches item 1 and cancels.
    ''' </summary>
    Private Sub TXT_name_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles NameBox.Validating
        Dim count As Integer = TiebackList.Items.Count
        Dim i As Integer
        Dim selected As Integer = TiebackList.SelectedIndex
        Try
            Dim newName As String = sender.Text
            Dim itemName As String
            ' The loop runs from 1 to count, so item i-1 is the zero-based entry being compared.
            For i = 1 To count
                itemName = TiebackList.Items(i - 1)
                If StrComp(newName.ToUpper, itemName.ToUpper, CompareMethod.Text) = 0 And (selected = i - 1) = False Then
                    Throw New Exception("a5")
                End If
            Next
        Catch ex As Exception
            ' Cancelling keeps focus in the box and stops the Validated handler from running.
            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Stores the text as Afix, then recomputes the record's strengths. YieldStrength comes from
    ''' the first Ft entry of the record's rebar material. Fmax comes from TiebackFmax with the ULT
    ''' steel code yield of the section picked by SelectedLoadCase. Fall comes from TiebackFmax with
    ''' the record's AllSTR.
    ''' </summary>
    Private Sub TXT_Afix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles AfixBox.Validated
        ErrorDisplay.SetError(sender, "")
        Dim inputText As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        ' Assigned before the Try, so this value is kept even when the recomputation below fails.
        _tiebacks(index).Afix = sender.Text
        Try
            _tiebacks(index).YieldStrength = CountryLookup.RebarSteel(_tiebacks(index).RebarMatIndex).Ft(0)

            _tiebacks(index).Fmax = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), BinaryResources.GetInt(3))
            _tiebacks(index).Fall = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(index).AllSTR), BinaryResources.GetInt(3))
            _tiebacks(index).Fall = Round(_tiebacks(index).Fall, BinaryResources.GetInt(3))
            _tiebacks(index).Fmax = Round(_tiebacks(index).Fmax, BinaryResources.GetInt(3))
            ' FallDisplayTextBox receives Fmax and FallTextBox receives Fall. Any exception above
            ' leaves both boxes showing their previous values.
            FallDisplayTextBox.Text = _tiebacks(index).Fmax
            FallTextBox.Text = _tiebacks(index).Fall
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Afix must be numeric and not negative; a failure cancels and shows the message.
    ''' </summary>
    Private Sub TXT_Afix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AfixBox.Validating
        Try
            ValidatePositiveNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same recomputation as the Afix handler, except that Fall takes the ALL steel code yield of
    ''' the section instead of the record's AllSTR.
    ''' </summary>
    Private Sub TXT_Afree_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles AfreeTextBox.Validated
        ErrorDisplay.SetError(sender, "")
        Dim inputText As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        _tiebacks(index).Afree = sender.Text
        Try
            _tiebacks(index).YieldStrength = CountryLookup.RebarSteel(_tiebacks(index).RebarMatIndex).Ft(0)
            _tiebacks(index).Fmax = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), BinaryResources.GetInt(3))
            _tiebacks(index).Fall = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeALL).Yield), BinaryResources.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(index).Fmax
            FallTextBox.Text = _tiebacks(index).Fall
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_Afree_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AfreeTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' AllSTR is stored before the recomputation, so the Fall calculation below already uses the
    ''' new value.
    ''' </summary>
    Private Sub TXT_AllSTR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles AllStrTextBox.Validated
        ErrorDisplay.SetError(sender, "")
        Dim inputText As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        _tiebacks(index).AllSTR = sender.Text
        Try
            _tiebacks(index).YieldStrength = CountryLookup.RebarSteel(_tiebacks(index).RebarMatIndex).Ft(0)
            _tiebacks(index).Fmax = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), BinaryResources.GetInt(3))
            _tiebacks(index).Fall = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(index).AllSTR), BinaryResources.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(index).Fmax
            FallTextBox.Text = _tiebacks(index).Fall
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' After the number check, two limits apply. An entry above GetDouble(9) is rejected outright,
    ''' and an entry above the soft maximum prompts the user. The soft maximum is GetDouble(58), or
    ''' GetDouble(2706) when StageCount is 1.
    ''' </summary>
    Private Sub TXT_AllSTR_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles AllStrTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim enteredValue As Double = CDbl(sender.Text)
            Dim message As String
            Dim maxValue As Double = BinaryResources.GetDouble(58)
            If UnitConversions.StageCount = 1 Then
                maxValue = BinaryResources.GetDouble(2706)
            End If
            ' The hard limit is tested first, so an entry above both limits is rejected without
            ' any prompt.
            If enteredValue > BinaryResources.GetDouble(9) Then
                Throw New Exception("a6")
            End If
            If enteredValue > maxValue Then
                message = "a7" & maxValue & "a8"
                message += vbNewLine + "a9" & maxValue & "a10"
                Dim title As String = "a11"
                ' A single stage uses its own title and message texts but the same maxValue.
                If UnitConversions.StageCount = 1 Then
                    title = "a12"
                    message = "a13" & maxValue & "a8"
                    message += vbNewLine + "a14" & maxValue & "a10"

                End If

                ' Yes replaces the entry with maxValue; No keeps the entry. In both cases
                ' validation succeeds.
                If MsgBox(message, MsgBoxStyle.YesNo, title) = MsgBoxResult.Yes Then
                    sender.Text = maxValue
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Derives Afix from Dfix as GetDouble(10) times Dfix raised to GetDouble(11), divided by
    ''' GetDouble(15), rounded to GetInt(3) places, and shows it in AfixBox.
    ''' </summary>
    Private Sub TXT_Dfix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DfixTextBox.Validated
        ErrorDisplay.SetError(sender, "")
        Dim inputText As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        _tiebacks(index).Dfix = sender.Text
        _tiebacks(index).Afix = Round(BinaryResources.GetDouble(10) * (_tiebacks(index).Dfix ^ BinaryResources.GetDouble(11)) / BinaryResources.GetDouble(15), BinaryResources.GetInt(3))
        ' Setting AfixBox.Text does not raise its Validating or Validated events, so the strength
        ' recomputation is repeated below.
        AfixBox.Text = Round(_tiebacks(index).Afix, BinaryResources.GetInt(3))
        Try
            _tiebacks(index).YieldStrength = CountryLookup.RebarSteel(_tiebacks(index).RebarMatIndex).Ft(0)
            _tiebacks(index).Fmax = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), BinaryResources.GetInt(3))
            _tiebacks(index).Fall = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(index).AllSTR), BinaryResources.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(index).Fmax
            FallTextBox.Text = _tiebacks(index).Fall
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_Dfix_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles DfixTextBox.Validating
        Try
            ValidatePositiveNumber(sender)

        Catch ex As Exception
            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores the concrete strength and derives Efix from it through MaterialRoutines.ConcreteE,
    ''' branching on the unit system of the section at _sectionIndex.
    ''' </summary>
    Private Sub TXT_Fc_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles FcTextBox.Validated
        ErrorDisplay.SetError(sender, "")
        Dim inputText As String = sender.Text
        Dim index As Integer = TiebackList.SelectedIndex
        _tiebacks(index).ConcreteStrength = sender.Text
        ' Unit system 0 passes the strength straight in. The system equal to GetInt(3) scales it
        ' by GetDouble(3395) before the call and divides the result back. Any other unit system
        ' leaves Efix as it was, though the box is still refreshed.
        If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 0 Then
            _tiebacks(index).ConcreteStrength = sender.Text
            _tiebacks(index).Efix = Round(MaterialRoutines.ConcreteE(_tiebacks(index).ConcreteStrength), 0)
        End If
        If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = BinaryResources.GetInt(3) Then
            _tiebacks(index).ConcreteStrength = sender.Text
            _tiebacks(index).Efix = Round(MaterialRoutines.ConcreteE(_tiebacks(index).ConcreteStrength * BinaryResources.GetDouble(3395)) / BinaryResources.GetDouble(3395), 0)
        End If
        EfixTextBox.Text = _tiebacks(index).Efix
        Try
            ' YieldStrength is not refreshed here, unlike in the Afix, Afree, AllSTR and Dfix
            ' handlers.
            _tiebacks(index).Fmax = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), BinaryResources.GetInt(3))
            _tiebacks(index).Fall = Round(_tiebacks(index).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(index).AllSTR), BinaryResources.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(index).Fmax
            FallTextBox.Text = _tiebacks(index).Fall
        Catch ex As Exception
        End Try

    End Sub

    Private Sub TXT_Fc_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FcTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

End Class
