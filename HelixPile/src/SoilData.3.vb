Option Explicit On
Imports System.ComponentModel

Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs after Validating has accepted the name. The error is cleared first, so an earlier
    ''' message disappears when this pass succeeds. A thrown message puts an error back on the box
    ''' and skips all the updates below.
    ''' </summary>
    Private Sub TXTname_Validated(sender As Object, e As System.EventArgs) Handles NameTextBox.Validated
        Dim strName As String
        Dim strOldName As String
        Dim j As Integer
        Dim LS As Integer
        InputErrors.SetError(sender, "")
        strName = sender.Text
        LS = LayerListBox.SelectedIndex
        Try
            For j = 0 To LayerListBox.Items.Count - 1
                If StrComp(strName, strOldName, CompareMethod.Text) = 0 Then
                    Throw New Exception(TextDecoder.Decode("", 63706))
                End If
            Next
            ' The list entry, the text box and _layers(LS + 1).Name are updated together so they
            ' carry the same name. The selection is set back to LS after the item is replaced.
            LayerListBox.Items(LS) = strName
            LayerListBox.SelectedIndex = LS
            NameTextBox.Text = strName
            _layers(LS + 1).Name = strName
        Catch ex As Exception
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rejects a name equal, ignoring case, to any other list entry. The entry at the current
    ''' selection is skipped, so keeping a layer's own name passes. Example: with CLAY and SAND
    ''' listed and CLAY selected, typing sand matches index 1 and cancels. Cancelling keeps focus in
    ''' the box, and Validated does not run.
    ''' </summary>
    Private Sub TXTname_Validating(sender As Object, e As CancelEventArgs) Handles NameTextBox.Validating
        Dim iname, strName As String
        Dim i As Integer
        Dim li As Integer
        Dim LS As Integer
        li = LayerListBox.Items.Count
        LS = LayerListBox.SelectedIndex
        Try
            strName = sender.Text
            For i = 1 To li
                iname = CStr(LayerListBox.Items(i - 1))
                If StrComp(strName.ToUpper, iname.ToUpper, CompareMethod.Text) = 0 And LS <> i - 1 Then
                    Throw New Exception(TextDecoder.Decode("", 59603))
                End If
            Next
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' sender.Text is the text before the pressed key is added. Enter and line feed are swallowed,
    ''' and any such characters already in the text are removed. The box is rewritten in upper case
    ''' only on these keys and on character code 24.
    ''' </summary>
    Private Sub TTXname_keypressed(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles NameTextBox.KeyPress
        Dim strin As String
        strin = sender.Text
        strin = strin.ToUpper
        If e.KeyChar.ToString = vbCr Then
            strin = strin.Replace(vbCr, "")
            sender.text = strin
            e.Handled = True
        ElseIf e.KeyChar.ToString = vbLf Then
            strin = strin.Replace(vbLf, "")
            sender.text = strin
            e.Handled = True
        ElseIf e.KeyChar.ToString <> vbBack AndAlso AscW(e.KeyChar) = 24 Then
            sender.text = strin
        End If
    End Sub
    ''' <summary>
    ''' An empty description is stored on the layer as a decoded default text. This handler updates
    ''' only the layer, not the box.
    ''' </summary>
    Private Sub TXTdescribe_Validated(sender As Object, e As System.EventArgs) Handles DescribeTextBox.Validated
        Dim LS As Integer
        Dim strName As String
        InputErrors.SetError(sender, "")
        strName = sender.Text
        LS = LayerListBox.SelectedIndex
        Try
            If strName = "" Then
                strName = TextDecoder.Decode("", 60252)
            End If
            _layers(LS + 1).Description = strName
        Catch ex As Exception
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Fills an empty box with a decoded default text instead of cancelling, so an empty
    ''' description does not hold focus.
    ''' </summary>
    Private Sub TXTdescribe_Validating(sender As Object, e As CancelEventArgs) Handles DescribeTextBox.Validating
        Dim strin As String
        Dim li As Integer
        Dim LS As Integer
        li = LayerListBox.Items.Count
        LS = LayerListBox.SelectedIndex
        Try
            strin = sender.Text
            If strin = "" Then
                sender.text = TextDecoder.Decode("", 58754)
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Enter is swallowed, and existing carriage returns become CRLF before the upper-cased text is
    ''' written back. A single key character can never equal the two-character vbCrLf, so the second
    ''' branch depends only on the code-24 test.
    ''' </summary>
    Private Sub TTXdescribe_keypressed(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DescribeTextBox.KeyPress
        Dim strin As String
        strin = sender.Text
        strin = strin.ToUpper
        If e.KeyChar.ToString = vbCr Then
            strin = strin.Replace(vbCr, vbCrLf)
            sender.text = strin
            e.Handled = True
        ElseIf e.KeyChar.ToString <> vbCrLf AndAlso AscW(e.KeyChar) = 24 Then
            sender.text = strin
        End If
    End Sub
    ''' <summary>
    ''' Cohesion is stored before the try, so the layer keeps it even when the track bar rejects it.
    ''' Setting TrackBar.Value outside its Minimum to Maximum range throws, and that error is
    ''' ignored.
    ''' </summary>
    Private Sub TXTc_Validated(sender As Object, e As System.EventArgs) Handles CTextBox.Validated
        Dim str As String
        Dim il As Integer
        InputErrors.SetError(sender, "")
        str = sender.Text
        il = LayerListBox.SelectedIndex + 1
        _layers(il).Cohesion = sender.Text
        Try
            CTrackBar.Value = CInt(_layers(il).Cohesion)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Values below 0.01 are rejected, with the message chosen by whether StageCount is 1. An upper
    ''' limit is checked only when the first soil type is selected.
    ''' </summary>
    Private Sub TXTc_Validating(sender As Object, e As CancelEventArgs) Handles CTextBox.Validating
        Dim d1, mydValue As Double
        Try
            UnitConversions.ValidateNumber(sender)
            d1 = sender.Text
            If d1 < 0.01 Then
                If UnitConversions.StageCount <> 1 Then
                    Throw New Exception(TextDecoder.Decode("", 57999))
                Else
                    Throw New Exception(TextDecoder.Decode("", 59396))
                End If
            End If
            ' The default limit is 88. For unit system 2 or higher it becomes 60, scaled by the
            ' cohesion coefficient of MaterialTable(1) over that of MaterialTable(system - 1) and
            ' rounded to one decimal. For example, a ratio of 0.5 gives 30.0.
            mydValue = 88.0R
            If SoilTypeComboBox.SelectedIndex = 0 Then

                If CountryLookup.GeneralInfo().UnitSystem >= 2 Then
                    mydValue = 60
                    mydValue = mydValue * UnitConversions.MaterialTable(1).CohesionCoefficient / UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1).CohesionCoefficient
                    mydValue = Math.Round(mydValue, 1)
                End If
                If d1 > mydValue Then
                    Dim promptText As String = TextDecoder.Decode("", 57751)
                    promptText = String.Concat(promptText,
                                              TextDecoder.Decode("", 59701), CStr(mydValue), TextDecoder.Decode("", 63458), CountryLookup.GeneralInfo().f, TextDecoder.Decode("", 57741))
                    Dim strCPation As String = TextDecoder.Decode("", 60080)
                    If UnitConversions.StageCount = 1 Then
                        promptText = TextDecoder.Decode("", 58523)
                        promptText = String.Concat(promptText,
                                       TextDecoder.Decode("", 59319), CStr(mydValue), TextDecoder.Decode("", 63458), CountryLookup.GeneralInfo().f, TextDecoder.Decode("", 57741))
                        strCPation = String.Concat(UnitConversions.AppTitle, TextDecoder.Decode("", 60395))
                    End If
                    ' Yes replaces the entry with the limit. No keeps the larger value, and
                    ' validation still passes.
                    Dim strb As Integer = MsgBox(promptText, vbYesNo, strCPation)
                    If strb = vbYes Then
                        sender.Text = mydValue
                    End If
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' The track bar is capped at its Maximum with Math.Min so a large strength does not throw. For
    ''' example, 500 against a Maximum of 300 moves the bar to 300. No lower cap is applied.
    ''' </summary>
    Private Sub TXTSu_Validated(sender As Object, e As System.EventArgs) Handles SuTextBox.Validated
        Dim str As String
        Dim il As Integer
        InputErrors.SetError(sender, "")
        str = sender.Text
        il = LayerListBox.SelectedIndex + 1
        _layers(il).UndrainedShearStrength = sender.Text
        SuTrackBar.Value = CInt(Math.Min(_layers(il).UndrainedShearStrength, SuTrackBar.Maximum))
    End Sub
    Private Sub TXTSu_Validating(sender As Object, e As CancelEventArgs) Handles SuTextBox.Validating
        Dim d1 As Double
        Try
            UnitConversions.ValidatePositiveNumber(sender)
            d1 = sender.Text
            ' ValidatePositiveNumber runs first, then any value under 0.01 is refused with a
            ' decoded message.
            If d1 < 0.01 Then Throw New Exception(TextDecoder.Decode("", 61816))
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXTFr_Validated(sender As Object, e As System.EventArgs) Handles FrTextBox.Validated
        Dim d As Double
        Dim str As String
        Dim il As Integer
        InputErrors.SetError(sender, "")
        str = sender.Text
        il = LayerListBox.SelectedIndex + 1
        d = sender.text

        ' If the peak or constant-volume box holds text that does not convert, the new friction
        ' angle d stands in for that angle.
        Dim dimintResult As Double
        Dim dmint As Double
        Try
            dimintResult = CDbl(FRpeakText.Text)
        Catch ex As Exception
            dimintResult = d
        End Try
        Try
            dmint = CDbl(AngleTextBox.Text)
        Catch ex As Exception
            dmint = d
        End Try

        ' Recheck_SoilKlat runs before FrictionAngle is assigned, because it compares the incoming
        ' angle with the value still stored on the layer.
        Recheck_SoilKlat(il, d, dmint, dimintResult)

        _layers(il).FrictionAngle = sender.text
        ' Refreshes the coefficient boxes from the layer after the recalculation.
        KaCvText.Text = _layers(il).ActiveCoefficientCv
        KaPText.Text = _layers(il).RankineActiveCoefficient
        KpCvText.Text = _layers(il).PassiveCoefficientCv
        KpPText.Text = _layers(il).RankinePassiveCoefficient
        KoNcText.Text = _layers(il).KoNormallyConsolidated
        FrTrackBar.Text = _layers(il).FrictionAngle
    End Sub
    ''' <summary>
    ''' Uses the same lower check as cohesion. Above 87 the user is asked whether to use 87 instead:
    ''' 90 with Yes becomes 87, and with No it stays 90 and passes.
    ''' </summary>
    Private Sub TXTFr_Validating(sender As Object, e As CancelEventArgs) Handles FrTextBox.Validating
        Dim d1 As Double
        Dim mxValue As Double
        Dim msgstr As String
        Dim msgcaptione As String
        Try
            UnitConversions.ValidateNumber(sender)
            d1 = sender.Text
            If d1 < 0.01 Then
                If UnitConversions.StageCount <> 1 Then
                    Throw New Exception(TextDecoder.Decode("", 63710))
                Else
                    Throw New Exception(TextDecoder.Decode("", 62529))
                End If
            End If
            d1 = sender.Text
            mxValue = 87.0R
            If d1 > mxValue Then
                msgstr = TextDecoder.Decode("", 58205)
                msgstr = String.Concat(msgstr, TextDecoder.Decode("", 63250), CStr(mxValue), TextDecoder.Decode("", 57686))
                msgcaptione = TextDecoder.Decode("", 62281)
                If UnitConversions.StageCount = 1 Then
                    msgstr = TextDecoder.Decode("", 60900)
                    msgstr = String.Concat(msgstr, TextDecoder.Decode("", 61580), CStr(mxValue), TextDecoder.Decode("", 57686))
                    msgcaptione = String.Concat(UnitConversions.AppTitle, TextDecoder.Decode("", 62647))
                End If
                Dim strb As Integer = MsgBox(msgstr, vbYesNo, msgcaptione)
                If strb = vbYes Then
                    sender.Text = mxValue
                End If
            End If
        Catch ex As Exception
            e.Cancel = True
            InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
End Class
