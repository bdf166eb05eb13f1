Option Compare Text

Partial Public Class FRM_HelicalWizard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Parses a pipe designation such as an "IN…" or "HSS…" name (first number, "X", second number)
    ''' into diameter r1 and wall r2, then builds a pipe section from them and writes D and tP into
    ''' the two text boxes. Upper-casing, trimming every trailing "M" and appending one "M" gives
    ''' the second number a single terminator, so "hss10x0.5" and "HSS10X0.5MM" both become
    ''' "HSS10X0.5M". A name shorter than two characters fails at the Tstrong(1) read below.
    ''' </summary>
    Private Sub PipeSectionEnter(ByVal secName As String)
        Dim ds As SteelBeamXml.SteelBeamSection
        Dim Tstrong As String = secName.ToUpper
        Tstrong = Tstrong.TrimEnd("M"c)
        Tstrong = Tstrong & "M"
        Dim r1 As Double
        Dim r2 As Double
        Dim tst As String
        Dim L0 As Integer
        Dim L1 As Integer

        L0 = Tstrong.Length
        tst = Tstrong(0) & Tstrong(1)
        ' StrComp without a compare argument follows Option Compare Text here, so the comparison
        ' ignores case. An "IN" name starts reading at index 3 and an "HSS" name at index 2.
        If StrComp(tst, "IN") = 0 Or Tstrong.StartsWith("HSS") Then
            L1 = 3
            If Tstrong.StartsWith("HSS") Then
                L1 = 2
            End If
            tst = UnitConversions.GetTextToChar(Tstrong, L1, L0, "X", True)
            Try
                ' Implicit String-to-Double conversion: text that is not a number throws, and the
                ' sub exits with both text boxes unchanged.
                r1 = tst
            Catch
                Exit Sub
            End Try
            ' L1 moves past the text just read and one separator character, so the second read
            ' starts after the "X".
            L1 = L1 + tst.Length + 1
            tst = UnitConversions.GetTextToChar(Tstrong, L1, L0, "M", True)

            Try
                r2 = tst
            Catch
                Exit Sub
            End Try
            ' Rejects a wall thicker than one eleventh of the diameter: with r1 = 110, r2 = 10
            ' passes and r2 = 10.5 exits.
            If r2 > r1 / 11 Then
                Exit Sub
            End If
            ds.Section = secName
            ds.DES = secName
            ' The branch depends on the selected design section's unit system. The scale factor in
            ' the Else branch instead indexes MaterialTable by the general unit system minus one.
            ' In unit system 1 both values are divided by 25.4.
            If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem = 1 Then
                r1 = r1 / 25.4
                r2 = r2 / 25.4
            Else
                ' Example: r1 = 170 becomes 2 times the ratio of MaterialTable(1).Dx to the
                ' current system's Dx.
                r1 = r1 / 85 * UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
                r2 = r2 / 85 * UnitConversions.MaterialTable(1).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
            End If
        ElseIf StrComp(tst, "uC") = 0 Then
            L1 = 3
            tst = UnitConversions.GetTextToChar(Tstrong, L1, L0, "X", True)
            Try
                r1 = tst
            Catch
                Exit Sub
            End Try
            L1 = L1 + tst.Length + 1
            tst = UnitConversions.GetTextToChar(Tstrong, L1, L0, "M", True)

            Try
                r2 = tst
            Catch
                Exit Sub
            End Try
            If r2 > r1 / 11 Then
                Exit Sub
            End If
            ds.Section = secName
            ds.DES = secName
            ' Unit system 1 keeps the parsed values as they are; any higher system rescales them
            ' by the ratio of MaterialTable(0).Dx to the current system's Dx.
            If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem > 1 Then
                r1 = r1 * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
                r2 = r2 * UnitConversions.MaterialTable(0).Dx / UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).Dx
            End If
        Else
            ' Any other prefix leaves the form untouched.
            Exit Sub
        End If

        ' The pipe is given the same inertia, section modulus, plastic modulus and radius of
        ' gyration about both axes. Each derived value is computed from r1 and r2 with the decimal
        ' count from Project3D.GeneralInfo.
        ds.Type = 1
        ds.IsCustom = False
        ds.D = r1
        ds.tP = r2
        ds.tw = r2
        ds.Ixx = StrutFunctions.PipeI(r1, r2, CountryLookup.Project3D.GeneralInfo.NDCI)
        ds.Iyy = ds.Ixx
        ds.Sxx = StrutFunctions.PipeSxx(r1, r2, CountryLookup.Project3D.GeneralInfo.NDCM)
        ds.Syy = ds.Sxx
        ds.A = StrutFunctions.PipeA(r1, r2, CountryLookup.Project3D.GeneralInfo.NDCA)
        ds.rX = Math.Round(StrutFunctions.Radius_Gyration(ds.Ixx, ds.A), CountryLookup.Project3D.GeneralInfo.NDCL)
        ds.rY = Math.Round(StrutFunctions.Radius_Gyration(ds.Iyy, ds.A), CountryLookup.Project3D.GeneralInfo.NDCL)
        ds.Zxx = StrutFunctions.PipeZ(r1, r2, CountryLookup.Project3D.GeneralInfo.NDCM)
        ds.Zyy = StrutFunctions.PipeZ(r1, r2, CountryLookup.Project3D.GeneralInfo.NDCM)
        ds.J = StrutFunctions.PipeJ(r1, r2, CountryLookup.Project3D.GeneralInfo.NDCI)
        ds.Cw = 9
        ' Weight scales linearly with area: A = 305 gives W = 321.
        ds.W = ds.A / 305 * 321
        ' Unit systems 3 and above rescale W, first by the area ratio and then by the weight ratio
        ' between table entry 0 and the current system.
        If CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem >= 3 Then
            ds.W *= UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1).CrossSectionArea / UnitConversions.MaterialTable(0).CrossSectionArea
            ds.W *= UnitConversions.MaterialTable(0).Weight / UnitConversions.MaterialTable(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem - 1).Weight
        End If
        Dim cfc As UnitConversions.UnitConversion
        cfc = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem - 1), UnitConversions.MaterialTable(CountryLookup.DesignSections(UnitConversions.SelectedLoadCase).ProjectInfo.UnitSystem - 1))
        ' The conversion is skipped only when the general unit system is 15 and W, rounded to
        ' cfc.t decimals, equals 8. Every other case converts ds in place.
        If CountryLookup.GeneralInfo.UnitSystem <> 15 OrElse Math.Round(ds.W, cfc.t) <> 8 Then
            SteelBeamXml.ModifyUnits_SteelBeam(ds, cfc, True)
        End If
        ' These are the same two boxes that UpdateNHtypeInitialProp fills with D2 and D1.
        FixedLengthTextBox3.Text = ds.D
        FixedLengthTextBox2.Text = ds.tP
        ds.Section = secName
        ds.DES = secName
    End Sub
    ''' <summary>
    '''Updates initial sections of pile for N_Helix-Type
    ''' </summary>
    Private Sub UpdateNHtypeInitialProp()
        ' Default values are held in the units of MaterialTable(0) and converted below when
        ' another unit system is active.
        Dim D1 As Double = 17
        Dim D2 As Double = 95
        Dim D3 As Double = 95
        Dim ZeroVal As Double = 43
        Dim NS1 As Double = 93
        Dim NS2 As Double = 95
        Dim NS3 As Double = 60
        Dim NS4 As Double = 96
        Dim NS5 As Double = 60
        Dim NS6 As Double = 60
        Dim NS7 As Double = 9
        Dim NS8 As Double = 60
        ' Values in D1 through NS2 scale with cnv.Dx and are rounded to NDCL decimals. Values in
        ' NS3 through NS8 scale with cnv.L and are rounded to two decimals.
        If CountryLookup.GeneralInfo.UnitSystem > 1 Then
            Dim cnv As UnitConversions.UnitConversion
            cnv = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(0), UnitConversions.MaterialTable(CountryLookup.GeneralInfo.UnitSystem - 1))
            D1 = Math.Round(D1 * cnv.Dx, CountryLookup.Project3D.GeneralInfo.NDCL)
            D2 = Math.Round(D2 * cnv.Dx, CountryLookup.Project3D.GeneralInfo.NDCL)
            D3 = Math.Round(D3 * cnv.Dx, CountryLookup.Project3D.GeneralInfo.NDCL)
            ZeroVal = Math.Round(ZeroVal * cnv.Dx, CountryLookup.Project3D.GeneralInfo.NDCL)
            NS1 = Math.Round(NS1 * cnv.Dx, CountryLookup.Project3D.GeneralInfo.NDCL)
            NS2 = Math.Round(NS2 * cnv.Dx, CountryLookup.Project3D.GeneralInfo.NDCL)
            NS3 = Math.Round(NS3 * cnv.L, 2)
            NS4 = Math.Round(NS4 * cnv.L, 2)
            NS5 = Math.Round(NS5 * cnv.L, 2)
            NS6 = Math.Round(NS6 * cnv.L, 2)
            NS7 = Math.Round(NS7 * cnv.L, 2)
            NS8 = Math.Round(NS8 * cnv.L, 2)
        End If
        ' D1 and D2 go into the same two boxes that PipeSectionEnter fills with tP and D.
        FixedLengthTextBox2.Text = D1
        FixedLengthTextBox3.Text = D2
        DetailTextBox.Text = NS2
        InputTextBox2.Text = NS1
        ResultTextBox.Text = D3
        SecondaryTextBox2.Text = ZeroVal
        FixedLengthTextBox.Text = NS4
        TxtLfix1.Text = NS3
        DetailsInputBox.Text = NS6
        DetailsTextBox.Text = NS7
        DetailsExtraBox.Text = NS8
        ' Math.Min keeps the index inside the list: with only 10 items it selects index 9 instead
        ' of 18.
        CmbRebarSize.SelectedIndex = Math.Min(18, CmbRebarSize.Items.Count - 1)
    End Sub
    ''' <summary>
    ''' This box and ChkIsDd exclude each other. Clearing the other box raises its handler, but that
    ''' handler only acts when its box is checked, so the pair does not loop.
    ''' </summary>
    Private Sub CHK_IsCFA_CheckedChanged(sender As Object, e As EventArgs) Handles ChkIsCfa.CheckedChanged
        If ChkIsCfa.Checked = True Then
            ChkIsDd.Checked = False
        End If
    End Sub
    Private Sub CHK_IsDrilledInDisp_CheckedChanged(sender As Object, e As EventArgs) Handles ChkIsDd.CheckedChanged
        If ChkIsDd.Checked = True Then
            ChkIsCfa.Checked = False
        End If
    End Sub
    ''' <summary>
    ''' Sets the CFA type only when the click leaves the box checked; unchecking leaves the combo as
    ''' it was.
    ''' </summary>
    Private Sub CHK_IsCFA_Click(sender As Object, e As EventArgs) Handles ChkIsCfa.Click
        If ChkIsCfa.Checked = True Then
            CfaTypeCombo.SelectedIndex = 3
        End If
    End Sub
    Private Sub CHK_IsDD_Click(sender As Object, e As EventArgs) Handles ChkIsDd.Click
        If ChkIsDd.Checked = True Then
            CfaTypeCombo.SelectedIndex = 17
        End If
    End Sub
    ''' <summary>
    ''' Item 0 of the list is the "Select a CPTu" placeholder, so the record index is SelectedIndex
    ''' minus one. The placeholder gives -1, and no selection gives -2.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles FirstButton.Click
        Dim L As Integer

        L = CmbCptList.SelectedIndex - 1
        Dim UPF As New CptForm(L)
        ' On success the calculated design sections are reset before the list is rebuilt.
        ' Rebuilding clears the items, so the current selection is lost.
        If UPF.GetvaluesB = True Then
            SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.DesignSections())
            Update_CPTListElegant(CmbCptList, CountryLookup.Project3D.CptRecords)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the combo so that item i + 1 names cpts(i). With Nothing, only the placeholder
    ''' remains.
    ''' </summary>
    Private Sub Update_CPTListElegant(ByRef cbx As Elegant.Ui.ComboBox, ByRef cpts As List(Of CptAnalysis.CptSounding))
        cbx.Items.Clear()
        cbx.Items.Add("Select a CPTu")
        If cpts IsNot Nothing Then
            Dim l0 As Integer
            Dim L As String
            For l0 = 0 To cpts.Count - 1
                L = cpts(l0).Name
                cbx.Items.Add(L)
            Next
        End If
    End Sub
    ''' <summary>
    ''' Any exception from the material form is swallowed, and MaterialComboBox1 keeps its text. A
    ''' returned valFy of 8 or less is ignored.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles ThirdButton.Click
        Try
            Dim materialForm As New FRM_SteelBeam_Mat
            If materialForm.valFy > 8 Then
                MaterialComboBox1.Text = materialForm.valFy
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same flow as the handler above, but the result goes to CmbSteelGrade.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles SecondButton.Click
        Try
            Dim materialForm As New FRM_SteelBeam_Mat
            If materialForm.valFy > 8 Then
                CmbSteelGrade.Text = materialForm.valFy
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Shared by both length boxes. When DrivenHTypeRadio6 is checked, the two lengths are summed
    ''' into PipeNameTextBox (5 and 7 give 12). Non-numeric text throws at the conversion before
    ''' SetTempHelicalPile runs.
    ''' </summary>
    Private Sub TXT_Lfix2_Validated(sender As Object, e As EventArgs) Handles FixedLengthTextBox.Validated, TxtLfix1.Validated
        If DrivenHTypeRadio6.Checked = True Then
            Dim tst0 As Double
            tst0 = TxtLfix1.Text
            Dim tst1 As Double
            tst1 = FixedLengthTextBox.Text
            Dim Tst2 As Double
            Tst2 = tst0 + tst1
            PipeNameTextBox.Text = Tst2
        End If
        SetTempHelicalPile()
    End Sub

    ''' <summary>
    ''' Only the first entry shows LeftPanel; every later entry hides it.
    ''' </summary>
    Private Sub CBX_RiskBased_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbRiskBased.SelectedIndexChanged
        If CmbRiskBased.SelectedIndex > 0 Then
            LeftPanel.Visible = False
        Else
            LeftPanel.Visible = True
        End If
    End Sub

    Private Sub CBX_CODE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CodeCombo.SelectedIndexChanged
        If CodeCombo.SelectedIndex = 2 Then
            ' 3.15 × 13 / 12 = 3.4125 before rounding to two decimals. Setting the risk index to 1
            ' then hides LeftPanel through CBX_RiskBased_SelectedIndexChanged if the index
            ' actually changes.
            ProtectionNoteTextBox.Text = Math.Round(3.15 * 13 / 12, 2)
            CmbRiskBased.SelectedIndex = 1
        End If
    End Sub

    Private Sub CHK_LimitTensionSVE_CheckedChanged(sender As Object, e As EventArgs) Handles ChkLimitTension.CheckedChanged
        PanelLimitTension.Visible = ChkLimitTension.Checked
    End Sub

    ''' <summary>
    ''' Item 0 of CmbSpts is not a record, so the record index is SelectedIndex minus one. Both the
    ''' placeholder and no selection fall into the L0 &lt; 0 branch.
    ''' </summary>
    Private Sub CBX_SPTS_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbSpts.SelectedIndexChanged
        Dim L0 As Integer
        L0 = CmbSpts.SelectedIndex - 1
        If L0 < 0 Then
            PanelTexasCone.Visible = False
            ConeTypeCombo.SelectedIndex = 0
            Exit Sub
        End If
        If CountryLookup.Project3D.SptRecords(L0).IsTexasCone = True Then
            PanelTexasCone.Visible = True
            ConeTypeCombo.SelectedIndex = 18
        Else
            PanelTexasCone.Visible = False
            ConeTypeCombo.SelectedIndex = 0
        End If
    End Sub

    Private Sub CBX_TXCONE_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbTxCone.SelectedIndexChanged
        Dim L0 As Integer
        L0 = CmbTxCone.SelectedIndex
        ' Only entries 1 and 2 set the two protection boxes; other entries leave them as they are.
        Select Case L0
            Case 1, 2
                ProtectionValueTextBox.Text = 3
                ProtectionTextBox.Text = 2
        End Select
    End Sub

    Private Sub BTN_Ideal_Click(sender As Object, e As EventArgs) Handles IdealButton.Click
        Dim l0 As String
        l0 = "IEI"
        OpenStandardManufacturer(l0)
        ' Set after OpenStandardManufacturer returns, whatever that call produced.
        _idealSelected = True
    End Sub
    Private Sub BTN_ImportDuctilePipe1_Click(sender As Object, e As EventArgs) Handles ImportPipeButton.Click
        Dim ductileIronForm As New FRM_DuctileIronPiles(_boundModel)
        ' The section fields are read back from _boundModel, which was passed to the dialog, only
        ' when the dialog reports success. Both combos are then set to index 17.
        If ductileIronForm.GetVALS = True Then
            IdealLabel.Text = _boundModel.DES
            FixedLengthTextBox3.Text = _boundModel.D
            FixedLengthTextBox2.Text = _boundModel.T
            MaterialComboBox1.Text = _boundModel.Fy
            CmbBm.SelectedIndex = 17
            CmbSecond.SelectedIndex = 17
            MainTextBox.Text = 21
        End If
    End Sub
    Private Sub BTN_EDIT_DCP_Click(sender As Object, e As EventArgs) Handles EditDcpButton.Click
        Dim L0 As Integer
        Dim L1 As Integer
        L0 = 0
        L1 = 0
        ' The DCP form always opens with both indices 0. The DCP list is rebuilt only when the
        ' form reports new values.
        Dim dcpForm As New FRM_DCP(L0, L1)
        If dcpForm.GetValues = True Then
            Update_DCP_ListElegant(CmbDcp, CountryLookup.Project3D.DCP_Records)
        End If
    End Sub
    Private Sub CBX_Formulation_SelectedIndexChanged(sender As Object, e As EventArgs) Handles FormulationCombo.SelectedIndexChanged
        Dim L0 As Integer
        L0 = FormulationCombo.SelectedIndex
        ' Only formulation 22 forces the three related combos; other choices leave them alone.
        If L0 = 22 Then
            ConeTypeCombo.SelectedIndex = 22
            CfaTypeCombo.SelectedIndex = 20
            OffsetComboBox.SelectedIndex = 25
        End If
    End Sub


    Private Sub BTN_MAP_Click(sender As Object, e As EventArgs) Handles MapButton.Click
        Dim FRM_MAP As New FRM_MapLocateNew(True, SoilParametersGeneration.GetAllLatLong)
        ' The flag is only ever set here, never cleared, so a later cancelled map keeps an earlier
        ' True.
        If FRM_MAP.GetVals = True Then
            LatLongValuesPassed = True
        End If
    End Sub

End Class
