Option Strict Off
Option Explicit On

Partial Public Class FRM_Tiebacks
    Inherits Form

    ''' <summary>
    ''' Reads sender.Value, a late-bound call allowed under Option Strict Off, so the control must
    ''' expose a Value property. The hard limit is RedLimitMaxBox; after that come soft bounds per
    ''' unit system, each offering a replacement.
    ''' </summary>
    Private Sub TXT_RED_LMin_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RedLMinBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim NewLmin As Double = sender.Value
            ' The box text is converted to Double implicitly; non-numeric text throws into the
            ' Catch and cancels validation.
            Dim componentL As Double = RedLimitMaxBox.Text
            Dim mst As String

            If NewLmin > componentL Then
                mst = "Reduced tendon length cannot exceed total tendon length"

                Beep()
                MsgBox(mst, , "Error")
                Throw New Exception(mst)
            End If

            Dim DFmax As Double
            Dim DFmin As Double
            Dim unites As String
            ' System 1 uses 40 to 50 in., and system 2 uses 1016 to 1270 mm, which is the same
            ' range times 25.4. Any other system leaves both bounds at 0.
            If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 1 Then
                DFmax = 50
                DFmin = 40
                unites = "in."
            End If
            If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 2 Then
                DFmax = 1270
                DFmin = 1016
                unites = "mm"
            End If
            ' For example, in system 1 an entry of 55 offers 50; Yes sets sender.Value to 50,
            ' while No keeps 55 and validation still passes.
            If NewLmin > DFmax Then
                mst = "Reduced tendon length cannot exceed 8 x nominal tendon diameter, " & DFmax & " " & unites & "."
                mst = mst & ControlChars.CrLf & "Change the reduced tendon length to " & DFmax & " " & unites & " ?"
                If MsgBox(mst, MsgBoxStyle.YesNo, "Warning!") = MsgBoxResult.Yes Then
                    sender.Value = DFmax
                End If
            End If

            ' Below the minimum, the user is offered DFmin; declining keeps the entry without an
            ' error.
            If NewLmin < DFmin Then
                mst = "Reduced tendon length should be at least " & DFmin & " " & unites & "."
                mst = mst & ControlChars.CrLf & "Change the reduced tendon length to " & DFmin & " " & unites & " ?"
                If MsgBox(mst, MsgBoxStyle.YesNo, "Warning!") = MsgBoxResult.Yes Then
                    sender.Value = DFmin
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Only clears the error marker; nothing from this box is stored on the tieback.
    ''' </summary>
    Private Sub TXT_RED_DL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RedDesignLoadBox.Validated
        Me.ErrorDisplay.SetError(sender, "")
        Dim strvarname As String = sender.Text
        'No component data here!
    End Sub

    ''' <summary>
    ''' The hard maximum is RedLimitMaxBox minus RedLMinBox. For example, 100 and 45 give 55, so an
    ''' entry of 60 is rejected with a beep and message.
    ''' </summary>
    Private Sub TXT_RED_DL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RedDesignLoadBox.Validating
        Try
            ValidatePositiveNumber(sender)
            Dim NewRDL As Double = sender.Value
            Dim componentL As Double = RedLimitMaxBox.Text
            Dim componentLmin As Double = RedLMinBox.Text
            Dim componentDL As Double = componentL - componentLmin
            Dim mst As String

            If NewRDL > componentDL Then
                mst = "Reduced bond length cannot exceed total bond length minus reduced tendon length, " & componentDL
                Beep()
                MsgBox(mst, , "Warning!")
                Throw New Exception(mst)
            End If

            Dim DFmax As Double
            Dim DFmin As Double
            Dim unites As String
            ' Soft bounds are 5 to 250 in. for system 1 and 0.6 to 2540 mm for system 2; other
            ' systems leave both at 0.
            If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 1 Then
                DFmax = 250
                DFmin = 5
                unites = "in."
            End If
            If CountryLookup.DesignSections(_sectionIndex).ProjectInfo.UnitSystem = 2 Then
                DFmax = 2540
                DFmin = 0.6
                unites = "mm"
            End If
            ' Above DFmax, Yes replaces the entry and No keeps it; neither cancels validation.
            If NewRDL > DFmax Then
                mst = "Reduced bond length cannot exceed 150 per bord length: " & DFmax & " " & unites & "."
                mst = mst & ControlChars.CrLf & "Change the reduced bond length to " & DFmax & " " & unites & " ?"
                If MsgBox(mst, MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    sender.Value = DFmax
                End If
            End If

            ' Below DFmin, Yes raises the entry to DFmin and No leaves it as typed.
            If NewRDL < DFmin Then
                mst = "Reduced bond length should be at least " & DFmin & " " & unites & "."
                mst = mst & ControlChars.CrLf & "Change the reduced bond length to " & DFmin & " " & unites & " ?"
                If MsgBox(mst, MsgBoxStyle.YesNo, "Confirm") = MsgBoxResult.Yes Then
                    sender.Value = DFmin
                End If
            End If

        Catch ex As Exception
            e.Cancel = True
            Me.ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores sender.Value as Ixx on the tieback selected in TiebackList.
    ''' </summary>
    Private Sub TXT_Ixx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IxxTextBox.Validated
        Me.ErrorDisplay.SetError(sender, "")
        Dim strvarname As String = sender.Text
        Dim i As Integer = TiebackList.SelectedIndex
        _tiebacks(i).Ixx = sender.Value
    End Sub

    ''' <summary>
    ''' Stores sender.Value as Sxx on the selected tieback.
    ''' </summary>
    Private Sub TXT_Sxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles SxxTextBox.Validated
        Me.ErrorDisplay.SetError(sender, "")
        Dim strvarname As String = sender.Text
        Dim i As Integer = TiebackList.SelectedIndex
        _tiebacks(i).Sxx = sender.Value
    End Sub

    ''' <summary>
    ''' IxxCopyTextBox feeds Zxx; UpdateTBform and GetTBform map the same box to Zxx.
    ''' </summary>
    Private Sub TXT_Zxx_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles IxxCopyTextBox.Validated
        Me.ErrorDisplay.SetError(sender, "")
        Dim strvarname As String = sender.Text
        Dim i As Integer = TiebackList.SelectedIndex
        _tiebacks(i).Zxx = sender.Value
    End Sub

    ''' <summary>
    ''' One handler validates all three section-property boxes with the positive-number check only.
    ''' </summary>
    Private Sub TXT_Ixx_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles IxxTextBox.Validating, IxxCopyTextBox.Validating, SxxTextBox.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorDisplay.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' For unit system 2 or higher, each FyComboBox item is multiplied in place by
    ''' MaterialTable(1).d and rounded to a whole number. DstrandCombo is refilled with 22 values
    ''' starting at 0.6 in steps of 0.1. Lower systems leave both lists unchanged.
    ''' </summary>
    Private Sub UpdateUnitLists(ByVal units As ProjectInfoHelper.ProjectInfo2)
        If units.UnitSystem >= 2 Then
            For q As Integer = 0 To FyComboBox.Items.Count - 1
                Dim v As Double = FyComboBox.Items(q)
                FyComboBox.Items(q) = Math.Round(v * UnitConversions.MaterialTable(1).d, 0)
            Next
            DstrandCombo.Items.Clear()
            For q As Integer = 0 To 21
                DstrandCombo.Items.Add(0.6 + (q * 0.1))
            Next
        End If
    End Sub
    ''' <summary>
    ''' Copies unit captions from the ProjectInfo2 fields onto the labels. Several labels share one
    ''' field, so each group of related inputs shows the same unit text.
    ''' </summary>
    Private Sub UpdateMyUnits(ByVal units As ProjectInfoHelper.ProjectInfo2)
        Dim vFY As String = units.Finish
        Dim vDST As String = units.Texture
        Dim vFIX As String = units.Solvent
        Dim vLEN As String = units.Hardener
        ' The base caption comes from TenthLabel.Tag, so repeated calls replace the suffix instead
        ' of appending to it.
        TenthLabel.Text = TenthLabel.Tag & " " & units.Grade & " SST/SBT:"
        SeventhLabel.Text = units.Finishing
        FifthLabel.Text = vDST
        FirstLabel.Text = vDST
        NinthLabel.Text = vFY
        SecondLabel.Text = vFY
        InternalCaption.Text = vFY
        FourteenthLabel.Text = units.Material
        ThirteenthLabel.Text = units.Material
        TwelfthLabel.Text = units.Material
        EleventhLabel.Text = units.Material
        EighthLabel.Text = vFIX
        FourthLabel.Text = vFIX
        SixthLabel.Text = vLEN
        ThirdLabel.Text = vLEN

        IxxCaption.Text = units.Primer
        SxxCaption.Text = units.Pattern
        ZxxCaption.Text = units.Pattern
    End Sub

    ''' <summary>
    ''' Rebuilds TiebackList with one entry per array element, in order, so list index q matches
    ''' tiebackArray(q). The Validated handlers rely on this when they index _tiebacks by
    ''' SelectedIndex. An empty array has an upper bound of -1, so the loop adds nothing.
    ''' </summary>
    Private Sub UpdateTBlist(ByVal tiebackArray() As Calculations.Tieback)
        Dim nTB As Integer = tiebackArray.GetUpperBound(0)
        TiebackList.Items.Clear()
        For q As Integer = 0 To nTB
            TiebackList.Items.Add(tiebackArray(q).Name)
        Next
    End Sub

    ''' <summary>
    ''' Copies the stored fields of one tieback into the form's controls; GetTBform reads most of
    ''' them back.
    ''' </summary>
    Private Sub UpdateTBform(ByVal tb As Calculations.Tieback)
        With Me
            With tb
                NameBox.Text = .Name
                AfixBox.Text = .Afix
                EfixTextBox.Text = .Efix
                DfixTextBox.Text = .Dfix
                FcTextBox.Text = .ConcreteStrength
                PressureCheckBox.Checked = .IsPressured
                PressureTextBox.Text = .Pressure
                AfreeTextBox.Text = .Afree

                NstrandsTextBox.Text = .Nstrands
                StrandCountBox.Text = .Nstrands
                DstrandCombo.Text = .Dstrand

                ' BeginUpdate/EndUpdate suppress redraws. Clearing SelectedIndex first lets the
                ' Text assignment show the stored yield strength even when it is not one of the
                ' list items.
                FyComboBox.BeginUpdate()
                FyComboBox.SelectedIndex = -1
                FyComboBox.Text = .YieldStrength
                FyComboBox.EndUpdate()
                AllStrTextBox.Text = .AllSTR
                EfreeTextBox.Text = .Efree
                FallDisplayTextBox.Text = .Fmax
                FallTextBox.Text = .Fall

                FixColorButton.BackColor = tb.FixColor
                FreeColorButton.BackColor = tb.StrandColor

                FallGeoTextBox.Text = .FallGEO
                FmaxTextBox.Text = .FmaxGEO
                FsGeoBox.Text = .GeoSafetyFactor
                ' The geotechnical capacity boxes are enabled only when the tieback uses
                ' user-supplied capacities.
                If .UserGeoCap Then
                    UserGeoCapCheckBox.Checked = True
                    FallGeoTextBox.Enabled = True
                    FmaxTextBox.Enabled = True
                Else
                    UserGeoCapCheckBox.Checked = False
                    FallGeoTextBox.Enabled = False
                    FmaxTextBox.Enabled = False
                End If

                Ca1TextBox.Text = .AdhesionAtLimit1
                Ca2TextBox.Text = .AdhesionAtLimit2
                CdensTextBox.Text = .Cmult
                DfrdensTextBox.Text = .DFRmult
                Clim1TextBox.Text = .Clim1
                ' Clim2 is shown in Clim1Box, matching the Clim2 Validated handler.
                Clim1Box.Text = .Clim2
                FrDensityCheckBox.Checked = .UseDFR_mult

                UseWireCheck.Checked = .UseWire
                ConcreteMaterialCombo.SelectedIndex = .ConcMatIndex
                RebarMaterialCombo.SelectedIndex = .RebarMatIndex
                Try
                    ' An empty BarName is set to the default on the tieback itself before display;
                    ' the Try ignores any failure when setting the combo text.
                    If .BarName = "" Then .BarName = "Ankr Bar"
                    BarNameCombo.Text = .BarName
                Catch ex As Exception
                End Try
                IxxTextBox.Text = .Ixx
                SxxTextBox.Text = .Sxx
                IxxCopyTextBox.Text = .Zxx
                DinternalTextBox.Text = .Dinternal

                ' Type values 0, 1 and 2 check TypeRadioThree, TypeRadioTwo and TypeRadioOne
                ' respectively. Any other value leaves the radio buttons as they were.
                Select Case .Type
                    Case 0
                        TypeRadioThree.Checked = True
                    Case 1
                        TypeRadioTwo.Checked = True
                    Case 2
                        TypeRadioOne.Checked = True
                End Select
            End With
        End With
    End Sub

    ''' <summary>
    ''' tb is passed ByRef so the caller receives the edited tieback. Numeric text is converted
    ''' implicitly under Option Strict Off, so non-numeric text in any box throws out of this
    ''' method.
    ''' </summary>
    Private Sub GetTBform(ByRef tb As Calculations.Tieback)
        With Me
            With tb
                NameBox.Text = .Name
                ' An empty bar name is replaced by the same default that UpdateTBform uses.
                If BarNameCombo.Text = "" Then
                    .BarName = "Ankr Bar"
                Else
                    .BarName = BarNameCombo.Text
                End If
                .Afix = AfixBox.Text
                .Efix = EfixTextBox.Text
                .Dfix = DfixTextBox.Text
                .ConcreteStrength = FcTextBox.Text
                .IsPressured = PressureCheckBox.Checked
                .Pressure = PressureTextBox.Text
                .Afree = AfreeTextBox.Text
                .Nstrands = NstrandsTextBox.Text
                .Dstrand = DstrandCombo.Text
                .Efree = EfreeTextBox.Text
                .Fmax = FallDisplayTextBox.Text
                .Fall = FallTextBox.Text

                .FixColor = FixColorButton.BackColor
                .StrandColor = FreeColorButton.BackColor

                .AllSTR = AllStrTextBox.Text
                .GeoSafetyFactor = FsGeoBox.Text
                .FallGEO = FallGeoTextBox.Text
                .FmaxGEO = FmaxTextBox.Text

                ' The checkbox state maps directly onto UserGeoCap, which UpdateTBform uses to
                ' enable the capacity boxes.
                If UserGeoCapCheckBox.Checked Then
                    .UserGeoCap = True
                Else
                    .UserGeoCap = False
                End If

                .Cmult = CdensTextBox.Text

                .AdhesionAtLimit1 = Ca1TextBox.Text
                .AdhesionAtLimit2 = Ca2TextBox.Text
                .Clim1 = Clim1TextBox.Text
                .Clim2 = Clim1Box.Text
                If FrDensityCheckBox.Checked = True Then
                    .UseDFR_mult = True
                Else
                    .UseDFR_mult = False
                End If
                .DFRmult = DfrdensTextBox.Text

                .UseWire = UseWireCheck.Checked
                .ConcMatIndex = ConcreteMaterialCombo.SelectedIndex
                .RebarMatIndex = RebarMaterialCombo.SelectedIndex

                .Ixx = IxxTextBox.Text
                .Sxx = SxxTextBox.Text
                .Zxx = IxxCopyTextBox.Text

                ' Each checked radio button sets Type by the reverse of the mapping in
                ' UpdateTBform. If none is checked, Type keeps its previous value.
                If TypeRadioThree.Checked Then .Type = 0
                If TypeRadioTwo.Checked Then .Type = 1
                If TypeRadioOne.Checked Then .Type = 2
            End With
        End With
    End Sub


End Class
