Partial Public Class FRM_Tiebacks
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only when both FyComboBox and the tieback list have a selection. The combo text is
    ''' stored as the selected tieback's yield strength. Both capacities are then recomputed through
    ''' TiebackFmax: Fmax from the yield of the support steel code of the design section at
    ''' UnitConversions.SelectedLoadCase, and Fall from the tieback's own AllSTR, each rounded to
    ''' three decimals.
    ''' </summary>
    Private Sub TXT_fy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FyComboBox.SelectedIndexChanged
        Dim MatIndex As Integer = FyComboBox.SelectedIndex
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        If MatIndex >= 0 And GroupIndex >= 0 Then
            Dim FyTxt As String = sender.Text

            Try

                ' The implicit String-to-Double conversion throws on non-numeric text, and the
                ' empty Catch then leaves YieldStrength, Fmax, Fall and both text boxes unchanged.
                Dim tempFy As Double = sender.Text
                _tiebacks(GroupIndex).YieldStrength = tempFy

                _tiebacks(GroupIndex).Fmax = Math.Round(_tiebacks(GroupIndex).TiebackFmax(CountryLookup.GeneralInfo, SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), 3)
                _tiebacks(GroupIndex).Fall = Math.Round(_tiebacks(GroupIndex).TiebackFmax(CountryLookup.GeneralInfo, _tiebacks(GroupIndex).AllSTR), 3)

                ' FallDisplayTextBox shows Fmax while FallTextBox shows Fall. The strand, bar and
                ' rebar-material handlers repeat the same pair of assignments, so any change here
                ' must be made there too.
                FallDisplayTextBox.Text = CStr(_tiebacks(GroupIndex).Fmax)
                FallTextBox.Text = CStr(_tiebacks(GroupIndex).Fall)

            Catch ex As Exception

            End Try

        End If

    End Sub

    ''' <summary>
    ''' Confirms the edit and hides the dialog. When results already exist the user is warned first;
    ''' the two branches differ only in the title text used for single-stage and multi-stage
    ''' projects.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        If UnitConversions.IsCalculated Then
            Dim result As Integer
            If UnitConversions.StageCount = 1 Then
                Dim Message As String = "" & ""
                Beep()
                result = MsgBox(Message, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & "Warning")
            Else
                Dim Message As String = "" & ""
                Beep()
                result = MsgBox(Message, MsgBoxStyle.OkCancel, UnitConversions.AppTitle & " - Warning")
            End If

            ' Accepting the warning sets GetValues and clears the calculated flags on the current
            ' section and on its current stage, so results are recomputed. Choosing Cancel leaves
            ' GetValues as it was, so the edits are kept only if it was already True.
            If result = MsgBoxResult.Ok Then
                GetValues = True
                CountryLookup.DesignSections(_sectionIndex).IsCalculated = False
                CountryLookup.DesignSections(_sectionIndex).Stages(CountryLookup.DesignSections(_sectionIndex).CurrentStage).IsCalculated = False
            End If
        Else
            GetValues = True
        End If

        ' Hiding ends the modal ShowDialog in the constructor, which then reads GetValues and
        ' disposes the form itself.
        Me.Hide()

    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelButton.Click

        ' With GetValues False the constructor skips GetTiebackValues, so every change made to the
        ' working array _tiebacks is discarded.
        GetValues = False


        Me.Hide()

    End Sub

    ''' <summary>
    ''' Commits the working array to CountryLookup.Project3D.Slots, resizing Slots to exactly the
    ''' same length, then repairs anchor references that may now point past the new end.
    ''' </summary>
    Private Sub GetTiebackValues()
        Dim n As Integer = _tiebacks.GetUpperBound(0)
        ReDim Preserve CountryLookup.Project3D.Slots(n)
        For i As Integer = 0 To n
            CountryLookup.Project3D.Slots(i) = _tiebacks(i)
        Next
        Try
            Dim c As Integer = CountryLookup.DesignSections().GetUpperBound(0)
            For sect As Integer = 0 To c
                ' The per-section Try lets a failing section be skipped while the remaining
                ' sections are still clamped.
                Try
                    Dim FC As Integer = CountryLookup.DesignSections(sect).Anchors3.Count - 1
                    For i As Integer = 0 To FC
                        If CountryLookup.DesignSections(sect).Anchors3(i).MyPile.Type = eObjType.TBPull Then
                            ' TBPull anchors hold an index into Slots, and Math.Min keeps it in
                            ' range after tiebacks were deleted. Example: with three tiebacks left
                            ' (n = 2), an anchor that referred to index 4 is moved to index 2, the
                            ' last tieback, while indexes 0 to 2 stay as they are.
                            CountryLookup.DesignSections(sect).Anchors3(i).MyPile.Index = Math.Min(CountryLookup.DesignSections(sect).Anchors3(i).MyPile.Index, n)

                        End If
                    Next
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Stores the chosen strand diameter on the selected tieback and derives its areas from it. An
    ''' internal diameter that is not smaller than the strand diameter is reset to 0, so the annulus
    ''' area below cannot come out zero or negative.
    ''' </summary>
    Private Sub CBX_Dstrand_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DstrandCombo.SelectedIndexChanged
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        Dim MatIndex As Integer = DstrandCombo.SelectedIndex
        If GroupIndex >= 0 Then
            If MatIndex >= 0 Then
                _tiebacks(GroupIndex).Dstrand = CDbl(DstrandCombo.Text)
                If _tiebacks(GroupIndex).Dinternal >= _tiebacks(GroupIndex).Dstrand Then
                    _tiebacks(GroupIndex).Dinternal = 0
                    DinternalTextBox.Text = 0
                End If
                ' Astrand = π/4·(Dstrand² − Dinternal²)/144, and Afree = Astrand·Nstrands rounded
                ' to six decimals. Example: Dstrand 0.6, Dinternal 0 and Nstrands 4 give
                ' π/4·0.36/144 ≈ 0.001963 and Afree ≈ 0.007854.
                _tiebacks(GroupIndex).Astrand = Math.PI / 4 * (_tiebacks(GroupIndex).Dstrand ^ 2 - _tiebacks(GroupIndex).Dinternal ^ 2) / 144
                _tiebacks(GroupIndex).Afree = Math.Round(_tiebacks(GroupIndex).Astrand * _tiebacks(GroupIndex).Nstrands, 6)

                AfreeTextBox.Text = CStr(_tiebacks(GroupIndex).Afree)

                Try

                    _tiebacks(GroupIndex).Fmax = Math.Round(_tiebacks(GroupIndex).TiebackFmax(CountryLookup.GeneralInfo, SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), 3)
                    _tiebacks(GroupIndex).Fall = Math.Round(_tiebacks(GroupIndex).TiebackFmax(CountryLookup.GeneralInfo, _tiebacks(GroupIndex).AllSTR), 3)
                    ' Tieback_SetSxxZxxIxx runs after the diameter and areas are set, so the Ixx
                    ' and Sxx boxes filled next reflect the new strand.
                    _tiebacks(GroupIndex).Tieback_SetSxxZxxIxx(CountryLookup.GeneralInfo)
                    IxxTextBox.Text = CStr(_tiebacks(GroupIndex).Ixx)
                    SxxTextBox.Text = CStr(_tiebacks(GroupIndex).Sxx)
                    IxxCopyTextBox.Text = CStr(_tiebacks(GroupIndex).Ixx)
                    FallDisplayTextBox.Text = CStr(_tiebacks(GroupIndex).Fmax)
                    FallTextBox.Text = CStr(_tiebacks(GroupIndex).Fall)
                    BarNameCombo.Text = "#6"
                Catch ex As Exception

                End Try

            End If
        End If
    End Sub

    ''' <summary>
    ''' The flag is stored on the selected tieback, and the FallGeo and Fmax inputs are editable
    ''' only while the box is checked.
    ''' </summary>
    Private Sub CHK_UserGeoCap_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UserGeoCapCheckBox.CheckedChanged
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        If UserGeoCapCheckBox.Checked Then
            _tiebacks(GroupIndex).UserGeoCap = True
            FallGeoTextBox.Enabled = True
            FmaxTextBox.Enabled = True
        Else
            _tiebacks(GroupIndex).UserGeoCap = False
            FallGeoTextBox.Enabled = False
            FmaxTextBox.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The flag is stored on the tieback, but the density text box is only shown or hidden; its
    ''' value is not read here.
    ''' </summary>
    Private Sub CHK_FRdens_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles FrDensityCheckBox.CheckedChanged
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        If FrDensityCheckBox.Checked Then
            _tiebacks(GroupIndex).UseDFR_mult = True
        Else
            _tiebacks(GroupIndex).UseDFR_mult = False
        End If

        DfrdensTextBox.Visible = FrDensityCheckBox.Checked

    End Sub


    ''' <summary>
    ''' Only the visibility of CdensTextBox follows the box; this handler writes no tieback field.
    ''' </summary>
    Private Sub CHK_Cdens_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CdensCheckBox.CheckedChanged
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        Dim IsChecked As Boolean = CdensCheckBox.Checked

        CdensTextBox.Visible = CdensCheckBox.Checked

    End Sub

    ''' <summary>
    ''' AdhesionPanel visibility tracks the check box; no tieback data changes here.
    ''' </summary>
    Private Sub CHK_UseAdhesion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseAdhesionCheckBox.CheckedChanged
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        Dim IsChecked As Boolean = UseAdhesionCheckBox.Checked

        AdhesionPanel.Visible = UseAdhesionCheckBox.Checked

    End Sub

    ''' <summary>
    ''' Pressure input and geotechnical input are mutually exclusive. Checking stores IsPressured,
    ''' disables GeoGroup and enables PressureTextBox; unchecking reverses all three.
    ''' </summary>
    Private Sub CHK_Pressure_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PressureCheckBox.CheckedChanged
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        If PressureCheckBox.Checked Then
            _tiebacks(GroupIndex).IsPressured = True
            GeoGroup.Enabled = False
            PressureTextBox.Enabled = True
        Else
            _tiebacks(GroupIndex).IsPressured = False
            GeoGroup.Enabled = True
            PressureTextBox.Enabled = False
        End If

    End Sub
    ''' <summary>
    ''' Applies a bar size to the selected tieback. Index 0 is the entry the constructor adds ahead
    ''' of the rebar sizes, so for it only the name is stored. From index 1 on, the bar's steel area
    ''' drives the strand geometry.
    ''' </summary>
    Private Sub CBX_Rtop_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles BarNameCombo.SelectedIndexChanged
        Dim GroupIndex As Integer = TiebackList.SelectedIndex
        Dim MatIndex As Integer = BarNameCombo.SelectedIndex
        Dim BarTxt As String = BarNameCombo.SelectedItem
        If MatIndex >= 0 And GroupIndex >= 0 Then

            If BarTxt = "" Then BarTxt = "#7" 'Set #7 as default


            _tiebacks(GroupIndex).BarName = BarTxt

            If MatIndex >= 1 Then
                ' RebarFrom looks the bar name up in CountryLookup.Rebars. The internal diameter
                ' is zeroed so that the area formula in the strand handler gives back the same
                ' SteelArea.
                Dim TiebackRebar As SlabDesign.Rebar = SlabDesign.RebarFrom(CountryLookup.Rebars, BarTxt)
                _tiebacks(GroupIndex).Dinternal = 0
                DinternalTextBox.Text = 0
                If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = eUnitSystem.US Then
                    _tiebacks(GroupIndex).Astrand = TiebackRebar.SteelArea
                    ' Dstrand inverts the strand handler's area formula with Dinternal 0:
                    ' sqrt(144·A/(π/4)). Example: SteelArea 0.001963 gives 144·0.001963 ≈ 0.2827,
                    ' divided by 0.7854 ≈ 0.36, square root 0.6. Afree is SteelArea times Nstrands
                    ' and is not rounded here.
                    _tiebacks(GroupIndex).Dstrand = Math.Round(Math.Sqrt(144 * TiebackRebar.SteelArea / (Math.PI / 4)), 6)
                    _tiebacks(GroupIndex).Afree = TiebackRebar.SteelArea * _tiebacks(GroupIndex).Nstrands
                End If
                ' This branch covers every unit system at or above SI and makes the same
                ' assignments as the US branch, so both unit families get identical geometry.
                If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem >= eUnitSystem.SI Then
                    Dim Units = CountryLookup.DesignSections(_sectionIndex).ProjectInfo
                    _tiebacks(GroupIndex).Astrand = TiebackRebar.SteelArea
                    _tiebacks(GroupIndex).Dstrand = Math.Round(Math.Sqrt(144 * TiebackRebar.SteelArea / (Math.PI / 4)), 6)
                    _tiebacks(GroupIndex).Afree = TiebackRebar.SteelArea * _tiebacks(GroupIndex).Nstrands
                End If
                Dim RebarTxt As String = sender.Text
                Try
                    ' The derived diameter and free area are written back to their controls before
                    ' the same Fmax/Fall pair as in the yield handler is recomputed.
                    DstrandCombo.Text = CStr(_tiebacks(GroupIndex).Dstrand)
                    AfreeTextBox.Text = CStr(_tiebacks(GroupIndex).Afree)
                    _tiebacks(GroupIndex).Fmax = Math.Round(_tiebacks(GroupIndex).TiebackFmax(CountryLookup.GeneralInfo, SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), 3)
                    _tiebacks(GroupIndex).Fall = Math.Round(_tiebacks(GroupIndex).TiebackFmax(CountryLookup.GeneralInfo, _tiebacks(GroupIndex).AllSTR), 3)

                    FallDisplayTextBox.Text = CStr(_tiebacks(GroupIndex).Fmax)
                    FallTextBox.Text = CStr(_tiebacks(GroupIndex).Fall)


                Catch ex As Exception

                End Try

            End If


        End If

    End Sub

    ''' <summary>
    ''' Stores the wire flag on the selected tieback. A negative selection is ignored and any error
    ''' is swallowed.
    ''' </summary>
    Private Sub CHK_UseWire_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles UseWireCheck.CheckedChanged
        Dim GroupIndex As Integer = -1
        Try
            GroupIndex = TiebackList.SelectedIndex
            If GroupIndex >= 0 Then
                _tiebacks(GroupIndex).UseWire = UseWireCheck.Checked

            End If
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Grows the array by one and copies the last entry into the new slot, so the new tieback
    ''' starts with the previous one's settings. Names are one-based: with two tiebacks (upper bound
    ''' 1) the new one sits at index 2 and is named "Tieback 3". Selecting it raises the list's
    ''' SelectedIndexChanged, which loads it into the form.
    ''' </summary>
    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NewButton.Click
        Try
            Dim i As Integer = _tiebacks.GetUpperBound(0)
            i += 1

            ReDim Preserve _tiebacks(i)

            _tiebacks(i) = _tiebacks(i - 1)

            _tiebacks(i).Name = "Tieback " & CStr(i + 1)

            TiebackList.Items.Add(_tiebacks(i).Name)
            TiebackList.SelectedIndex = i


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Refills both material combos from the project lists. The separate Try blocks let the rebar
    ''' list still be filled if filling the concrete list fails.
    ''' </summary>
    Private Sub UpdateMaterials1()

        Try
            MaterialRoutines.UpdateMaterialList(ConcreteMaterialCombo, CountryLookup.Project3D.Concrete)
        Catch ex As Exception

        End Try
        Try
            MaterialRoutines.UpdateMaterialList(RebarMaterialCombo, CountryLookup.Project3D.RebarSteel)
        Catch ex As Exception

        End Try

    End Sub


    ''' <summary>
    ''' Handles Validated, so it runs when the concrete combo is validated on losing focus, not on
    ''' every selection. Fc and E of the chosen concrete are displayed first. All four material
    ''' values are then read back from the text boxes into the selected tieback, so the new concrete
    ''' values are the ones stored.
    ''' </summary>
    Private Sub CBX_ConcMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConcreteMaterialCombo.Validated
        'Updates PileMat if concrete material is changed in Concrete tab
        Dim ConcInd As Integer = ConcreteMaterialCombo.SelectedIndex
        If ConcInd >= 0 Then

            Try

                Me.FcTextBox.Text = CStr(CountryLookup.Concrete(ConcInd).Fc)
                Me.EfixTextBox.Text = CStr(Math.Round(CountryLookup.Concrete(ConcInd).E, 3))
                Dim Tiebacktxt As String = sender.Text
                Dim pileNr As Integer = TiebackList.SelectedIndex
                _tiebacks(pileNr).ConcMatIndex = ConcInd
                ' CDbl throws on non-numeric text. The Catch then leaves the later fields in this
                ' group unassigned, while the earlier ones keep their new values.
                _tiebacks(pileNr).YieldStrength = CDbl(FyComboBox.Text)
                _tiebacks(pileNr).ConcreteStrength = CDbl(FcTextBox.Text)
                _tiebacks(pileNr).Efix = CDbl(EfixTextBox.Text)
                _tiebacks(pileNr).Efree = CDbl(EfreeTextBox.Text)


            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Validated counterpart for reinforcing steel. Ft(0) of the chosen steel goes into FyComboBox
    ''' and its E into EfreeTextBox. The same four values are then stored on the tieback, and Fmax
    ''' and Fall are recomputed.
    ''' </summary>
    Private Sub CBX_RebarMat_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RebarMaterialCombo.Validated
        'Updates PileMat if reinforcing steel material is changed in Reinforcing Steel tab
        Dim SteelInd As Integer = RebarMaterialCombo.SelectedIndex
        If SteelInd >= 0 Then

            Try

                FyComboBox.Text = CStr(CountryLookup.RebarSteel(SteelInd).Ft(0))
                EfreeTextBox.Text = CStr(Math.Round(CountryLookup.RebarSteel(SteelInd).E, 3))
                Dim Tiebacktxt As String = sender.Text
                Dim pileNr As Integer = TiebackList.SelectedIndex
                _tiebacks(pileNr).RebarMatIndex = SteelInd
                _tiebacks(pileNr).YieldStrength = CDbl(FyComboBox.Text)
                _tiebacks(pileNr).ConcreteStrength = CDbl(FcTextBox.Text)
                _tiebacks(pileNr).Efix = CDbl(EfixTextBox.Text)
                _tiebacks(pileNr).Efree = CDbl(EfreeTextBox.Text)

                Try

                    _tiebacks(pileNr).Fmax = Math.Round(_tiebacks(pileNr).TiebackFmax(CountryLookup.GeneralInfo, SteelCodes.CodeRecords(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).MySupportSteelCodeULT).Yield), 3)
                    _tiebacks(pileNr).Fall = Math.Round(_tiebacks(pileNr).TiebackFmax(CountryLookup.GeneralInfo, _tiebacks(pileNr).AllSTR), 3)

                    FallDisplayTextBox.Text = CStr(_tiebacks(pileNr).Fmax)
                    FallTextBox.Text = CStr(_tiebacks(pileNr).Fall)


                Catch ex As Exception

                End Try


            Catch ex As Exception

            End Try

        End If
    End Sub

    ''' <summary>
    ''' Runs on each selection change but only refreshes the Fc and E displays; the tieback itself
    ''' is updated in the Validated handler.
    ''' </summary>
    Private Sub CBX_ConcMat_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles ConcreteMaterialCombo.SelectedIndexChanged
        'Updates PileMat if concrete material is changed in Concrete tab
        Try


            Dim ConcInd As Integer = ConcreteMaterialCombo.SelectedIndex
            If ConcInd >= 0 Then

                FcTextBox.Text = CStr(CountryLookup.Concrete(ConcInd).Fc)
                EfixTextBox.Text = CStr(Math.Round(CountryLookup.Concrete(ConcInd).E, 3))
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only refreshes the yield text on each selection; the tieback is updated when the combo is
    ''' validated.
    ''' </summary>
    Private Sub CBX_RebarMat_SelectedIndexChanged_1(ByVal sender As Object, ByVal e As System.EventArgs) Handles RebarMaterialCombo.SelectedIndexChanged
        'Updates PileMat if reinforcing steel material is changed in Reinforcing Steel tab
        Try


            Dim SteelInd As Integer = RebarMaterialCombo.SelectedIndex
            If SteelInd >= 0 Then

                FyComboBox.Text = CStr(CountryLookup.RebarSteel(SteelInd).Ft(0))

            End If

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Deletes the selected tieback after a Yes answer. Nothing happens when only one tieback
    ''' exists (upper bound 0). Later entries shift down one place and the array shrinks, so
    ''' _tiebacks and the list items keep matching indexes. Example: with three tiebacks and the
    ''' first selected, entries 1 and 2 move to 0 and 1, the array shrinks to two, and the new last
    ''' item is selected.
    ''' </summary>
    Private Sub RBTN_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeleteButton.Click
        Try
            Dim N As Integer = TiebackList.SelectedIndex
            Dim i As Integer
            Dim FC As Integer = _tiebacks.GetUpperBound(0)
            If FC > 0 Then
                Dim result As Integer = MsgBox("" & "", MsgBoxStyle.YesNoCancel, "")
                If result <> MsgBoxResult.Yes Then Exit Sub
                If N = FC Then
                    FC -= 1
                    ReDim Preserve _tiebacks(FC)
                    TiebackList.Items.RemoveAt(N)
                    TiebackList.SelectedIndex = FC
                Else
                    For i = N To FC - 1
                        _tiebacks(i) = _tiebacks(i + 1)
                    Next
                    FC -= 1
                    ReDim Preserve _tiebacks(FC)
                    TiebackList.Items.RemoveAt(N)
                    TiebackList.SelectedIndex = FC
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Loads the selected tieback into the controls through UpdateTBform. A selection of -1 makes
    ''' the array access throw, which is caught and leaves the form as it was.
    ''' </summary>
    Private Sub LST_Tiebacks_SelectedIndexChanged_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TiebackList.SelectedIndexChanged
        Try
            Dim nn As Integer = TiebackList.SelectedIndex

            UpdateTBform(_tiebacks(nn))

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Form texts come from FormLocalizer; both constructors call this right after
    ''' InitializeComponent.
    ''' </summary>
    Private Sub InitFormLocale()
        Call FormLocalizer.InitFormLocale(Me)
    End Sub

    Private Sub FRM_Tiebacks_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

End Class
