Imports System.ComponentModel

Partial Public Class SoilData
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' These Validating handlers parse and store in one step: GetTextBox receives the box, 0.0,
    ''' True and the selected layer's field. Any exception it raises cancels the focus change and
    ''' shows its message.
    ''' </summary>
    Private Sub TXT_PLLIMT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PlLimitTextBox.Validating
        Try
            Dim j As Integer = LayerListBox.SelectedIndex + 1
            UnitConversions.GetTextBox(sender, 0.0#, True, _layers(j).PLlimit, False)
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Validated only clears the error mark, because the value was already stored during
    ''' Validating.
    ''' </summary>
    Private Sub TXT_LLIMIT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles LowerLimitBox.Validated
        InputErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_LLIMT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles LowerLimitBox.Validating
        Try
            Dim j As Integer = LayerListBox.SelectedIndex + 1
            UnitConversions.GetTextBox(sender, 0.0#, True, _layers(j).LLlimit, False)
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_PercentFines_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles PercentFinesTextBox.Validated
        InputErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_PercentFines_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles PercentFinesTextBox.Validating
        Try
            Dim j As Integer = LayerListBox.SelectedIndex + 1
            UnitConversions.GetTextBox(sender, 0.0#, True, _layers(j).PercentFines, False)
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_WellGradedPercent_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles WellGradedPercentTextBox.Validated
        InputErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_WellGradedPercent_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles WellGradedPercentTextBox.Validating
        Try
            Dim j As Integer = LayerListBox.SelectedIndex + 1
            UnitConversions.GetTextBox(sender, 0.0#, True, _layers(j).WellGradedPercent, False)
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    Private Sub TXT_RatioEside_Rock_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RatioEsideRockTextBox.Validated
        InputErrors.SetError(sender, "")
    End Sub
    Private Sub TXT_RatioEside_Rock_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RatioEsideRockTextBox.Validating
        Try
            Dim j As Integer = LayerListBox.SelectedIndex + 1
            UnitConversions.GetTextBox(sender, 0.0#, True, _layers(j).RatioErock_Side, False)
        Catch ex As Exception
            e.Cancel = True
            Me.InputErrors.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the project's layer array from the form's working list, creating one new SoilLayer2
    ''' per listed layer and filling it through CopyTo.
    ''' </summary>
    Public Sub GetSoils(ByVal i As Integer)
        Dim j As Integer = LayerListBox.Items.Count
        ' Resizes Sleeves to the listed layer count while keeping existing entries. Slots 1..count
        ' then mirror _layers(1..count), the same offset the list uses.
        EarthPressure.SoilLayer2.RedimPreserve(CountryLookup.Project3D.Sleeves, j)
        EarthPressure.LayerCount = j
        Dim i2 = EarthPressure.LayerCount
        For j = 1 To i2
            CountryLookup.Project3D.Sleeves(j) = New EarthPressure.SoilLayer2(False)
            _layers(j).CopyTo(CountryLookup.Project3D.Sleeves(j), True, False)
            ' Each copied layer has SetNextDBIDNegative called on it right after its data is
            ' copied.
            CountryLookup.Project3D.Sleeves(j).SetNextDBIDNegative()
        Next
        'for backward compatibility, some code still refers to Project3d.Soil(0)
        'just set to default value.
        If CountryLookup.Project3D.Sleeves(0) Is Nothing Then
            CountryLookup.Project3D.Sleeves(0) = New EarthPressure.SoilLayer2(False)
        End If
        ' Slot 0 takes the colour of slot 1, so at least one layer must be listed; the delete
        ' button refuses to remove the last one.
        CountryLookup.Project3D.Sleeves(0).Color = CountryLookup.Project3D.Sleeves(1).Color
    End Sub
    ''' <summary>
    ''' Appends a default layer at the end of _layers and keeps _indexList the same length by adding
    ''' -1 for it.
    ''' </summary>
    Private Sub BTNNewSoil_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles NewSoilButton.Click
        Dim i As Integer = _layers.Count - 1
        _layerCount2 = i + 1
        Dim j As Integer = _layerCount2
        _layers.Add(New EarthPressure.SoilLayer2(False))
        _indexList.Add(-1)
        ' j is the new layer's index in _layers. E.g. with three listed layers, _layers holds four
        ' entries before the add, so j becomes 4, the name gets suffix 4 and list position 3 is
        ' selected.
        j = _layers.Count - 1
        ' Defaults depend on the unit system: system 1 and systems 3 and above each have their own
        ' set. For unit system 2 neither block runs, and only the shared settings after End If
        ' apply.
        If CountryLookup.GeneralInfo().UnitSystem = 1 Then
            _layers(j).Name = FFname.Text & j
            _layers(j).FrictionAngle = 30.0#
            _layers(j).yAngle = 0.0#
            _layers(j).Cohesion = 0.0#
            _layers(j).UnitWeightTotal = 0.0#
            _layers(j).UnitWeightDry = 0.0#
            _layers(j).Color = GraphDrawing2.GetSystemColor(j)
            ' UseInVariation is inherited from the previous layer; j - 1 is at least 0, so an
            ' entry always exists there.
            _layers(j).UseInVariation = _layers(j - 1).UseInVariation
            _layers(j).SoilType = 0
            _layers(j).ShearStiffnessX = 1.0#
            _layers(j).ShearStiffnessZ = 1.0#
            _layers(j).Model = 0
            _layers(j).IsDrained = True
            _layers(j).IsUndrained = False
            _layers(j).ElasticModulus = 1417364.0#
            _layers(j).EurRatio = 25000.0#
            _layers(j).ModulusExponent = 0.5#
            _layers(j).PoissonRatio = 0.3
            _layers(j).PoissonRatioUnload = 0.2
            _layers(j).Pref = 1.0#
            _layers(j).Eoed = 1417364.0#
            _layers(j).Cv = 5
            _layers(j).Ch = 1417364.0#
            _layers(j).Cc = 0.5#
            _layers(j).Cr = 0.05
            _layers(j).InitialVoidRatio = 0.5#
            _layers(j).kReese = 30.0#
            _layers(j).e50 = 0.0#
            _layers(j).InterfaceFriction = 0.4#
            _layers(j).Kwu = 5000.0#
            _layers(j).RankineActiveCoefficient = 69566.65
            _layers(j).ActiveCoefficientCv = 69566.65
            _layers(j).RankinePassiveCoefficient = 25000
            _layers(j).PassiveCoefficientCv = 69566.65
        ElseIf CountryLookup.GeneralInfo().UnitSystem >= 3 Then
            _layers(j).Name = FFname.Text & j
            _layers(j).FrictionAngle = 30.0#
            _layers(j).yAngle = 0.0#
            _layers(j).Cohesion = 0.0#
            _layers(j).UnitWeightTotal = 119.8#
            _layers(j).UnitWeightDry = 157.7#
            _layers(j).Color = GraphDrawing2.GetSystemColor(j)
            _layers(j).UseInVariation = _layers(j - 1).UseInVariation
            _layers(j).SoilType = 0
            _layers(j).ShearStiffnessX = 1.0#
            _layers(j).ShearStiffnessZ = 1.0#
            _layers(j).Model = 0
            _layers(j).IsDrained = True
            _layers(j).IsUndrained = False
            _layers(j).ElasticModulus = 34000.0#
            _layers(j).EurRatio = 25000.0#
            _layers(j).ModulusExponent = 0.5#
            _layers(j).PoissonRatio = 0.3
            _layers(j).PoissonRatioUnload = 0.2
            _layers(j).Pref = 1.0#
            _layers(j).Eoed = 34000.0#
            _layers(j).Cv = 5000.0#
            _layers(j).Ch = 30.0#
            _layers(j).Cc = 0.5#
            _layers(j).Cr = 0.05
            _layers(j).InitialVoidRatio = 0.5#
            _layers(j).kReese = 5000.0#
            _layers(j).e50 = 0.0#
            _layers(j).InterfaceFriction = 5
            _layers(j).Kwu = 30.0#
            _layers(j).RankineActiveCoefficient = 69566.65
            _layers(j).ActiveCoefficientCv = 69566.65
            _layers(j).RankinePassiveCoefficient = 25000

            _layers(j).PassiveCoefficientCv = 69566.65

            ' Above system 3, the defaults just written are converted with a convertor built from
            ' material table entries 1 and UnitSystem - 1.
            If CountryLookup.GeneralInfo().UnitSystem > 3 Then
                Dim conv As UnitConversions.UnitConversion = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(1), UnitConversions.MaterialTable(CountryLookup.GeneralInfo().UnitSystem - 1))
                EarthPressure.ModifyUnits_Soil(_layers(j), conv, True)
            End If
        End If

        _layers(j).KoNormallyConsolidated = 0.5
        _layers(j).NormalisedOcr = 1.0#
        _layers(j).nHammer = 35
        ' Shared tail: fixed Ko, OCR and hammer values, eRF 30 and rF 1 (inside the ranges their
        ' validators accept), plus the constant-volume angle and peak ratio copied from the
        ' previous layer.
        _layers(j).ConstantVolumeFrictionAngle = _layers(j - 1).ConstantVolumeFrictionAngle
        _layers(j).FRpeak = _layers(j - 1).FRpeak
        _layers(j).eRF = 30.0#
        _layers(j).rF = 1.0#
        LayerListBox.Items.Add(_layers(j).Name)
        ' Selecting the new item raises SelectedIndexChanged, which loads the new layer into the
        ' panel.
        LayerListBox.SelectedIndex = j - 1
    End Sub
    ''' <summary>
    ''' Duplicates the selected layer through Clone, gives the copy a fresh tag and a name ending in
    ''' "_Coll", and appends it at the end rather than next to its source.
    ''' </summary>
    Private Sub BTN_Clone_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloneButton.Click
        Dim j As Integer = LayerListBox.SelectedIndex + 1
        _layerCount2 = j + 1
        Dim i As Integer
        i = _layerCount2
        Dim newSoils = New EarthPressure.SoilLayer2(False)
        j = LayerListBox.SelectedIndex + 1
        Dim source = _layers(j)
        newSoils = source.Clone(False, False)

        newSoils.TAG = EarthPressure.SoilLayer2.GetNextTag()
        newSoils.Name = newSoils.Name & "_Coll"
        _layers.Add(newSoils)
        _indexList.Add(-1)
        j = _layers.Count - 1
        LayerListBox.Items.Add(_layers(j).Name)
        LayerListBox.SelectedIndex = j - 1
    End Sub
    ''' <summary>
    ''' Asks for confirmation using resource strings, then removes the list item and the matching
    ''' _layers and _indexList entries one position further on.
    ''' </summary>
    Private Sub BTNdeleteSoil_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeleteSoilButton.Click
        Dim i = LayerListBox.SelectedIndex
        Dim j = MsgBox(My.Resources.lm005, MsgBoxStyle.YesNo, My.Resources.lm006)
        _layerCount2 = _layers.Count - 1
        ' _layerCount2 here is the number of listed layers, so the last remaining layer cannot be
        ' deleted. Both conditions are evaluated, since And does not short-circuit.
        If _layerCount2 > 1 And j = vbYes Then
            LayerListBox.Items.RemoveAt(i)
            _layers.RemoveAt(i + 1)
            _indexList.RemoveAt(i + 1)
            _layerCount2 -= 1
            ' Keeps the selection at the same position, or on the new last item; e.g. deleting
            ' position 2 of three leaves two layers and selects position 1.
            LayerListBox.SelectedIndex = System.Math.Min(i, _layerCount2 - 1)
        End If
    End Sub
    Private Sub BTNColor_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim colDlg As New ColorDialog
        Dim j As Integer = LayerListBox.SelectedIndex + 1
        colDlg.AllowFullOpen = False
        colDlg.ShowHelp = True
        colDlg.Color = ColorButton.BackColor
        ' The dialog result is not checked; whatever colour the dialog holds afterwards is applied
        ' to the button and the layer.
        colDlg.ShowDialog()
        ColorButton.BackColor = colDlg.Color
        _layers(j).Color = ColorButton.BackColor
    End Sub
    ''' <summary>
    ''' Mirrors the checkbox into the selected layer's UseInVariation flag.
    ''' </summary>
    Private Sub CHKvary_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim j As Integer = LayerListBox.SelectedIndex + 1
        If sender.Checked = True Then
            _layers(j).UseInVariation = True
        Else
            _layers(j).UseInVariation = False
        End If
    End Sub
    ''' <summary>
    ''' Fills the panel controls from _layers(index), where index is already the _layers position
    ''' rather than the list position.
    ''' </summary>
    Private Sub UpdateIndexToSoils(ByVal index As Integer)
        ' Because the Catch is empty, an exception on any assignment silently stops the remaining
        ' controls from being filled.
        Try
            SoilTypeComboBox.SelectedIndex = _layers(index).SoilType
            NameTextBox.Text = _layers(index).Name
            CTextBox.Text = _layers(index).Cohesion
            InputBox18.Text = _layers(index).UndrainedShearStrength
            DefaultValueText.Text = _layers(index).FrictionAngle
            AngleTextBox.Text = _layers(index).yAngle
            GdTextBox.Text = _layers(index).UnitWeightDry
            GtTextBox.Text = _layers(index).UnitWeightTotal
            ColorButton.BackColor = _layers(index).Color
            UseVariationCheck.Checked = _layers(index).UseInVariation
            KxBox.Text = _layers(index).ShearStiffnessX
            KyBox.Text = _layers(index).ShearStiffnessZ
            ModelCombo.SelectedIndex = _layers(index).Model
            ' The radio reflects IsUndrained only; IsDrained is not read, which relies on
            ' CHK_U_Validated keeping the two flags opposite.
            If _layers(index).IsUndrained Then
                UndrainedRadio.Checked = True
            Else
                UndrainedRadio.Checked = False
            End If
            ETextBox.Text = _layers(index).ElasticModulus
            ErTextBox.Text = _layers(index).EurRatio
            EoedTextBox.Text = _layers(index).Eoed
            InputBox05.Text = _layers(index).PoissonRatio
            VurBox.Text = _layers(index).PoissonRatioUnload
            MoistureBox.Text = _layers(index).ModulusExponent
            CcTextBox.Text = _layers(index).Cc
            CrTextBox.Text = _layers(index).Cr
            CvTextBox.Text = _layers(index).Cv
            ChTextBox.Text = _layers(index).Ch
            KReeseTextBox.Text = _layers(index).kReese
            E50Box.Text = _layers(index).e50
            BaseValueBox.Text = _layers(index).InterfaceFriction
            InputBox13.Text = _layers(index).Kwu
            AtmValueBox.Text = _layers(index).Pref
            NsptTextBox.Text = _layers(index).nSPT
            QnkBox.Text = _layers(index).qNK
            QsBox.Text = _layers(index).qS
            QcBox.Text = _layers(index).qC
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Translates the list position to the _layers index before loading the panel. With no
    ''' selection (-1) this passes 0, the slot not shown in the list.
    ''' </summary>
    Private Sub SoilsList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LayerListBox.SelectedIndexChanged
        Dim i = LayerListBox.SelectedIndex
        i += 1
        TransferSoiltoPanel(i)
    End Sub
End Class
