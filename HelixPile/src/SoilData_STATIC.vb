Imports System.ComponentModel

Partial Public Class SoilData
    Inherits Form

    ''' <summary>
    ''' Stores the MinK entry once validation has passed. A property of the sender, named by a
    ''' decoded string, is read through late binding with CallByName and converted with CDbl. That
    ''' CDbl sits outside any Try, so a conversion failure here propagates out of the handler.
    ''' </summary>
    Private Sub TXT_MinK_Validated(sender As Object, e As EventArgs) Handles MinKTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
        Dim inputText As String = CStr(CallByName(sender, TextDecoder.Decode("", 60958), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}))
        ' The layer slot is the list position plus the offset from BinaryResources.GetInt(0).
        ' Every handler in this file uses this same mapping.
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        _layers(index).MinK = CDbl(CallByName(sender, TextDecoder.Decode("", 61578), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}))
    End Sub

    ''' <summary>
    ''' A conversion failure and a value below BinaryResources.GetDouble(8) both land in the same
    ''' Catch. The too-small case reports the decoded message, while a bad number reports the
    ''' conversion exception's own message.
    ''' </summary>
    Private Sub TXT_MinK_Validating(sender As Object, e As CancelEventArgs) Handles MinKTextBox.Validating
        Try
            If CDbl(CallByName(sender, TextDecoder.Decode("", 61110), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {})) < BinaryResources.GetDouble(8) Then
                Throw New Exception(TextDecoder.Decode("", 58318))
            End If
        Catch ex As Exception
            ' Whether focus is held in the box depends on BinaryResources.GetInt(0) being
            ' non-zero. When e.Cancel is True, WinForms keeps focus in the control and does not
            ' raise Validated.
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The parse repeats the Validating check but is wrapped in a Try, so an unparseable entry
    ''' leaves Bond unchanged instead of raising.
    ''' </summary>
    Private Sub TXT_Bond_Validated(sender As Object, e As EventArgs) Handles BondTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
        Dim index As Integer
        Dim inputText As String = CStr(CallByName(sender, TextDecoder.Decode("", 57672), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}))
        index = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        Try
            _layers(index).Bond = CDbl(inputText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The positivity rule lives in UnitConversions.ValidatePositiveNumber. Whatever that helper
    ''' throws becomes the error text beside the box.
    ''' </summary>
    Private Sub TXT_Bond_Validating(sender As Object, e As CancelEventArgs) Handles BondTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors the Bond handler for BondNails. The value is stored only when CDbl succeeds, and any
    ''' failure is ignored.
    ''' </summary>
    Private Sub TXT_BondNails_Validated(sender As Object, e As EventArgs) Handles BondNailsTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
        Dim index As Integer
        Dim inputText As String = CStr(CallByName(sender, TextDecoder.Decode("", 63481), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}))
        index = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        Try
            _layers(index).BondNails = CDbl(inputText)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same positivity check and error routing as the Bond box, so the two fields accept
    ''' the same range.
    ''' </summary>
    Private Sub TXT_BondNails_Validating(sender As Object, e As CancelEventArgs) Handles BondNailsTextBox.Validating
        Try
            UnitConversions.ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The checkbox state reaches the layer only when the box is validated on losing focus, not on
    ''' each click. TransferSoiltoPanel reads UseParatieResistance into this checkbox and then
    ''' clears the field.
    ''' </summary>
    Private Sub CHK_UseParatieResistance_Validated(sender As Object, e As EventArgs) Handles ParatieCheckBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
        Dim inputText As String = CStr(CallByName(sender, TextDecoder.Decode("", 62769), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}))
        Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
        Try
            _layers(index).UseParatieResistance = ParatieCheckBox.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error marker only. This handler stores nothing, and the layer's OCR appears only
    ''' as an argument to GetTextBox in the Validating handler below.
    ''' </summary>
    Private Sub TXT_OCR_Validated(sender As Object, e As EventArgs) Handles OcrTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' The OCR check uses BinaryResources.GetDouble(9) as its limit, where the other numeric boxes
    ''' in this file use GetDouble(8). Its last flag comes from GetInt(0), as in the DR and nHammer
    ''' handlers.
    ''' </summary>
    Private Sub TXT_OCR_Validating(sender As Object, e As CancelEventArgs) Handles OcrTextBox.Validating
        Try
            ' The slot index and _layers access sit inside the Try, so a missing or out-of-range
            ' layer is reported through the same error path as bad input.
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(9), BinaryResources.GetInt(0) <> 0, _layers(index).OCR, BinaryResources.GetInt(0) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            ' Any failure shows a fixed decoded message rather than ex.Message, so the cause of
            ' the exception does not reach the user.
            InputErrors.SetError(CType(sender, Control), TextDecoder.Decode("", 61722))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the marker left by a rejected nSPT entry once the box validates.
    ''' </summary>
    Private Sub TXT_nSPT_Validated(sender As Object, e As EventArgs) Handles NSptTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' nSPT goes through GetTextBox with limit GetDouble(8) and last flag GetInt(1). Errors show a
    ''' fixed decoded message specific to this box.
    ''' </summary>
    Private Sub TXT_nSPT_Validating(sender As Object, e As CancelEventArgs) Handles NSptTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).nSPT, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), TextDecoder.Decode("", 60780))
        End Try
    End Sub

    ''' <summary>
    ''' One handler clears the marker for both the minimum and maximum boxes, because it uses
    ''' sender, not a named control.
    ''' </summary>
    Private Sub TXT_Nmin_Validated(sender As Object, e As EventArgs) Handles NMaxTextBox.Validated, NMinTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' The minimum and maximum have separate Validating handlers, because each passes its own layer
    ''' field and its own decoded error text.
    ''' </summary>
    Private Sub TXT_nMin_Validating(sender As Object, e As CancelEventArgs) Handles NMinTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).nSPTmin, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), TextDecoder.Decode("", 58103))
        End Try
    End Sub

    ''' <summary>
    ''' Same check as the minimum box, with no comparison between the two fields in the handlers
    ''' shown.
    ''' </summary>
    Private Sub TXT_nMax_Validating(sender As Object, e As CancelEventArgs) Handles NMaxTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).nSPTmax, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), TextDecoder.Decode("", 60247))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the qC error marker after a successful validation.
    ''' </summary>
    Private Sub TXT_qC_Validated(sender As Object, e As EventArgs) Handles QcBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' qC follows the common pattern: GetDouble(8) limit, GetInt(1) flag, and a fixed decoded
    ''' message on failure.
    ''' </summary>
    Private Sub TXT_qC_Validating(sender As Object, e As CancelEventArgs) Handles QcBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).qC, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), TextDecoder.Decode("", 63304))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the qS error marker once the entry passes.
    ''' </summary>
    Private Sub TXT_qS_Validated(sender As Object, e As EventArgs) Handles QsBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' Same pattern as qC, but it passes the layer's qS and shows its own decoded message.
    ''' </summary>
    Private Sub TXT_qS_Validating(sender As Object, e As CancelEventArgs) Handles QsBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).qS, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), TextDecoder.Decode("", 58203))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the qNK error marker.
    ''' </summary>
    Private Sub TXT_qNK_Validated(sender As Object, e As EventArgs) Handles QnkBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' Same GetTextBox arguments as qC and qS, applied to qNK.
    ''' </summary>
    Private Sub TXT_qNK_Validating(sender As Object, e As CancelEventArgs) Handles QnkBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).qNK, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), TextDecoder.Decode("", 62510))
        End Try
    End Sub

    ''' <summary>
    ''' Clears the N60 marker.
    ''' </summary>
    Private Sub TXT_n60_Validated(sender As Object, e As EventArgs) Handles N60TextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' From this handler on, the Catch shows ex.Message. The text the user sees therefore comes
    ''' from whatever GetTextBox or the layer lookup threw.
    ''' </summary>
    Private Sub TXT_n60_Validating(sender As Object, e As CancelEventArgs) Handles N60TextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).N60, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the DR marker.
    ''' </summary>
    Private Sub TXT_DR_Validated(sender As Object, e As EventArgs) Handles DrTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' DR differs from its neighbours only in passing GetInt(0) &lt;&gt; 0 as the last flag, where
    ''' they pass GetInt(1) &lt;&gt; 0.
    ''' </summary>
    Private Sub TXT_DR_Validating(sender As Object, e As CancelEventArgs) Handles DrTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).DR, BinaryResources.GetInt(0) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the D50 marker.
    ''' </summary>
    Private Sub TXT_D50_Validated(sender As Object, e As EventArgs) Handles D50TextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' D50 uses the common limit and flag pair and reports the exception's own message.
    ''' </summary>
    Private Sub TXT_D50_Validating(sender As Object, e As CancelEventArgs) Handles D50TextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).D50, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the total vertical stress marker.
    ''' </summary>
    Private Sub TXT_SVtot_Validated(sender As Object, e As EventArgs) Handles SvTotTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' SVtot goes through the same GetTextBox call as D50. TransferSoiltoPanel fills this box
    ''' through WriteTextBox.
    ''' </summary>
    Private Sub TXT_SVtot_Validating(sender As Object, e As CancelEventArgs) Handles SvTotTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).SVtot, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the effective vertical stress marker.
    ''' </summary>
    Private Sub TXT_SVeff_Validated(sender As Object, e As EventArgs) Handles SvEffTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' This handler is wired to SvEffTextBox, whereas TransferSoiltoPanel writes SVeff into
    ''' KaInputText.
    ''' </summary>
    Private Sub TXT_SVeff_Validating(sender As Object, e As CancelEventArgs) Handles SvEffTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).SVeff, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the PI marker.
    ''' </summary>
    Private Sub TXT_PI_Validated(sender As Object, e As EventArgs) Handles PiTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' PI passes the layer's PIindex with the common limit and flag.
    ''' </summary>
    Private Sub TXT_PI_Validating(sender As Object, e As CancelEventArgs) Handles PiTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).PIindex, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the nHammer marker.
    ''' </summary>
    Private Sub TXT_nHAMMER_Validated(sender As Object, e As EventArgs) Handles NHammerTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' nHammer is capped after parsing: Math.Min keeps it at or below
    ''' BinaryResources.GetDouble(88). The box is then rewritten so the displayed text matches the
    ''' stored value; for example, an entry above the cap shows the cap itself.
    ''' </summary>
    Private Sub TXT_nHammer_Validating(sender As Object, e As CancelEventArgs) Handles NHammerTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).nHammer, BinaryResources.GetInt(0) <> 0)
            _layers(index).nHammer = Math.Min(_layers(index).nHammer, BinaryResources.GetDouble(88))
            NHammerTextBox.Text = CStr(_layers(index).nHammer)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the PL marker.
    ''' </summary>
    Private Sub TXT_PL_Validated(sender As Object, e As EventArgs) Handles PlTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' PL follows the common GetTextBox pattern with the GetInt(1) flag.
    ''' </summary>
    Private Sub TXT_PL_Validating(sender As Object, e As CancelEventArgs) Handles PlTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).PL, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the Cu marker.
    ''' </summary>
    Private Sub TXT_Cu_Validated(sender As Object, e As EventArgs) Handles CuTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' Cu uses the same limit and flag pair, with the exception's message shown on failure.
    ''' </summary>
    Private Sub TXT_Cu_Validating(sender As Object, e As CancelEventArgs) Handles CuTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).Cu, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the Ccc marker.
    ''' </summary>
    Private Sub TXT_Ccc_Validated(sender As Object, e As EventArgs) Handles CccTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' Ccc follows the same shape as Cu.
    ''' </summary>
    Private Sub TXT_Ccc_Validating(sender As Object, e As CancelEventArgs) Handles CccTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).Ccc, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the D10 marker.
    ''' </summary>
    Private Sub TXT_D10_Validated(sender As Object, e As EventArgs) Handles D10TextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' D10, D30 and D60 each pass their own field with identical limit and flag arguments. No
    ''' ordering between the three sizes is checked here.
    ''' </summary>
    Private Sub TXT_D10_Validating(sender As Object, e As CancelEventArgs) Handles D10TextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).D10, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the D30 marker.
    ''' </summary>
    Private Sub TXT_D30_Validated(sender As Object, e As EventArgs) Handles D30TextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' D30 uses the same arguments as D10.
    ''' </summary>
    Private Sub TXT_D30_Validating(sender As Object, e As CancelEventArgs) Handles D30TextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).D30, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the D60 marker.
    ''' </summary>
    Private Sub TXT_D60_Validated(sender As Object, e As EventArgs) Handles D60TextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' D60 uses the same arguments as D10 and D30.
    ''' </summary>
    Private Sub TXT_D60_Validating(sender As Object, e As CancelEventArgs) Handles D60TextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).D60, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the void-ratio marker.
    ''' </summary>
    Private Sub TXT_eVoid_Validated(sender As Object, e As EventArgs) Handles VoidTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' eVoid passes the common GetDouble(8) limit and GetInt(1) flag.
    ''' </summary>
    Private Sub TXT_eVoid_Validating(sender As Object, e As CancelEventArgs) Handles VoidTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).eVoid, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the solids marker.
    ''' </summary>
    Private Sub TXT_gSolids_Validated(sender As Object, e As EventArgs) Handles GSolidsTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub

    ''' <summary>
    ''' gSolids follows the common pattern, and any failure keeps focus according to the GetInt(0)
    ''' rule.
    ''' </summary>
    Private Sub TXT_gSolids_Validating(sender As Object, e As CancelEventArgs) Handles GSolidsTextBox.Validating
        Try
            Dim index As Integer = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            UnitConversions.GetTextBox(sender, BinaryResources.GetDouble(8), BinaryResources.GetInt(0) <> 0, _layers(index).gSolids, BinaryResources.GetInt(1) <> 0)
        Catch ex As Exception
            e.Cancel = BinaryResources.GetInt(0) <> 0
            InputErrors.SetError(CType(sender, Control), ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the error marker on the plastic-limit box once it validates.
    ''' </summary>
    Private Sub TXT_PLLIMIT_Validated(sender As Object, e As EventArgs) Handles PlLimitTextBox.Validated
        InputErrors.SetError(CType(sender, Control), "")
    End Sub
End Class
