Partial Public Class SoilData
    Inherits System.Windows.Forms.Form

#Region "Eventi"


    '--------------------------------------------------------------------
    '---------------------------Evento Click su Estimator-Elaborazioen--------------------
    '--------------------------------------------------------------------


#Region "Click sul bottone Stime Su,PI e OCR"
    ''' <summary>
    ''' Runs the Su/OCR/PI estimator for the selected layer. It checks three boxes in a fixed order:
    ''' KaInputText, then OcrTextBox, then PiTextBox. Before each box is parsed, the code updates
    ''' MsgA, Msg and n, so the catch block can name and focus the box that failed. Only after all
    ''' three pass does it open ESTform_Su_PI_OCR and copy the accepted values back into the layer
    ''' and the text boxes.
    ''' </summary>
    Private Sub MN_Su_Est_OCR_PI_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SuEstOcrPiMenuItem.Click
        ' n starts at the field code that the catch block maps to KaInputText, so a failure while
        ' parsing the first box focuses that box.
        Dim n As Integer = BinaryResources.GetInt(0)
        ' Titolo is used only as the title of the error message box.
        Dim Titolo As String = TextDecoder.Decode("Error Dimensions", 62400)
        Dim xSVmin As Double
        Dim PagT As Double
        Dim Msg As String = Nothing
        Dim MsgB As String = Nothing
        Dim MsgA As String = Nothing
        Dim sigmaNEff As Double
        Dim Su As Double
        MsgB = TextDecoder.Decode("Limit State Data ", 60532)
        MsgA = TextDecoder.Decode("Error ", 59910)
        ' Msg is composed before the Try, so even the first failed parse shows the generic prefix
        ' and suffix.
        Msg = String.Concat(MsgB, MsgA)
        Try
            'Controllo Dati
            sigmaNEff = CDbl(KaInputText.Text)
            ' CDbl throws on non-numeric text, and this explicit throw rejects values at or below
            ' GetDouble(8). Both paths land in the same catch.
            If sigmaNEff <= BinaryResources.GetDouble(8) Then
                Throw New System.Exception()
            End If


            ' The message and the field code are switched before the next parse. If they were
            ' switched after it, a bad OCR entry would be reported and focused as the previous
            ' field.
            MsgA = TextDecoder.Decode("Parameters", 63502)
            n = BinaryResources.GetInt(3)
            Msg = String.Concat(MsgB, MsgA)
            xSVmin = CDbl(OcrTextBox.Text)
            ' This check uses a strict "<", unlike the "<=" on the other two boxes, so a value
            ' exactly equal to GetDouble(9) is accepted.
            If xSVmin < BinaryResources.GetDouble(9) Then
                Throw New System.Exception()
            End If

            MsgA = TextDecoder.Decode("Thickness", 61899)
            ' GetInt(2) is the field code the catch block maps to PiTextBox.
            n = BinaryResources.GetInt(2)
            Msg = String.Concat(MsgB, MsgA)
            PagT = CDbl(PiTextBox.Text)
            If PagT <= BinaryResources.GetDouble(8) Then
                Throw New System.Exception()
            End If

            ' From here on, n holds a layer index rather than a field code, so the focus checks in
            ' the catch block compare against that index.
            n = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' The stored Su is multiplied by the w factor before it goes to the estimator. The
            ' write-back below divides by the same factor, so the stored value keeps its scale.
            Su = (Me._layers(n).UndrainedShearStrength * CountryLookup.GeneralInfo().w)
            ' Result is read straight after construction, and only a True result changes the
            ' layer.
            Dim X As New ESTform_Su_PI_OCR(PagT, xSVmin, Su, sigmaNEff)
            If X.Result = True Then

                ' Math.Max raises the estimator's Su to at least GetDouble(8) before dividing by
                ' w. Example: if the form returns a Su below that floor, the layer receives
                ' GetDouble(8) / w.
                Me._layers(n).UndrainedShearStrength = Math.Max(X.Su, BinaryResources.GetDouble(8)) / CountryLookup.GeneralInfo().w
                ' OCR, PI and SVeff each pass through TEXT_ReturnParameterWhenDifferent with the
                ' current value, the form's value, a label and a unit string. Whatever it returns
                ' is stored; only SVeff is given the project unit name.
                Me._layers(n).OCR = UnitConversions.TEXT_ReturnParameterWhenDifferent(Me._layers(n).OCR, X.OCR, TextDecoder.Decode("OCR", 58258), "")
                Me._layers(n).PIindex = UnitConversions.TEXT_ReturnParameterWhenDifferent(Me._layers(n).PIindex, X.PIindex, TextDecoder.Decode("PI (%)", 60526), "")
                Me._layers(n).SVeff = UnitConversions.TEXT_ReturnParameterWhenDifferent(Me._layers(n).SVeff, X.SVE, TextDecoder.Decode("axial (kPa)", 59095), CountryLookup.Project3D.GeneralInfo.UnitName)
                ' The boxes are refilled from the layer, not from the form, so they show the
                ' rescaled and clamped values that were actually stored.
                InputBox18.Text = Me._layers(n).UndrainedShearStrength
                PiTextBox.Text = Me._layers(n).PIindex
                OcrTextBox.Text = Me._layers(n).OCR
                KaInputText.Text = Me._layers(n).SVeff
            End If
        Catch ex As Exception
            ' The error path shows Msg, switches to tab GetInt(1) and makes sure the data toggle
            ' is pressed, then focuses the box matching n.
            MsgBox(Msg, BinaryResources.GetInt(1), Titolo)
            MainTabControl.SelectTab(BinaryResources.GetInt(1))
            ' Pressed receives an Integer converted to Boolean, where any non-zero value becomes
            ' True.
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0)
            If n = BinaryResources.GetInt(0) Then KaInputText.Focus()
            If n = BinaryResources.GetInt(3) Then OcrTextBox.Focus()
            If n = BinaryResources.GetInt(2) Then PiTextBox.Focus()
        End Try

    End Sub
#End Region


#Region "Click sul bottone Stime DR"
    ''' <summary>
    ''' Opens the DR estimate menu next to the clicked button, but only when the soil type is not at
    ''' index GetInt(0). For that soil type it shows a message instead.
    ''' </summary>
    Private Sub BTN_DR_Estimate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrEstimateButton.Click
        ' The X position adds the tab control offset, the tab page offset, the Left of the
        ' sender's parent, a constant and the sender's own Left. Parent and Left are fetched
        ' late-bound through CallByName, using decoded property names.
        Dim X As Integer = MainTabControl.Location.X + TBP_SandN.Location.X + CallByName(CallByName(sender, TextDecoder.Decode("Parent", 62877), CallType.Get), TextDecoder.Decode("Left", 60222), CallType.Get) + BinaryResources.GetInt(3) + CallByName(sender, TextDecoder.Decode("Left", 59916), CallType.Get)
        ' Y uses the parent's Top plus a constant, not the sender's own Top.
        Dim Y As Integer = MainTabControl.Location.Y + TBP_SandN.Location.Y + CallByName(CallByName(sender, TextDecoder.Decode("Parent", 62877), CallType.Get), TextDecoder.Decode("Top", 58719), CallType.Get) + BinaryResources.GetInt(69)
        If SoilTypeComboBox.SelectedIndex <> BinaryResources.GetInt(0) Then
            Try
                ' Any failure while showing the menu is swallowed, so the click then does nothing.
                DrContextMenu.Show(Me, X, Y)
            Catch exc As Exception

            End Try
        Else
            Dim Titolo As String
            Dim Msg As String = Nothing
            ' The message and title depend on whether UnitConversions.StageCount equals GetInt(0).
            If UnitConversions.StageCount = BinaryResources.GetInt(0) Then
                Titolo = UnitConversions.AppTitle & TextDecoder.Decode("Error", 62842)
                Msg = TextDecoder.Decode("The ", 58519)
            Else
                Titolo = TextDecoder.Decode("Errore", 58936)
                Msg = TextDecoder.Decode("Questa funzione ", 59284)
            End If

            MsgBox(Msg, BinaryResources.GetInt(1), Titolo)
        End If

    End Sub
#End Region

#Region "Click sul bottone Stime DR/N60"

    ''' <summary>
    ''' Estimates relative density from N60 for the selected layer. Soil types at indices GetInt(0),
    ''' GetInt(3) and GetInt(16) are refused with a message before any data is read.
    ''' </summary>
    Private Sub MN_DR_EstN60_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrEstN60MenuItem.Click
        Dim n As Integer = BinaryResources.GetInt(0)
        Dim Msg As String = Nothing
        Dim Titolo As String
        Dim MsgB As String
        Dim MsgA As String
        Dim N60 As Double

        MsgB = TextDecoder.Decode("Limit State Data ", 62197)
        MsgA = TextDecoder.Decode("Error ", 60380)
        Msg = String.Concat(MsgB, MsgA)

        Try

            ' Or does not short-circuit, so all three comparisons run. The guard exits before
            ' touching the layer or the boxes.
            If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(0) Or SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(3) Or SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(16) Then
                Msg = TextDecoder.Decode("The selected soil type is from GEOLOGIC ", 60175)
                Msg += TextDecoder.Decode("INDEX and not from D.R./D.F. ", 61938)
                MsgBox(Msg, BinaryResources.GetInt(1), TextDecoder.Decode("Limit State Data ", 61302))
                Exit Sub
            End If


            ' Msg is rebuilt, so a failure past the guard shows the generic data-error text.
            Msg = String.Concat(MsgB, MsgA)
            N60 = CDbl(N60TextBox.Text)
            'Controllo Dati
            If N60 <= BinaryResources.GetDouble(8) Then
                Throw New System.Exception()
            End If
            ' The value named OCR is actually the layer's current DR. Here _layers is indexed by
            ' SelectedIndex directly, with no offset added.
            Dim OCR As Double = Me._layers(LayerListBox.SelectedIndex).DR
            Dim Esdr_n60 As New CorrelationPickerForm(N60, OCR)
            If Esdr_n60.Result = True Then    'Result indica se è stato premuto il bottona uso o il bottonde annulla della maschera esterna
                Me._layers(LayerListBox.SelectedIndex).DR = Esdr_n60.DR
                Me.DrTextBox.Text = Me._layers(LayerListBox.SelectedIndex).DR


            End If
            ' Dispose has its own empty catch, so a failure there does not reach the outer catch
            ' and report an input error.
            Try
                Esdr_n60.Dispose()
            Catch ex As Exception

            End Try
        Catch ex As Exception
            MsgBox(Msg, BinaryResources.GetInt(1), TextDecoder.Decode("Limit State Data ", 61636))
            MainTabControl.SelectTab(BinaryResources.GetInt(1))
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0)
            ' n is never changed in this method. Every failure, including one raised by the picker
            ' form or by the layer update, therefore takes the same focus branch.
            If n = BinaryResources.GetInt(0) Then N60TextBox.Focus()
        End Try
    End Sub
#End Region

#Region "Click sul bottone Stime DR/Qc"
    ''' <summary>
    ''' Estimates DR from cone resistance with ESTForm_DR_qC_Baldi. It uses the same soil-type
    ''' guard, then checks the effective stress from KaInputText and qc from QcBox, in that order,
    ''' with the field code in n set before each parse.
    ''' </summary>
    Private Sub MN_DR_EstOCQc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrEstOcQcMenuItem.Click
        Dim n As Integer = BinaryResources.GetInt(0)
        Dim MsgB As String
        Dim MsgA As String
        Dim Sv0e As Double
        Dim qc As Double
        Dim OCR As Double
        Dim Msg As String = Nothing
        MsgB = TextDecoder.Decode("Limit State Data ", 58543)
        MsgA = TextDecoder.Decode("Error ", 61681)
        Try

            If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(0) Or SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(3) Or SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(16) Then
                Msg = TextDecoder.Decode("The selected soil type is from GEOLOGIC ", 58728)
                Msg += TextDecoder.Decode("INDEX and not from D.R./D.F. ", 61389)
                MsgBox(Msg, BinaryResources.GetInt(1), TextDecoder.Decode("Limit State Data ", 60668))
                Exit Sub
            End If

            ' Msg stays Nothing until this point, because the guard branch builds its own message
            ' and returns.
            Msg = String.Concat(MsgB, MsgA)
            'Controllo Dati
            Sv0e = CDbl(KaInputText.Text)
            If Sv0e <= BinaryResources.GetDouble(8) Then
                Throw New System.Exception()
            End If
            MsgA = TextDecoder.Decode("qC ", 60910)
            ' After the stress check passes, n switches to the code the catch block maps to QcBox.
            n = BinaryResources.GetInt(3)
            Msg = String.Concat(MsgB, MsgA)
            qc = CDbl(QcBox.Text)
            If qc <= BinaryResources.GetDouble(8) Then
                Throw New System.Exception()
            End If
            '-----------------------------------------------------------
            n = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
            ' The layer's DR is passed to the form with a floor of GetDouble(8). Example: if the
            ' stored DR is below that floor, the form receives GetDouble(8).
            OCR = Math.Max(BinaryResources.GetDouble(8), Me._layers(n).DR)
            Dim dr_qc As New ESTForm_DR_qC_Baldi(qc, OCR, Sv0e)
            If dr_qc.Result = True Then
                ' This form exposes RelativeDensity and ConeResistance. Both are stored first,
                ' then shown in QcBox and DrTextBox.
                Me._layers(n).DR = dr_qc.RelativeDensity
                Me._layers(n).qC = dr_qc.ConeResistance
                QcBox.Text = Me._layers(n).qC
                DrTextBox.Text = Me._layers(n).DR
            End If


        Catch ex As Exception
            MsgBox(Msg, BinaryResources.GetInt(1), TextDecoder.Decode("Limit State Data ", 59738))
            MainTabControl.SelectTab(BinaryResources.GetInt(1))
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0)
            If n = BinaryResources.GetInt(0) Then KaInputText.Focus()
            If n = BinaryResources.GetInt(3) Then QcBox.Focus()
        End Try
    End Sub
#End Region


#Region "Click sul bottone Stime DR/Qc"
    ''' <summary>
    ''' Same flow as the Baldi handler, but it uses ESTform_DR_qC with properties DR and Qc, and
    ''' indexes _layers by SelectedIndex directly.
    ''' </summary>
    Private Sub MN_DR_EstNCqc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DrEstNcQcMenuItem.Click
        ' n starts at GetInt(1) and is set to the KaInputText code only after the soil-type guard.
        Dim n As Integer = BinaryResources.GetInt(1)
        Dim MsgB As String
        Dim MsgA As String
        Dim Sv0e As Double
        Dim qc As Double
        Dim OCR As Double
        Dim Msg As String = Nothing
        MsgB = TextDecoder.Decode("Limit State Data ", 63613)
        MsgA = TextDecoder.Decode("Error ", 62278)
        Try

            If SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(0) Or SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(3) Or SoilTypeComboBox.SelectedIndex = BinaryResources.GetInt(16) Then
                Msg = TextDecoder.Decode("The selected soil type is from GEOLOGIC ", 63082)
                Msg += TextDecoder.Decode("INDEX and not from D.R./D.F. ", 58963)
                MsgBox(Msg, BinaryResources.GetInt(1), TextDecoder.Decode("Limit State Data ", 63741))
                Exit Sub
            End If
            n = BinaryResources.GetInt(0)
            Msg = String.Concat(MsgB, MsgA)
            'Controllo Dati
            Sv0e = CDbl(KaInputText.Text)
            If Sv0e <= BinaryResources.GetDouble(8) Then
                Throw New System.Exception()
            End If
            MsgA = TextDecoder.Decode("qC ", 58242)
            n = BinaryResources.GetInt(3)
            Msg = String.Concat(MsgB, MsgA)
            qc = CDbl(QcBox.Text)
            If qc <= BinaryResources.GetDouble(8) Then
                Throw New System.Exception()
            End If
            ' DR is passed to the form with the same floor of GetDouble(8) as in the Baldi
            ' handler.
            OCR = Math.Max(BinaryResources.GetDouble(8), Me._layers(LayerListBox.SelectedIndex).DR)
            Dim dr_qc As New ESTform_DR_qC(qc, OCR, Sv0e)
            If dr_qc.Result = True Then
                ' Only a True Result writes DR and qC back to the layer; the boxes are then
                ' refilled from the layer.
                Me._layers(LayerListBox.SelectedIndex).DR = dr_qc.DR
                Me._layers(LayerListBox.SelectedIndex).qC = dr_qc.Qc
                QcBox.Text = Me._layers(LayerListBox.SelectedIndex).qC
                DrTextBox.Text = Me._layers(LayerListBox.SelectedIndex).DR
            End If


        Catch ex As Exception
            MsgBox(Msg, BinaryResources.GetInt(1), TextDecoder.Decode("Limit State Data ", 60147))
            MainTabControl.SelectTab(BinaryResources.GetInt(1))
            If ShowTestDataToggle.Pressed = False Then ShowTestDataToggle.Pressed = BinaryResources.GetInt(0)
            If n = BinaryResources.GetInt(0) Then KaInputText.Focus()
            ' A failure on either value reports Msg, whose suffix was switched to the qc label
            ' before QcBox was parsed.
            If n = BinaryResources.GetInt(3) Then QcBox.Focus()
        End Try



    End Sub

#End Region

#End Region

End Class
