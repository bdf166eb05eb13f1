Imports System.ComponentModel
Imports System.Math

Partial Public Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form

#Region " EVENT: TXT_Fy_Validated, TXT_Fy_Validating"


    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Fy_Validated(ByVal a As Object, ByVal b As EventArgs)

        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.Name
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        ' YieldStrength is taken from the box text rather than from the rebar material table, and
        ' Fmax and Fall are then recomputed from it.
        _tiebacks(L).YieldStrength = a.text
        Try
            ' Fmax uses the ULT steel code yield of the section indexed by SelectedLoadCase; Fall
            ' uses the record's own AllSTR.
            _tiebacks(L).Fmax = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), NumericConstants.GetInt(3))
            _tiebacks(L).Fall = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(L).AllSTR), NumericConstants.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(L).Fmax
            FallTextBox.Text = _tiebacks(L).Fall
        Catch ex As Exception

        End Try

    End Sub
    Private Sub TXT_Fy_Validating(ByVal a As Object, ByVal b As CancelEventArgs)

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            ' Cancel keeps focus in the box and stops the Validated handler, so the record keeps
            ' its old value.
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region

#Region " EVENT: TXT_Fall_Validated,  TXT_Fall_Validating"


    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Fall_Validated(ByVal a As Object, ByVal b As EventArgs) Handles FallTextBox.Validated

        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.Name
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        ' The box text is stored in FallGEO; the comparison below uses the record's existing Fall
        ' and Fmax.
        _tiebacks(L).FallGEO = a.text
        Try
            ' Keeps Fmax at least as large as Fall. For example, Fall 120 with Fmax 100 raises
            ' Fmax to 120 and refreshes FallDisplayTextBox.
            If _tiebacks(L).Fall > _tiebacks(L).Fmax Then
                _tiebacks(L).Fmax = _tiebacks(L).Fall
                FallDisplayTextBox.Text = _tiebacks(L).Fmax
            End If

        Catch ex As Exception

        End Try

    End Sub
    Private Sub TXT_Fall_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles FallTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub


#End Region

#Region " EVENT: TXT_Fmax_Validated, TXT_Fmax_Validating"


    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Fmax_Validated(ByVal a As Object, ByVal b As EventArgs) Handles FmaxTextBox.Validated

        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.Name
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        ' FmaxTextBox.Validated is also handled by TXT_FmaxGEO_Validated, so one edit of this box
        ' sets Fmax here and FmaxGEO there.
        _tiebacks(L).Fmax = a.text
        Try
            ' When the new Fmax is below Fall, Fall is recalculated by TiebackFall from AllSTR and
            ' the new Fmax and shown in FallTextBox. Otherwise Fall is left unchanged.
            If _tiebacks(L).Fall > _tiebacks(L).Fmax Then
                _tiebacks(L).Fall = Math.Round(_tiebacks(L).TiebackFall(_tiebacks(L).AllSTR, _tiebacks(L).Fmax), NumericConstants.GetInt(3))
                FallTextBox.Text = _tiebacks(L).Fall
            End If
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Number check for FmaxTextBox. TXT_FmaxGEO_Validating runs the same check on the same event,
    ''' so a failure sets the same error twice.
    ''' </summary>
    Private Sub TXT_Fmax_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles FmaxTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region

#Region " EVENT: TXT_Pressure_Validated, TXT_Pressure_Validating"

    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Pressure_Validated(ByVal a As Object, ByVal b As EventArgs) Handles PressureTextBox.Validated

        Dim S As String


        Me.ErrorDisplay.SetError(a, "")

        S = a.text
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        Try
            ' The pressure is only stored; nothing here depends on it. A conversion failure is
            ' swallowed and the previous value stays.
            _tiebacks(L).Pressure = S
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_Pressure_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles PressureTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region

#Region " EVENT: CBX_Dstrand_Validated, CBX_Astrand_Validating"


    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub CBX_Dstrand_Validated(ByVal a As Object, ByVal b As EventArgs) Handles DstrandCombo.Validated


        Dim objName As String
        Dim L As Integer
        Dim S As Integer

        Me.ErrorDisplay.SetError(a, "")
        objName = a.name

        L = Me.TiebackList.SelectedIndex
        S = Me.DstrandCombo.SelectedIndex

        ' Reads the combo's text, not its selected index, so a typed value is accepted as long as
        ' it passed the number check.
        _tiebacks(L).Dstrand = a.text

        ' An inner diameter that is not smaller than the outer one is reset to GetDouble(8), and
        ' the box shows 0.
        If _tiebacks(L).Dinternal >= _tiebacks(L).Dstrand Then
            _tiebacks(L).Dinternal = NumericConstants.GetDouble(8)
            DinternalTextBox.Text = 0
        End If
        ' Strand area is GetDouble(10) times the difference of both diameters raised to
        ' GetDouble(11), divided by GetDouble(15). Afree then multiplies it by Nstrands and rounds
        ' to the project precision.
        _tiebacks(L).Astrand = NumericConstants.GetDouble(10) * (Pow(_tiebacks(L).Dstrand, NumericConstants.GetDouble(11)) - Pow(_tiebacks(L).Dinternal, NumericConstants.GetDouble(11))) / NumericConstants.GetDouble(15)
        _tiebacks(L).Afree = Math.Round(_tiebacks(L).Astrand * _tiebacks(L).Nstrands, CountryLookup.Project3D.GeneralInfo.Precision)
        AfreeTextBox.Text = _tiebacks(L).Afree

        ' Recomputes the section properties after the diameters change. IxxCopyTextBox receives
        ' Zxx, not Ixx.
        _tiebacks(L).Tieback_SetSxxZxxIxx(CountryLookup.GeneralInfo())


        SxxTextBox.Text = _tiebacks(L).Sxx
        IxxCopyTextBox.Text = _tiebacks(L).Zxx
        IxxTextBox.Text = _tiebacks(L).Ixx

        Try
            ' YieldStrength is reloaded from the first Ft entry of the rebar material, so a value
            ' typed in the yield box is overwritten whenever the diameter changes.
            _tiebacks(L).YieldStrength = CountryLookup.RebarSteel(_tiebacks(L).RebarMatIndex).Ft(0)
            _tiebacks(L).Fmax = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), NumericConstants.GetInt(3))
            _tiebacks(L).Fall = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(L).AllSTR), NumericConstants.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(L).Fmax
            FallTextBox.Text = _tiebacks(L).Fall
            ' Resets the bar selection to the first entry, but only when the strength
            ' recomputation above completed.
            BarNameCombo.SelectedIndex = 0
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Although named for Astrand, this handler is attached to DstrandCombo and applies the
    ''' positive-number check to the combo text.
    ''' </summary>
    Private Sub CBX_Astrand_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles DstrandCombo.Validating

        Dim S As Integer

        S = Me.DstrandCombo.SelectedIndex

        Try
            ValidatePositiveNumber(a)

        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region

#Region " EVENT: TXT_Dinternal_Validated, TXT_Dinternal_Validating"

    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Dinternal_Validated(ByVal a As Object, ByVal b As EventArgs) Handles DinternalTextBox.Validated

        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.name

        Dim L As Integer
        L = Me.TiebackList.SelectedIndex

        _tiebacks(L).Dinternal = a.text
        ' Only a strictly larger inner diameter pushes Dstrand up to Dinternal plus GetDouble(16).
        ' Equal values pass through unchanged, whereas the Dstrand handler resets them.
        If _tiebacks(L).Dinternal > _tiebacks(L).Dstrand Then
            _tiebacks(L).Dstrand = _tiebacks(L).Dinternal + NumericConstants.GetDouble(16)
            ' Setting the combo text does not run the combo's Validated handler; the area chain
            ' below is recomputed here instead.
            DstrandCombo.Text = _tiebacks(L).Dstrand
        End If
        ' Same area, free-area and section-property chain as in the Dstrand handler.
        _tiebacks(L).Astrand = NumericConstants.GetDouble(10) * (Pow(_tiebacks(L).Dstrand, NumericConstants.GetDouble(11)) - Pow(_tiebacks(L).Dinternal, NumericConstants.GetDouble(11))) / NumericConstants.GetDouble(15)
        _tiebacks(L).Afree = Math.Round(_tiebacks(L).Astrand * _tiebacks(L).Nstrands, CountryLookup.Project3D.GeneralInfo.Precision)
        AfreeTextBox.Text = _tiebacks(L).Afree
        _tiebacks(L).Tieback_SetSxxZxxIxx(CountryLookup.GeneralInfo())

        SxxTextBox.Text = _tiebacks(L).Sxx
        IxxCopyTextBox.Text = _tiebacks(L).Zxx
        IxxTextBox.Text = _tiebacks(L).Ixx
        Try
            _tiebacks(L).YieldStrength = CountryLookup.RebarSteel(_tiebacks(L).RebarMatIndex).Ft(0)
            _tiebacks(L).Fmax = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), NumericConstants.GetInt(3))
            _tiebacks(L).Fall = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(L).AllSTR), NumericConstants.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(L).Fmax
            FallTextBox.Text = _tiebacks(L).Fall

        Catch ex As Exception

        End Try



    End Sub
    Private Sub TXT_Dinternal_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles DinternalTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub


#End Region

#Region " EVENT: TXT_Nstrands_Validated, TXT_Nstrands_Validating"

    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Nstrands_Validated(ByVal a As Object, ByVal b As EventArgs) Handles StrandCountBox.Validated, NstrandsTextBox.Validated


        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.Name

        Dim L As Integer
        L = Me.TiebackList.SelectedIndex

        ' Int drops the fraction, so 3.7 becomes 3 before it is stored. Negatives were already
        ' rejected by the Validating check.
        a.Text = Int(a.Text)

        _tiebacks(L).Nstrands = a.text
        ' Uses the stored Astrand and rounds to GetInt(17) places, instead of the project
        ' precision used by the diameter handlers.
        _tiebacks(L).Afree = Math.Round(_tiebacks(L).Astrand * _tiebacks(L).Nstrands, NumericConstants.GetInt(17))
        AfreeTextBox.Text = _tiebacks(L).Afree
        Try
            ' As in the diameter handlers, YieldStrength is reloaded from the rebar table before
            ' Fmax and Fall are recomputed.
            _tiebacks(L).YieldStrength = CountryLookup.RebarSteel(_tiebacks(L).RebarMatIndex).Ft(0)
            _tiebacks(L).Fmax = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), NumericConstants.GetInt(3))
            _tiebacks(L).Fall = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(L).AllSTR), NumericConstants.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(L).Fmax
            FallTextBox.Text = _tiebacks(L).Fall
        Catch

        End Try
        Try

            ' Both count boxes share this handler and are set to the stored count here, so they
            ' show the same whole number after either one is edited.
            NstrandsTextBox.Text = _tiebacks(L).Nstrands
            StrandCountBox.Text = _tiebacks(L).Nstrands
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Shared check for both count boxes. Fractions pass here and are dropped in the Validated
    ''' handler.
    ''' </summary>
    Private Sub TXT_Nstrands_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles StrandCountBox.Validating, NstrandsTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region

#Region " EVENT: TXT_Efree_Validated, TXT_Efree_Validating"

    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Efree_Validated(ByVal a As Object, ByVal b As EventArgs) Handles EfreeTextBox.Validated

        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.name
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        ' Stores the modulus and recomputes Fmax and Fall without refreshing YieldStrength.
        _tiebacks(L).Efree = a.text
        Try
            _tiebacks(L).Fmax = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), NumericConstants.GetInt(3))
            _tiebacks(L).Fall = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(L).AllSTR), NumericConstants.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(L).Fmax
            FallTextBox.Text = _tiebacks(L).Fall
        Catch ex As Exception

        End Try

    End Sub
    Private Sub TXT_Efree_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles EfreeTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region


#Region " EVENT: TXT_Efix_Validated, TXT_Efix_Validating"

    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_Efix_Validated(ByVal a As Object, ByVal b As EventArgs) Handles EfixTextBox.Validated

        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.name
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        ' Same recomputation as in the Efree handler, driven by the new Efix.
        _tiebacks(L).Efix = a.text
        Try
            _tiebacks(L).Fmax = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), NumericConstants.GetInt(3))
            _tiebacks(L).Fall = Math.Round(_tiebacks(L).TiebackFmax(CountryLookup.GeneralInfo(), _tiebacks(L).AllSTR), NumericConstants.GetInt(3))
            FallDisplayTextBox.Text = _tiebacks(L).Fmax
            FallTextBox.Text = _tiebacks(L).Fall
        Catch ex As Exception

        End Try


    End Sub
    Private Sub TXT_Efix_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles EfixTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region

#Region " EVENT: BTN_FixColor_Click, BTN_FreeColor_Click"

    ''' <summary>
    ''' Lets the user pick this button's colour and stores it as FixColor of the selected record.
    ''' </summary>
    Private Sub BTN_FixColor_Click(ByVal a As Object, ByVal b As EventArgs) Handles FixColorButton.Click

        Dim NewColor As New System.Windows.Forms.ColorDialog()
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        ' AllowFullOpen False limits the dialog to the basic palette. The starting colour is the
        ' button's current BackColor.
        NewColor.AllowFullOpen = False
        NewColor.ShowHelp = True
        NewColor.Color = Me.FixColorButton.BackColor
        ' Show the color dialog.
        NewColor.ShowDialog()

        ' Set the button's background color to the color the user chose
        ' from the color dialog.
        Me.FixColorButton.BackColor = NewColor.Color
        ' The dialog result is not checked. After Cancel the dialog still holds the preset colour,
        ' so the button and the record keep their previous colour.
        _tiebacks(L).FixColor = Me.FixColorButton.BackColor

    End Sub
    Private Sub BTN_FreeColor_Click(ByVal a As Object, ByVal b As EventArgs) Handles FreeColorButton.Click


        Dim NewColor As New System.Windows.Forms.ColorDialog()
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex


        NewColor.AllowFullOpen = False
        NewColor.ShowHelp = True
        NewColor.Color = Me.FreeColorButton.BackColor
        ' Show the color dialog.
        NewColor.ShowDialog()

        ' Set the button's background color to the color the user chose
        ' from the color dialog.
        Me.FreeColorButton.BackColor = NewColor.Color
        ' The FreeColorButton choice is saved as StrandColor; Cancel behaves as in the fix-colour
        ' handler.
        _tiebacks(L).StrandColor = Me.FreeColorButton.BackColor

    End Sub

#End Region


    Private Sub LST_Tiebacks_SelectedIndexChanged(ByVal a As Object, ByVal b As EventArgs)
        Dim L As Integer
        L = TiebackList.SelectedIndex
        ' SelectedIndex is -1 when nothing is selected, so UpdateTBform refills the form only for
        ' a real entry.
        If L < 0 Then Exit Sub


        UpdateTBform(_tiebacks(L))

    End Sub


#Region " EVENT: TXT_FallGEO_Validated, TXT_FallGEO_Validating"


    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_FallGEO_Validated(ByVal a As Object, ByVal b As EventArgs) Handles FallGeoTextBox.Validated


        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.Name
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        ' Stores the box text as FallGEO before adjusting the Fmax box.
        _tiebacks(L).FallGEO = a.text
        Try
            Dim fmx As Double
            fmx = FmaxTextBox.Text
            ' Keeps the Fmax box at least FallGEO. For example, FallGEO 120 with 100 in
            ' FmaxTextBox writes 120. Non-numeric text in that box makes the conversion throw, and
            ' nothing changes.
            fmx = Math.Max(_tiebacks(L).FallGEO, fmx)
            ' Only the text changes. The record's Fmax and FmaxGEO follow only when FmaxTextBox
            ' itself is validated.
            FmaxTextBox.Text = fmx

        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' FallGEO must be a non-negative number before the Fmax box is adjusted.
    ''' </summary>
    Private Sub TXT_FallGEO_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles FallGeoTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region

#Region " EVENT: TXT_FmaxGEO_Validated, TXT_FmaxGEO_Validating"


    ''' <summary>
    ''' Applies the edited value after validation.
    ''' </summary>
    Private Sub TXT_FmaxGEO_Validated(ByVal a As Object, ByVal b As EventArgs) Handles FmaxTextBox.Validated


        Dim objName As String

        Me.ErrorDisplay.SetError(a, "")
        objName = a.Name
        Dim L As Integer

        L = Me.TiebackList.SelectedIndex

        _tiebacks(L).FmaxGEO = a.text
        Try

            Dim fmn As Double
            fmn = FallGeoTextBox.Text
            ' Caps the FallGEO box at FmaxGEO. For example, FmaxGEO 80 with 100 in FallGeoTextBox
            ' writes 80, while FmaxGEO 150 leaves 100.
            fmn = Math.Min(_tiebacks(L).FmaxGEO, fmn)
            ' Setting the text raises no validation, so the record's FallGEO is updated only when
            ' that box is validated.
            FallGeoTextBox.Text = fmn

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' A second Validating handler on FmaxTextBox that repeats the check of TXT_Fmax_Validating.
    ''' </summary>
    Private Sub TXT_FmaxGEO_Validating(ByVal a As Object, ByVal b As CancelEventArgs) Handles FmaxTextBox.Validating

        Try
            ValidatePositiveNumber(a)
        Catch ex As Exception
            b.Cancel = True
            Me.ErrorDisplay.SetError(a, ex.Message)
        End Try

    End Sub

#End Region


End Class
