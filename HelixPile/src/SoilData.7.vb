' Keeps a soil-layer editing form in step with the layer records held in _layers. The clay and
' rock radios each have two handlers. The CheckedChanged handler only changes which controls are
' shown or enabled. The Clicked handler writes SoilType or Model into the selected layer and then
' passes that layer to UpdateLateralPYpileModelData; IGM has only a Clicked handler. The model
' combo's SelectedIndexChanged handler lays out sections by model index, and its Validated handler
' stores the index. Each text input pairs a Validating handler, which reports bad text through
' InputErrors, with a Validated handler that copies the sender's SelectedIndex into one field of
' the selected layer.
Imports System.ComponentModel

Partial Public Class SoilData
  Inherits Form

  ''' <summary>
  ''' Applies the clay or non-clay control layout, where a is the new checked state and ResultsGroup
  ''' visibility follows it directly. Both branches sit in a Try whose Catch discards any exception.
  ''' A failure, such as an out-of-range layer index, stops the branch part way and keeps the
  ''' control changes already made. The lines after End Try run either way.
  ''' </summary>
  Private Sub RB_Clay_CheckedChanged(ByVal a As Boolean)
    ' The layer index is the list selection offset by resource slot 0. Every handler in this class
    ' maps LayerListBox to _layers with the same offset, so the offset must change in all of them
    ' together.
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
    ResultsGroup.Visible = a

    Try

      If a Then

        LabelCaption02.Text = ChrW(945)
        LabelCaption01.Text = ChrW(948)

        StiffnessSection.Visible = (BinaryResources.GetInt(0) <> 0)
        UndrainedRadio.Enabled = (BinaryResources.GetInt(0) <> 0)
        DrainedRadio.Enabled = (BinaryResources.GetInt(0) <> 0)
        InputBox18.Enabled = (BinaryResources.GetInt(0) <> 0)

        KpGroup.Enabled = UnitConversions.ShowFootnotes
        ' The group caption is replaced with a decoded message only when StageCount differs from
        ' slot 0; otherwise the existing caption stays.
        If UnitConversions.StageCount <> BinaryResources.GetInt(0) Then
          KpGroup.Text = TextDecoder.Decode("", 58512)
        End If

        KpCvText.Enabled = (BinaryResources.GetInt(0) <> 0)
        KaCvText.Enabled = (BinaryResources.GetInt(0) <> 0)

        ' KpCvText.Enabled was set from slot 0 just above and is assigned again here from
        ' ShowFootnotes, so this later assignment decides its final state in this branch.
        KaPText.Enabled = UnitConversions.ShowFootnotes
        KpCvText.Enabled = UnitConversions.ShowFootnotes

        KoOption.Enabled = UnitConversions.ShowFootnotes
        StrainOption.Enabled = (BinaryResources.GetInt(0) <> 0)
        OcrOption.Enabled = UnitConversions.ShowFootnotes

        MinShTextBox.Enabled = (BinaryResources.GetInt(0) <> 0)
        MinKTextBox.Enabled = (BinaryResources.GetInt(0) <> 0)

        LabelCaption04.Visible = (BinaryResources.GetInt(0) <> 0)
        LabelCaption03.Visible = (BinaryResources.GetInt(0) <> 0)

        OcrOption.Visible = (BinaryResources.GetInt(0) <> 0)

        KpCvText.Visible = (BinaryResources.GetInt(0) <> 0)
        KaCvText.Visible = (BinaryResources.GetInt(0) <> 0)

        OcrOption.Enabled = UnitConversions.ShowFootnotes
        StrainOption.Enabled = UnitConversions.ShowFootnotes

        StrainOption.Visible = (BinaryResources.GetInt(0) <> 0)

        ClayGroup.Visible = (BinaryResources.GetInt(0) <> 0)
        ClayGroup.Enabled = (BinaryResources.GetInt(0) <> 0)

        ' Color.FromArgb takes alpha first, so alpha, red and green come from slot 444 and blue
        ' from slot 169. A component outside 0–255 throws ArgumentException, which the Catch
        ' swallows, and the ContentPanel2 line after it is then skipped.
        AngleTextBox.BackColor = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))
        FRpeakText.BackColor = Color.FromArgb(BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(444), BinaryResources.GetInt(169))

        ContentPanel2.Visible = (BinaryResources.GetInt(1) <> 0)

      Else

        ' Removes the combo entry at slot 2 only while the item count equals slot 15, so once the
        ' list has shrunk a repeat call leaves it alone. This runs before the selection lines
        ' below, so their indices refer to the shortened list.
        If ModelCombo.Items.Count = BinaryResources.GetInt(15) Then ModelCombo.Items.RemoveAt(BinaryResources.GetInt(2))

        KpGroup.Enabled = (BinaryResources.GetInt(0) <> 0)
        KpGroup.Text = ChrW(947 - 64)

        UndrainedRadio.Enabled = (BinaryResources.GetInt(1) <> 0)
        DrainedRadio.Enabled = (BinaryResources.GetInt(1) <> 0)

        KpCvText.Enabled = (BinaryResources.GetInt(1) <> 0)
        KaCvText.Enabled = (BinaryResources.GetInt(1) <> 0)

        ' Changing SelectedIndex raises SelectedIndexChanged, so LST_Model_SelectedIndexChanged
        ' redoes its layout before this method continues. A layer whose Model is at or above slot
        ' 2 is shown as entry slot 1. Otherwise, if the combo's selection is below slot 1, it
        ' shows the stored Model.
        If _layers(SelectIndex).Model >= BinaryResources.GetInt(2) Then ModelCombo.SelectedIndex = BinaryResources.GetInt(1)

        If ModelCombo.SelectedIndex < BinaryResources.GetInt(1) Then ModelCombo.SelectedIndex = _layers(SelectIndex).Model

        InputBox18.Enabled = (BinaryResources.GetInt(1) <> 0)

        MinShTextBox.Enabled = (BinaryResources.GetInt(1) <> 0)
        MinKTextBox.Enabled = (BinaryResources.GetInt(1) <> 0)

        StrainOption.Enabled = (BinaryResources.GetInt(1) <> 0)
        OcrOption.Enabled = (BinaryResources.GetInt(1) <> 0)

        KpCvText.Visible = (BinaryResources.GetInt(1) <> 0)
        KaCvText.Visible = (BinaryResources.GetInt(1) <> 0)

        StrainOption.Visible = (BinaryResources.GetInt(1) <> 0)
        OcrOption.Visible = (BinaryResources.GetInt(1) <> 0)

        LabelCaption02.Text = ChrW(956 - 64)
        LabelCaption01.Text = ChrW(966 - 64)

        LabelCaption04.Visible = (BinaryResources.GetInt(1) <> 0)
        LabelCaption03.Visible = (BinaryResources.GetInt(1) <> 0)

        OcrOption.Visible = (BinaryResources.GetInt(1) <> 0)
        OcrOption.Enabled = (BinaryResources.GetInt(1) <> 0)
        StrainOption.Enabled = (BinaryResources.GetInt(1) <> 0)
        StrainOption.Visible = (BinaryResources.GetInt(1) <> 0)

        ClayGroup.Visible = (BinaryResources.GetInt(1) <> 0)

        ' Restores the white background that the other branch replaces with the translucent
        ' colour.
        AngleTextBox.BackColor = Color.White
        FRpeakText.BackColor = Color.White

      End If

    Catch ex As Exception

    End Try

    ' These last lines sit outside the Try and override whatever either branch set. KpGroup's
    ' enabled state always ends as ShowFootnotes, and EurSection and ClayGroup visibility always
    ' end from slot 1.
    KpGroup.Enabled = UnitConversions.ShowFootnotes

    EurSection.Visible = (BinaryResources.GetInt(1) <> 0)
    ClayGroup.Visible = (BinaryResources.GetInt(1) <> 0)

  End Sub
  ''' <summary>
  ''' Writes the clay choice into the selected layer: when checked, SoilType becomes slot 0 (rock
  ''' uses slot 16, IGM slot 15). When unchecked, the combo is trimmed as in RB_Clay_CheckedChanged.
  ''' A layer whose Model equals slot 15 is then moved back to model slot 1, both in the record and
  ''' in the combo.
  ''' </summary>
  Private Sub RB_Clay_Clicked(ByVal a As Boolean)
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    Try
      If a Then
        _layers(SelectIndex).SoilType = BinaryResources.GetInt(0)
      Else
        If ModelCombo.Items.Count = BinaryResources.GetInt(15) Then ModelCombo.Items.RemoveAt(BinaryResources.GetInt(2))
        If _layers(SelectIndex).Model = BinaryResources.GetInt(15) Then
          _layers(SelectIndex).Model = BinaryResources.GetInt(1)
          ModelCombo.SelectedIndex = BinaryResources.GetInt(1)
        End If
      End If
    Catch ex As Exception
    End Try

    KpGroup.Enabled = UnitConversions.ShowFootnotes
    ' This index lookup sits outside the Try, so an out-of-range selection throws to the caller
    ' instead of being swallowed.
    UpdateLateralPYpileModelData(_layers(SelectIndex))
  End Sub

  ''' <summary>
  ''' Changes controls only and never reads _layers. The checked and unchecked branches assign
  ''' RatioPanel and StrainPanel from opposite slots, so the two panels trade visibility when the
  ''' radio toggles.
  ''' </summary>
  Private Sub RB_Rock_CheckedChanged(ByVal a As Boolean)
    Try
      If (a) Then
        StiffnessSection.Visible = (BinaryResources.GetInt(1) <> 0)

        InputBox18.Enabled = (BinaryResources.GetInt(1) <> 0)

        MinShTextBox.Enabled = (BinaryResources.GetInt(1) <> 0)
        MinKTextBox.Enabled = (BinaryResources.GetInt(1) <> 0)

        KaPText.Enabled = UnitConversions.ShowFootnotes
        KpCvText.Enabled = UnitConversions.ShowFootnotes

        KoOption.Enabled = (BinaryResources.GetInt(0) <> 0)

        ContentPanel2.Visible = (BinaryResources.GetInt(0) <> 0)
        RatioPanel.Visible = (BinaryResources.GetInt(0) <> 0)
        StrainPanel.Visible = (BinaryResources.GetInt(1) <> 0)

      Else

        RatioPanel.Visible = (BinaryResources.GetInt(1) <> 0)
        StrainPanel.Visible = (BinaryResources.GetInt(0) <> 0)

      End If
    Catch ex As Exception
    End Try

    KpGroup.Enabled = UnitConversions.ShowFootnotes

  End Sub
  ''' <summary>
  ''' Checked stores SoilType slot 16 in the layer. Unchecked only sets RatioPanel visibility and
  ''' leaves SoilType unchanged.
  ''' </summary>
  Private Sub RB_Rock_Clicked(ByVal a As Boolean)
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    Try
      If a Then
        _layers(SelectIndex).SoilType = BinaryResources.GetInt(16)
      Else
        RatioPanel.Visible = (BinaryResources.GetInt(0) <> 0)
      End If
    Catch ex As Exception
    End Try

    KpGroup.Enabled = UnitConversions.ShowFootnotes
    UpdateLateralPYpileModelData(_layers(SelectIndex))
  End Sub
  ''' <summary>
  ''' Unlike clay and rock, there is no unchecked branch: only a checked click writes SoilType slot
  ''' 15, but the layer is passed on for update in both cases.
  ''' </summary>
  Private Sub RB_IGM_Clicked(ByVal a As Boolean)
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    Try
      If a Then
        _layers(SelectIndex).SoilType = BinaryResources.GetInt(15)
      End If
    Catch ex As Exception
    End Try

    KpGroup.Enabled = UnitConversions.ShowFootnotes
    UpdateLateralPYpileModelData(_layers(SelectIndex))
  End Sub
  ''' <summary>
  ''' Runs after the model combo has validated and stores its index as the layer's Model. An index
  ''' below slot 1, such as -1 when nothing is selected, is raised to slot 1, so Model never stays
  ''' below that floor.
  ''' </summary>
  Private Sub LST_Model_UserChangedValue(ByVal a As Object, ByVal b As EventArgs) Handles ModelCombo.Validated
    Dim SelectIndex As Int32 = ModelCombo.SelectedIndex
    Dim SelectLayer As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
    _layers(SelectLayer).Model = SelectIndex
    If _layers(SelectLayer).Model < BinaryResources.GetInt(1) Then _layers(SelectLayer).Model = BinaryResources.GetInt(1)

  End Sub
  ''' <summary>
  ''' Lays out the model-dependent sections for the chosen combo index. The stored Model is clamped
  ''' to slot 1 first, and that clamp applies even when ShowFootnotes is False and the layout is
  ''' skipped.
  ''' </summary>
  Private Sub LST_Model_SelectedIndexChanged(ByVal a As Object, ByVal b As EventArgs) Handles ModelCombo.SelectedIndexChanged
    Dim c As String = a.Text

    Dim SelectIndex As Int32 = ModelCombo.SelectedIndex
    Dim SelectLayer As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    If _layers(SelectLayer).Model < BinaryResources.GetInt(1) Then _layers(SelectLayer).Model = BinaryResources.GetInt(1)

    Dim SoilType As Boolean = False
    Dim Enabled2_Kwo As Boolean = False
    Dim Enabled2_nOCR As Boolean = False
    Dim Enabled2_KoNC As Boolean = False

    If UnitConversions.ShowFootnotes = False Then
      Exit Sub
    End If

    ' The local SoilType flag is not the layer field. It takes the slot-0 value only for layers
    ' whose stored SoilType equals slot 0; other layers keep False.
    If _layers(SelectLayer).SoilType = BinaryResources.GetInt(0) Then
      SoilType = (BinaryResources.GetInt(0) <> 0)
    End If

    ' Indices 0 and 4 share a layout, and 1 and 2 differ only in that 2 also sets the nOCR flag.
    ' Index 3 switches the E, atmosphere and Eur sections to slot 1 and OcrSection to slot 0. Any
    ' other index, including -1, matches no case and leaves every flag False.
    Select Case SelectIndex
      Case 0, 4
        FrcvLabel.Text = ChrW(945)

        ETextBox.Enabled = (BinaryResources.GetInt(0) <> 0)
        AtmSection.Enabled = (BinaryResources.GetInt(0) <> 0)
        EurSection.Enabled = (BinaryResources.GetInt(0) <> 0)

        OcrSection.Enabled = (BinaryResources.GetInt(1) <> 0)
        InputBox14.Enabled = (BinaryResources.GetInt(1) <> 0)
        InputBox15.Enabled = (BinaryResources.GetInt(1) <> 0)
        MoistureBox.Enabled = (BinaryResources.GetInt(1) <> 0)
        AtmValueBox.Enabled = (BinaryResources.GetInt(1) <> 0)

        Enabled2_KoNC = (BinaryResources.GetInt(0) <> 0)

      Case 1
        FrcvLabel.Text = ChrW(956)

        ETextBox.Enabled = (BinaryResources.GetInt(0) <> 0)
        AtmSection.Enabled = (BinaryResources.GetInt(0) <> 0)
        EurSection.Enabled = (BinaryResources.GetInt(0) <> 0)

        OcrSection.Enabled = (BinaryResources.GetInt(1) <> 0)
        InputBox14.Enabled = (BinaryResources.GetInt(0) <> 0)
        InputBox15.Enabled = (BinaryResources.GetInt(0) <> 0)
        MoistureBox.Enabled = (BinaryResources.GetInt(0) <> 0)
        AtmValueBox.Enabled = (BinaryResources.GetInt(0) <> 0)

        Enabled2_KoNC = (BinaryResources.GetInt(0) <> 0)

      Case 2
        FrcvLabel.Text = ChrW(956)

        ETextBox.Enabled = (BinaryResources.GetInt(0) <> 0)
        AtmSection.Enabled = (BinaryResources.GetInt(0) <> 0)
        EurSection.Enabled = (BinaryResources.GetInt(0) <> 0)

        OcrSection.Enabled = (BinaryResources.GetInt(1) <> 0)
        InputBox14.Enabled = (BinaryResources.GetInt(0) <> 0)
        InputBox15.Enabled = (BinaryResources.GetInt(0) <> 0)
        MoistureBox.Enabled = (BinaryResources.GetInt(0) <> 0)
        AtmValueBox.Enabled = (BinaryResources.GetInt(0) <> 0)

        Enabled2_KoNC = (BinaryResources.GetInt(0) <> 0)
        Enabled2_nOCR = (BinaryResources.GetInt(0) <> 0)

      Case 3
        FrcvLabel.Text = ChrW(956)

        ETextBox.Enabled = (BinaryResources.GetInt(1) <> 0)
        AtmSection.Enabled = (BinaryResources.GetInt(1) <> 0)
        EurSection.Enabled = (BinaryResources.GetInt(1) <> 0)

        OcrSection.Enabled = (BinaryResources.GetInt(0) <> 0)

        Enabled2_Kwo = (BinaryResources.GetInt(0) <> 0)

    End Select

    ' Both flags are reassigned from slot 1 after the Select, so ClayGroup and OcrSection end from
    ' slot 1 whatever index was chosen. Only Enabled2_KoNC and Enabled2_nOCR carry the branch
    ' result forward.
    Enabled2_Kwo = (BinaryResources.GetInt(1) <> 0)
    SoilType = (BinaryResources.GetInt(1) <> 0)

    ' The states set inside the Select for AtmSection, EurSection, ClayGroup and OcrSection are
    ' replaced from here on. For example, with index 3 Enabled2_KoNC stays False, so AtmSection
    ' ends disabled and hidden.
    AtmSection.Enabled = Enabled2_KoNC
    EurSection.Enabled = (BinaryResources.GetInt(0) <> 0)

    EurSection.Visible = (BinaryResources.GetInt(0) <> 0)

    ClayGroup.Enabled = SoilType
    OcrSection.Enabled = Enabled2_Kwo

    ' LimitsGroup can only become visible through case 2, the one branch that sets Enabled2_nOCR.
    LimitsGroup.Visible = Enabled2_nOCR

    AtmSection.Visible = Enabled2_KoNC
    EurSection.Visible = (BinaryResources.GetInt(0) <> 0)

    ClayGroup.Visible = SoilType
    OcrSection.Visible = Enabled2_Kwo

  End Sub
  ''' <summary>
  ''' Validated runs only when Validating was not cancelled. The sender is typed Object, so
  ''' SelectedIndex is resolved by late binding at run time and stored as the layer's Rankine active
  ''' coefficient. The Validated handlers below follow the same pattern, each into its own field.
  ''' </summary>
  Private Sub TXT_KaP_Validated(ByVal a As Object, ByVal b As EventArgs) Handles KaPText.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).RankineActiveCoefficient = a.SelectedIndex

  End Sub
  ''' <summary>
  ''' ValidatePositiveNumber signals rejection by throwing. The exception's message is shown beside
  ''' the control, and Cancel is set from slot 0; when that is True, focus stays in the box and
  ''' Validated does not fire.
  ''' </summary>
  Private Sub TXT_KaP_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles KaPText.Validating
    Try
      UnitConversions.ValidatePositiveNumber(a)
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_KpP_Validated(ByVal a As Object, ByVal b As EventArgs) Handles KpPText.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).RankinePassiveCoefficient = a.SelectedIndex

  End Sub
  Private Sub TXT_KpP_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles KpPText.Validating
    Try
      UnitConversions.ValidatePositiveNumber(a)
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_KaCV_Validated(ByVal a As Object, ByVal b As EventArgs) Handles KaCvText.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).ActiveCoefficientCv = a.SelectedIndex

  End Sub
  Private Sub TXT_KaCV_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles KaCvText.Validating
    Try
      UnitConversions.ValidatePositiveNumber(a)
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_KpCV_Validated(ByVal a As Object, ByVal b As EventArgs) Handles KpCvText.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).PassiveCoefficientCv = a.SelectedIndex

  End Sub
  Private Sub TXT_KpCV_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles KpCvText.Validating
    Try
      UnitConversions.ValidatePositiveNumber(a)
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_ah_Validated(ByVal a As Object, ByVal b As EventArgs) Handles InputBox14.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
    _layers(SelectIndex).Coefh = a.SelectedIndex

  End Sub
  ''' <summary>
  ''' CDbl throws on text that is not a number, so non-numeric input reports the conversion message.
  ''' A number below double slot 8 reports the decoded range message instead, and both reach the
  ''' same Catch.
  ''' </summary>
  Private Sub TXT_ah_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles InputBox14.Validating
    Try
      If CDbl(a.Text()) < BinaryResources.GetDouble(8) Then
        Throw New Exception(TextDecoder.Decode("", 60928))
      End If
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_av_Validated(ByVal a As Object, ByVal b As EventArgs) Handles InputBox15.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)
    _layers(SelectIndex).Coefv = a.SelectedIndex

  End Sub
  ''' <summary>
  ''' Unlike the ah box, ValidateNumber runs first, so its failure message takes precedence over the
  ''' lower-bound check against double slot 8.
  ''' </summary>
  Private Sub TXT_av_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles InputBox15.Validating
    Try
      UnitConversions.ValidateNumber(a)
      If CDbl(a.Text()) < BinaryResources.GetDouble(8) Then
        Throw New Exception(TextDecoder.Decode("", 60062))
      End If

    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  ''' <summary>
  ''' Storing any Kwu other than double slot 8 also resets the layer's Eu to that value and writes
  ''' integer slot 1 into EurTextBox, so a new Kwu overrides any Eu entered earlier.
  ''' </summary>
  Private Sub TXT_Kwu_Validated(ByVal a As Object, ByVal b As EventArgs) Handles KwuText.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).Kwu = a.SelectedIndex
    If _layers(SelectIndex).Kwu <> BinaryResources.GetDouble(8) Then
      _layers(SelectIndex).Eu = BinaryResources.GetDouble(8)
      EurTextBox.Text = CStr(BinaryResources.GetInt(1))
    End If

  End Sub
  Private Sub TXT_Kwu_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles KwuText.Validating
    Try
      UnitConversions.ValidatePositiveNumber(a)
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_KoNC_Validated(ByVal a As Object, ByVal b As EventArgs) Handles KoNcText.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).KoNormallyConsolidated = a.SelectedIndex

  End Sub
  Private Sub TXT_KoNC_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles KoNcText.Validating
    Try
      UnitConversions.ValidatePositiveNumber(a)
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_nOCR_Validated(ByVal a As Object, ByVal b As EventArgs) Handles NOcrText.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).NormalisedOcr = a.SelectedIndex

  End Sub
  Private Sub TXT_nOCR_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles NOcrText.Validating
    Try
      UnitConversions.ValidatePositiveNumber(a)
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

  Private Sub TXT_MinSH_Validated(ByVal a As Object, ByVal b As EventArgs) Handles MinShTextBox.Validated
    InputErrors.SetError(a, "")
    Dim mF As String = a.Tag
    Dim SelectIndex As Int32 = LayerListBox.SelectedIndex + BinaryResources.GetInt(0)

    _layers(SelectIndex).MinSh = a.SelectedIndex

  End Sub
  ''' <summary>
  ''' Uses the same bound as the ah box: a CDbl failure or a value below double slot 8 both cancel
  ''' through the Catch, each with its own message.
  ''' </summary>
  Private Sub TXT_MinSH_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles MinShTextBox.Validating
    Try
      If CDbl(a.Text()) < BinaryResources.GetDouble(8) Then
        Throw New Exception(TextDecoder.Decode("", 63321))
      End If
    Catch ex As Exception
      b.Cancel = (BinaryResources.GetInt(0) <> 0)
      InputErrors.SetError(a, ex.Message)
    End Try
  End Sub

End Class
