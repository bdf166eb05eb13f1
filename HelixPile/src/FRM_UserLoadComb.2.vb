Partial Public Class FRM_UserLoadComb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads a load-factor grid back into the soil code case. Row i belongs to the type code a(i):
    ''' column 1 is taken as the maximum factor and column 2 as the minimum, and both go to
    ''' SetValuesToSoilCaseLoadFactors. The list needs at least as many entries as the grid has
    ''' rows. The starting values are overwritten before use.
    ''' </summary>
    Private Sub GetDGVAASHTOTYPE(ByRef a As List(Of Integer), ByRef b As DataGridView, ByRef c As SoilCodeCase)

        For i = 0 To b.Rows.Count - 1
            Dim MaxAASHTO As Double = -99999999999999.0
            Dim MinAASHTO As Double = -99999999999999.0
            ' Cell values are converted to Double implicitly, so a non-numeric cell throws out of
            ' this method and out of GetFRM.
            MaxAASHTO = b.Item(1, i).Value
            MinAASHTO = b.Item(2, i).Value
            SetValuesToSoilCaseLoadFactors(a(i), c, MaxAASHTO, MinAASHTO)
        Next
    End Sub
    ''' <summary>
    ''' Loads the factors and options of a soil code case into the controls; GetFRM writes in the
    ''' other direction. Numeric fields reach the text boxes through implicit conversion. The text
    ''' box names do not follow the field names, so the pairing of each field with its control must
    ''' be kept identical here and in GetFRM.
    ''' </summary>
    Private Sub UpdateFRM(ByRef a As SoilCodeCase)
        TextBoxSeven.Text = a.Name
        GeneralTextBox5.Text = a.F_Fr
        GeneralTextBox4.Text = a.F_C
        GeneralTextBox3.Text = a.F_Su
        GeneralTextBox2.Text = a.F_LV
        GeneralTextBox1.Text = a.F_LP
        TextBoxTwo.Text = a.F_LVfavor
        TextBoxOne.Text = a.F_LPfavor
        SecondTextBox1.Text = a.F_EQ
        SecondTextBox4.Text = a.F_ANCH_T
        SecondTextBox3.Text = a.F_ANCH_P
        SecondTextBox2.Text = a.F_Wall
        SecondTextBox5.Text = a.F_gSTAB
        SecondTextBox6.Text = a.F_gDSTAB
        SecondTextBox7.Text = a.F_RES
        SecondTextBox9.Text = a.F_WaterDR
        SecondTextBox8.Text = a.F_WaterRES
        WallTextBox2.Text = a.F_HYDgSTAB
        WallTextBox1.Text = a.F_HYDgDST
        TextBox11.Text = a.F_DriveEarth
        UseWallFsCheckBox.Checked = a.UseWallFS
        GlobalCheckBox1.Checked = a.UseGlobalMultiplierInParatie
        ' FEM_GlobalMultiplierMode is used directly as a combo index, so it must be -1 or a valid
        ' item position, or the assignment throws.
        GlobalComboBox.SelectedIndex = a.FEM_GlobalMultiplierMode
        TextBoxThree.Text = a.FS_EffectActionsLEM
        GlobalCheckBox2.Checked = a.AllowFSgeoUSER
        WallCheckBox.Checked = a.IsService

        RestTextBox2.Text = a.F_Qskin
        RestTextBox4.Text = a.F_QskinNails
        RestTextBox3.Text = a.F_QskinNailsTests
        RestTextBox7.Text = a.F_FrNailM
        RestTextBox6.Text = a.F_CnailM
        RestTextBox5.Text = a.F_SuNailM
        TextBoxFive.Text = a.F_PL
        TextBoxFour.Text = a.F_EksB
        UseCustomGravityWallFactorsCheckBox.Checked = a.UseCustomGravityWallFactors
        TextBox1.Text = a.F_Slope
        GravityFactorValueBox.Text = a.F_Bearing
        GravityRatioValueBox.Text = a.F_BearingMSE
        GravityUnitValueBox.Text = a.F_Sliding
        GravityWallUnitValueBox.Text = a.F_gWall_Bearing
        GravityWallValueBox.Text = a.F_gWall_Sliding

        NailFactorValueBox.Text = a.F_gBackFill_Bearing
        NailValueBox.Text = a.F_gBackFill_Sliding

        CheckBoxOption1.Checked = a.UseOnlyInSlope
        CheckBoxOne.Checked = a.UseInSlope

        UseFSSTRNailsCheckBox.Checked = a.UseFS_STR_Nails
        NailDetailValueBox.Text = a.FS_STR_NAILS

        UseCustomFsDriveActiveCheckBox.Checked = a.UseCustomFS_DriveActive
        CustomTextBox1.Text = a.FS_DriveActive

        DriveAtRestCheckBox.Checked = a.UseCustomFS_DriveAtRest
        RestTextBox1.Text = a.FS_DriveAtRest
        HasFsSlopeRequirements.Checked = a.HasFSslopeRequirements

        TextBox9.Text = a.FS_SlopeMinRequired_0General
        TextBox8.Text = a.FS_SlopeMinRequired_1Excavate
        TextBox7.Text = a.FS_SlopeMinRequired_2Temporary
        TextBox6.Text = a.FS_SlopeMinRequired_3Permanent
        TextBox5.Text = a.FS_SlopeMinRequired_4ExtremeEQK
        TextBox10.Text = a.FS_SlopeMinRequired_5ExtremeWater

        UseSoilReinfFSCheckBox.Checked = a.UseSoilReinf_FS
        SoilReinfFactorValueBox.Text = a.FS_SteelStrip_Static
        SoilReinfValueBox.Text = a.FS_SteelStrip_Eq

        SoilReinfRatioValueBox.Text = a.FS_SteelGrid_Static
        SoilReinfUnitValueBox.Text = a.FS_SteelGrid_Eq

        SoilReinfCapacityValueBox.Text = a.FS_Geosynthetics_Static
        SoilReinfLoadValueBox.Text = a.FS_Geosynthetics_Eq

        SoilReinfGeoFactorValueBox.Text = a.FS_SoilReinforcementGeo
        SoilReinfGeoValueBox.Text = a.FS_SoilReinforcementGeo_EQ

        AASHTOOptionCheckBox.Checked = a.DivideRatEnd
        UseFsStrSoinNailFacing.Checked = a.UseFS_STR_SoinNailFacing
        TextBox3.Text = a.FS_STR_SoilNailFacing
        TextBox2.Text = a.FS_STR_SoilNailFacingPermanent

        RestCheckBox.Checked = a.DoNotUseNetWaterMethod

        UseSlopeFactorForTiebackShear.Checked = a.UseSlopeFactorForTiebackShear
        CheckBoxOption2.Checked = a.IgnoreNormalTiebackAtWall
        TextBox4.Text = a.SlopeFactorForTiebackShear
        HasFsRecommendations.Checked = a.HasFSrecommendations

        ' The nested FS recommendation set is filled through its own helper. The three grids are
        ' then filled from the same type-code lists that GetFRM reads them with, so row i maps to
        ' the same load type in both directions.
        UpdateFSrequirements(a.FSrecommend)

        UpdateDGVAASHTOTYPE(AASHTOlist, ExtendedAashtoGrid, a)
        UpdateDGVAASHTOTYPE(BS6349, ExtendedBs6349Grid, a)
        UpdateDGVAASHTOTYPE(OtherLoads1, LoadCombGrid, a)
        UseExtendedAASHTODefinitionsCheckBox.Checked = a.UseExtendedAASHTOdefinitions

        HasExtendedBs6349Check.Checked = a.HasExtendedBS_6349_definitions
        GravityCheckBox.Checked = a.UseAccidentalCombination
        HasAdditionalPhiCheck.Checked = a.UseCustomAccidental
        TextBoxSix.Text = a.AccidentalFactor

        HasAccidentalEc7Check.Checked = a.HasAccidentalEC7
        TextBoxNine.Text = a.FS_AccidentalTertiary.ValMax
        TextBoxEight.Text = a.FS_AccidentalTertiary.ValMin

        TXT_Flood_and_Tsunami_FSMaxCoastal.Text = a.FS_FLOOD_COASTAL.ValMax
        TXT_Flood_and_Tsunami_FSMINCoastal.Text = a.FS_FLOOD_COASTAL.ValMin

        TXT_Flood_and_Tsunami_FSMaxInLand.Text = a.FS_FLOOD_NONCOASTAL.ValMax
        TXT_Flood_and_Tsunami_FSMinInLand.Text = a.FS_FLOOD_NONCOASTAL.ValMin
        FloodFactorsCheck.Checked = a.HasFloodFactor

        UpdateAS1170_Parameters(a)
        HasAs1170Check.Checked = a.HasAS1170Factors
    End Sub

    ''' <summary>
    ''' PanelOne visibility follows the check box; nothing is stored on the soil case here.
    ''' </summary>
    Private Sub CHK_UseGlobalMultLEM_CheckedChanged(sender As Object, e As EventArgs) Handles UseGlobalMultLemCheckBox.CheckedChanged
        PanelOne.Visible = UseGlobalMultLemCheckBox.Checked
    End Sub

    ''' <summary>
    ''' PanelTwo is shown only while the additional-phi box is checked.
    ''' </summary>
    Private Sub CHK_HasAdditionalPHIforNonRedundantPiles_CheckedChanged(sender As Object, e As EventArgs) Handles HasAdditionalPhiCheck.CheckedChanged
        PanelTwo.Visible = HasAdditionalPhiCheck.Checked
    End Sub

    ''' <summary>
    ''' Copies each requirement's Enabled into a check box and its Value into a text box. Several
    ''' text boxes hold the value of the requirement named before them: FS_Basal.Value goes to
    ''' BasalPrandtlValueBox and FS_HYD.Value to GravityValueBox. GetFSrequirements uses exactly the
    ''' same pairing, so the round trip matches and any change must be made in both methods.
    ''' </summary>
    Private Sub UpdateFSrequirements(ByRef a As FsRequirements)

        FsToe.Checked = a.FS_toe.Enabled
        TextBox12.Text = a.FS_toe.Value

        FsToeLength.Checked = a.FS_toe_Length.Enabled
        TextBox13.Text = a.FS_toe_Length.Value

        FsToeRotation.Checked = a.FS_toe_Rotation.Enabled
        TextBox14.Text = a.FS_toe_Rotation.Value

        FsToePassive.Checked = a.FS_toe_Passive.Enabled
        TextBox15.Text = a.FS_toe_Passive.Value

        FsToeCantilever.Checked = a.FS_toe_Cantilever.Enabled
        TextBox16.Text = a.FS_toe_Cantilever.Value

        FsToeCantileverL.Checked = a.FS_toe_Cantilever_Copy.Enabled
        TextBox17.Text = a.FS_toe_Cantilever_Copy.Value

        FsToeCircular.Checked = a.FS_toe_Circular.Enabled
        TextBox18.Text = a.FS_toe_Circular.Value

        FsBasal.Checked = a.FS_Basal.Enabled
        BasalPrandtlValueBox.Text = a.FS_Basal.Value

        BasalPrandtlCheckBox.Checked = a.FS_Basal_Prandtl.Enabled
        PrandtlCNValueBox.Text = a.FS_Basal_Prandtl.Value

        PrandtlCNCheckBox.Checked = a.FS_Basal_PrandtlCN.Enabled
        CircularValueBox.Text = a.FS_Basal_PrandtlCN.Value

        CircularCheckBox.Checked = a.FS_Basal_Circular.Enabled
        CircularOptionValueBox.Text = a.FS_Basal_Circular.Value

        CircularOptionsCheckBox.Checked = a.FS_HYD.Enabled
        GravityValueBox.Text = a.FS_HYD.Value
    End Sub
    ''' <summary>
    ''' Writes in the opposite direction to UpdateFSrequirements, using the same control pairing.
    ''' Text is assigned to each Value through implicit conversion.
    ''' </summary>
    Private Sub GetFSrequirements(ByRef a As FsRequirements)
        a.FS_toe.Enabled = FsToe.Checked
        a.FS_toe.Value = TextBox12.Text

        a.FS_toe_Length.Enabled = FsToeLength.Checked
        a.FS_toe_Length.Value = TextBox13.Text

        a.FS_toe_Rotation.Enabled = FsToeRotation.Checked
        a.FS_toe_Rotation.Value = TextBox14.Text

        a.FS_toe_Passive.Enabled = FsToePassive.Checked
        a.FS_toe_Passive.Value = TextBox15.Text

        a.FS_toe_Cantilever.Enabled = FsToeCantilever.Checked
        a.FS_toe_Cantilever.Value = TextBox16.Text

        a.FS_toe_Cantilever_Copy.Enabled = FsToeCantileverL.Checked
        a.FS_toe_Cantilever_Copy.Value = TextBox17.Text

        a.FS_toe_Circular.Enabled = FsToeCircular.Checked
        a.FS_toe_Circular.Value = TextBox18.Text

        a.FS_Basal.Enabled = FsBasal.Checked
        a.FS_Basal.Value = BasalPrandtlValueBox.Text

        a.FS_Basal_Prandtl.Enabled = BasalPrandtlCheckBox.Checked
        a.FS_Basal_Prandtl.Value = PrandtlCNValueBox.Text

        a.FS_Basal_PrandtlCN.Enabled = PrandtlCNCheckBox.Checked
        a.FS_Basal_PrandtlCN.Value = CircularValueBox.Text

        a.FS_Basal_Circular.Enabled = CircularCheckBox.Checked
        a.FS_Basal_Circular.Value = CircularOptionValueBox.Text

        a.FS_HYD.Enabled = CircularOptionsCheckBox.Checked
        a.FS_HYD.Value = GravityValueBox.Text
    End Sub
    ''' <summary>
    ''' Takes the soil code case ByRef, so the caller's instance receives the values typed into the
    ''' controls, starting with the name and the partial factors.
    ''' </summary>
    Private Sub GetFRM(ByRef a As SoilCodeCase)
        a.Name = TextBoxSeven.Text
        a.F_Fr = GeneralTextBox5.Text
        a.F_C = GeneralTextBox4.Text
        a.F_Su = GeneralTextBox3.Text
        a.F_LV = GeneralTextBox2.Text
        a.F_LP = GeneralTextBox1.Text
        a.F_LVfavor = TextBoxTwo.Text
        a.F_LPfavor = TextBoxOne.Text
        a.F_EQ = SecondTextBox1.Text
        a.F_ANCH_T = SecondTextBox4.Text
        a.F_ANCH_P = SecondTextBox3.Text
        a.F_Wall = SecondTextBox2.Text
        a.F_gSTAB = SecondTextBox5.Text
        a.F_gDSTAB = SecondTextBox6.Text
        a.F_RES = SecondTextBox7.Text
        a.F_WaterDR = SecondTextBox9.Text
        a.F_WaterRES = SecondTextBox8.Text
        a.F_HYDgSTAB = WallTextBox2.Text
        a.F_HYDgDST = WallTextBox1.Text
        a.F_DriveEarth = TextBox11.Text

        a.UseWallFS = UseWallFsCheckBox.Checked
        a.UseGlobalMultiplierInParatie = GlobalCheckBox1.Checked
        ' The combo's SelectedIndex is stored as the mode, so -1 is saved when nothing is
        ' selected.
        a.FEM_GlobalMultiplierMode = GlobalComboBox.SelectedIndex

        a.FS_EffectActionsLEM = TextBoxThree.Text
        a.AllowFSgeoUSER = GlobalCheckBox2.Checked
        a.IsService = WallCheckBox.Checked
        a.F_Qskin = RestTextBox2.Text
        a.F_QskinNails = RestTextBox4.Text
        a.F_QskinNailsTests = RestTextBox3.Text
        a.F_FrNailM = RestTextBox7.Text
        a.F_CnailM = RestTextBox6.Text
        a.F_SuNailM = RestTextBox5.Text
        a.F_PL = TextBoxFive.Text
        a.F_EksB = TextBoxFour.Text
        a.UseCustomGravityWallFactors = UseCustomGravityWallFactorsCheckBox.Checked
        a.F_Slope = TextBox1.Text
        a.F_Bearing = GravityFactorValueBox.Text
        a.F_BearingMSE = GravityRatioValueBox.Text
        a.F_Sliding = GravityUnitValueBox.Text
        a.F_gWall_Bearing = GravityWallUnitValueBox.Text
        a.F_gWall_Sliding = GravityWallValueBox.Text

        a.F_gBackFill_Bearing = NailFactorValueBox.Text
        a.F_gBackFill_Sliding = NailValueBox.Text
        a.UseOnlyInSlope = CheckBoxOption1.Checked

        a.UseInSlope = CheckBoxOne.Checked
        a.UseFS_STR_Nails = UseFSSTRNailsCheckBox.Checked
        a.FS_STR_NAILS = NailDetailValueBox.Text
        a.UseCustomFS_DriveActive = UseCustomFsDriveActiveCheckBox.Checked
        a.FS_DriveActive = CustomTextBox1.Text

        a.UseCustomFS_DriveAtRest = DriveAtRestCheckBox.Checked
        a.FS_DriveAtRest = RestTextBox1.Text
        a.HasFSslopeRequirements = HasFsSlopeRequirements.Checked
        a.FS_SlopeMinRequired_0General = TextBox9.Text
        a.FS_SlopeMinRequired_1Excavate = TextBox8.Text
        TextBox7.Text = a.FS_SlopeMinRequired_2Temporary
        TextBox6.Text = a.FS_SlopeMinRequired_3Permanent
        TextBox5.Text = a.FS_SlopeMinRequired_4ExtremeEQK
        TextBox10.Text = a.FS_SlopeMinRequired_5ExtremeWater

        UseSoilReinfFSCheckBox.Checked = a.UseSoilReinf_FS
        SoilReinfFactorValueBox.Text = a.FS_SteelStrip_Static
        SoilReinfValueBox.Text = a.FS_SteelStrip_Eq

        SoilReinfRatioValueBox.Text = a.FS_SteelGrid_Static
        SoilReinfUnitValueBox.Text = a.FS_SteelGrid_Eq

        SoilReinfCapacityValueBox.Text = a.FS_Geosynthetics_Static
        SoilReinfLoadValueBox.Text = a.FS_Geosynthetics_Eq
        SoilReinfGeoFactorValueBox.Text = a.FS_SoilReinforcementGeo
        SoilReinfGeoValueBox.Text = a.FS_SoilReinforcementGeo_EQ
        AASHTOOptionCheckBox.Checked = a.DivideRatEnd

        UseFsStrSoinNailFacing.Checked = a.UseFS_STR_SoinNailFacing
        TextBox3.Text = a.FS_STR_SoilNailFacing
        TextBox2.Text = a.FS_STR_SoilNailFacingPermanent
        RestCheckBox.Checked = a.DoNotUseNetWaterMethod

        UseSlopeFactorForTiebackShear.Checked = a.UseSlopeFactorForTiebackShear
        CheckBoxOption2.Checked = a.IgnoreNormalTiebackAtWall
        TextBox4.Text = a.SlopeFactorForTiebackShear
        HasFsRecommendations.Checked = a.HasFSrecommendations

        ' The FS recommendation set is read back through GetFSrequirements. The three grids are
        ' then read with the same type-code lists UpdateFRM filled them from, so each row lands on
        ' the same load type.
        GetFSrequirements(a.FSrecommend)

        GetDGVAASHTOTYPE(AASHTOlist, ExtendedAashtoGrid, a)
        GetDGVAASHTOTYPE(BS6349, ExtendedBs6349Grid, a)

        GetDGVAASHTOTYPE(OtherLoads1, LoadCombGrid, a)
        UseExtendedAASHTODefinitionsCheckBox.Checked = a.UseExtendedAASHTOdefinitions
        HasExtendedBs6349Check.Checked = a.HasExtendedBS_6349_definitions

        GravityCheckBox.Checked = a.UseAccidentalCombination
        HasAdditionalPhiCheck.Checked = a.UseCustomAccidental
        TextBoxSix.Text = a.AccidentalFactor
        a.HasAccidentalEC7 = HasAccidentalEc7Check.Checked

        a.FS_AccidentalTertiary.ValMax = TextBoxNine.Text
        a.FS_AccidentalTertiary.ValMin = TextBoxEight.Text
        a.FS_FLOOD_COASTAL.ValMax = TXT_Flood_and_Tsunami_FSMaxCoastal.Text
        a.FS_FLOOD_COASTAL.ValMin = TXT_Flood_and_Tsunami_FSMINCoastal.Text

        a.FS_FLOOD_NONCOASTAL.ValMax = TXT_Flood_and_Tsunami_FSMaxInLand.Text
        a.FS_FLOOD_NONCOASTAL.ValMin = TXT_Flood_and_Tsunami_FSMinInLand.Text
        a.HasFloodFactor = FloodFactorsCheck.Checked

        ' The AS1170 flag is stored before GetAS1170_Parameters reads the remaining AS1170 values.
        a.HasAS1170Factors = HasAs1170Check.Checked
        GetAS1170_Parameters(a)
    End Sub
#Region "PileMinSettings"

    ''' <summary>
    ''' Removes the selected resistance set from _pileFactors and from PileRList at the same index,
    ''' keeping the two in step. Afterwards the first set is selected, or the editor group is hidden
    ''' when none remain. Example: with sets A, B and C and B selected, A and C remain and A becomes
    ''' selected.
    ''' </summary>
    Private Sub BTN_PILER_DEL_Click(sender As Object, e As EventArgs) Handles PileRDeleteButton.Click

        Dim i As Integer = PileRList.SelectedIndex
        If i < 0 Then
            Exit Sub
        End If
        Try
            _pileFactors.RemoveAt(i)
            PileRList.Items.RemoveAt(i)
            If _pileFactors.Count = 0 Then
                GroupBoxThree.Visible = False
            Else
                PileRList.SelectedIndex = 0
                GroupBoxThree.Visible = True
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Appends a set created with PileType 0, which the list shows as "Cast in place". The new set
    ''' is not selected, so the editor keeps showing the previous one.
    ''' </summary>
    Private Sub BTN_PILER_ADD_Click(sender As Object, e As EventArgs) Handles PileRAddButton.Click
        Dim a As New PileResistanceFactors(0)
        a.PileType = 0
        _pileFactors.Add(a)
        PileRList.Items.Add(GetLstItemPiler(a))
    End Sub

    Private Sub BTN_ADD_NEW_PILER_Click(sender As Object, e As EventArgs) Handles AddNewPileRButton.Click
    End Sub


    ''' <summary>
    ''' Rebuilds the list from the given sets. Selecting index 0 raises SelectedIndexChanged, which
    ''' shows the first set in the editor; an empty list leaves no selection.
    ''' </summary>
    Private Sub UpdateLstPiler(ByRef a As List(Of PileResistanceFactors))
        PileRList.Items.Clear()
        For Each Item In a
            PileRList.Items.Add(GetLstItemPiler(Item))
        Next
        If a.Count > 0 Then
            PileRList.SelectedIndex = 0
        End If
    End Sub
    ''' <summary>
    ''' Maps PileType to list text: 0, 1 and 2 have their own labels, and every other value falls
    ''' through to the last one.
    ''' </summary>
    Private Function GetLstItemPiler(ByRef a As PileResistanceFactors) As String
        Dim PT As String
        Select Case a.PileType
            Case 0
                PT = "Cast in place"
            Case 1
                PT = "Driven"
            Case 2
                PT = "Unknown"
            Case Else
                PT = "Prominant"
        End Select
        Return PT

    End Function
    ''' <summary>
    ''' Rebuilds the grid with one row per layer: the label in column 0, then base, side, tip and
    ''' total side factors in columns 1 to 4. i counts the rows added, so row i shows layer i, which
    ''' is the index CellValidating writes back to.
    ''' </summary>
    Private Sub UpdateDVD_PileResistanceSets(ByRef a As PileResistanceFactors, ByRef b As DataGridView)
        b.Rows.Clear()
        Dim i As Integer = -1
        For Each Item In a.Layers
            i += 1
            b.Rows.Add()
            b.Item(0, i).Value = Item.Label
            b.Item(1, i).Value = Item.BaseFactor
            b.Item(2, i).Value = Item.SideFactor
            b.Item(3, i).Value = Item.TipFactor
            b.Item(4, i).Value = Item.SideTotalFactor
        Next
    End Sub

    ''' <summary>
    ''' Writes an edited cell straight into the layer at the same row of the selected set. Column 0
    ''' is stored as text; columns 1 to 4 must first pass CDbl. Example: typing "abc" in column 2
    ''' makes CDbl throw, e.Cancel keeps the user in the cell, and SideFactor keeps its old value.
    ''' </summary>
    Private Sub DGV_PileR_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles PileRGrid.CellValidating
        Dim i As Integer = PileRList.SelectedIndex
        If i < 0 Then
            Exit Sub
        End If

        Select Case e.ColumnIndex
            Case 0
                _pileFactors(i).Layers(e.RowIndex).Label = e.FormattedValue
            Case 1, 2, 3, 4
                Try
                    Dim test As Double = CDbl(e.FormattedValue)
                    Select Case e.ColumnIndex
                        Case 1
                            _pileFactors(i).Layers(e.RowIndex).BaseFactor = e.FormattedValue
                        Case 2
                            _pileFactors(i).Layers(e.RowIndex).SideFactor = e.FormattedValue
                        Case 3
                            _pileFactors(i).Layers(e.RowIndex).TipFactor = e.FormattedValue
                        Case 4
                            _pileFactors(i).Layers(e.RowIndex).SideTotalFactor = e.FormattedValue
                    End Select
                Catch ex As Exception
                    ' Any exception in the block cancels the edit, including one raised for a row
                    ' that has no matching layer.
                    e.Cancel = True
                End Try
        End Select

    End Sub

    ''' <summary>
    ''' Only checks for a selection; no work follows validation.
    ''' </summary>
    Private Sub DGV_PileR_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles PileRGrid.CellValidated
        Dim i As Integer = PileRList.SelectedIndex
        If i < 0 Then
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' With no selection the editor group is hidden. Otherwise it is shown and filled from the
    ''' selected set.
    ''' </summary>
    Private Sub LST_PILE_R_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PileRList.SelectedIndexChanged
        Dim i As Integer = PileRList.SelectedIndex
        If i < 0 Then
            GroupBoxThree.Visible = False
            Exit Sub
        End If
        GroupBoxThree.Visible = True

        UpdatePileRform(_pileFactors(i))


    End Sub

#End Region


End Class
