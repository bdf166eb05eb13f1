' Dialog for choosing how soil codes apply to the stages of one design section: no code, one code
' case, or multiple codes, and for which stages. Each constructor fills the controls, shows the
' form modally and, only if OK was pressed, copies the choice into the stages of
' CountryLookup.DesignSections(nDES), then calls ResetCalculatedDesignSection on
' MOD_3D_Project.DesignSections(nDES). Picking a code refills the case list through the code
' list's SelectedIndexChanged handler. GetVals, set by OK, and nDES, set before any control is
' filled, are the state the steps share.
Imports HelixPile.CountryLookup
Imports HelixPile.funcs

Public Class FRM_Select_SoilCode
    ''' <summary>
    ''' Stays False unless OK is clicked; after Cancel the constructors write nothing back.
    ''' </summary>
    Public GetVals As Boolean
    ''' <summary>
    ''' Index of the edited design section; set in each constructor before UpdateMyFRM so every
    ''' later lookup uses it.
    ''' </summary>
    Dim nDES As Integer
    ''' <summary>
    ''' MyN is the stage the dialog opens for. Construction blocks at ShowDialog until the form
    ''' hides, and stage values are written only after that.
    ''' </summary>
    Public Sub New(MyN As Integer, nDES1 As Integer)


        ' This call is required by the designer.
        InitializeComponent()
        nDES = nDES1
        ' Add any initialization after the InitializeComponent() call.
        UpdateMyFRM(CountryLookup.DesignSections(nDES).Stages(MyN))
        ' These boxes double as start and end of the stage range read by GetFRMvalues, prefilled
        ' with the current and last stage index, e.g. stage 2 of 5 stages gives 2 and 4.
        FirstStageBox.Text = MyN
        StageCountBox.Text = CountryLookup.DesignSections(nDES).Stages.Count - 1
        ShowDialog()
        If GetVals Then
            GetFRMvalues(MyN)
            MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections(nDES), False)
        End If
    End Sub
    ''' <summary>
    ''' Takes code index, case index and ForceCodeB from the caller instead of stage MyN; the form
    ''' is then limited to one code case applied to all stages.
    ''' </summary>
    Public Sub New(MyN As Integer, nDES1 As Integer, ByRef ForceCodeB As Boolean, ByRef CodeIndex As Integer, ByRef CaseIndex As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        nDES = nDES1
        ' Add any initialization after the InitializeComponent() call.
        UpdateMyFRM(CodeIndex, CaseIndex, ForceCodeB)
        FirstStageBox.Text = MyN
        StageCountBox.Text = CountryLookup.DesignSections(nDES).Stages.Count - 1
        ShowDialog()
        If GetVals Then
            GetFRMvalues(MyN)
            MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections(nDES), False)
        End If
    End Sub

    Private Sub RBTN_OK__Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles OkButton.Click
        ' Hide rather than Close lets ShowDialog return to the constructor with the controls still
        ' readable.
        GetVals = True
        Me.Hide()

    End Sub

    Private Sub UpdateMyFRM(ByRef DS As StageListHelpers.StageSettings)
        Dim columnIndex As Integer
        For columnIndex = 0 To SoilCodeDefaults.Columns.GetUpperBound(0)
            CodeComboBox.Items.Add(SoilCodeDefaults.Columns(columnIndex).Name)
        Next
        ' Each SelectedIndex change runs CBX_SoilCode_SelectedIndexChanged, which refills the case
        ' list for the chosen code and selects case 0, so the list matches the stored code before
        ' the stored case index is applied.
        CodeComboBox.SelectedIndex = 0
        CodeComboBox.SelectedIndex = DS.SoilCode_Index
        CaseComboBox.SelectedIndex = DS.SoilCode_Case
        ' Multiple codes take precedence over SoilCode_Use; the no-code option is checked only
        ' when both are False.
        If DS.UseMultipleCodes Then
            MultiCodesRadio.Checked = True
        Else
            If DS.SoilCode_Use Then
                OneCaseRadio.Checked = True
            Else
                NoCodeRadio.Checked = True
            End If
        End If
    End Sub
    Private Sub UpdateMyFRM(ByRef fsi As Integer, ByRef fci As Integer, c As Boolean)
        Dim columnIndex As Integer
        For columnIndex = 0 To SoilCodeDefaults.Columns.GetUpperBound(0)
            CodeComboBox.Items.Add(SoilCodeDefaults.Columns(columnIndex).Name)
        Next
        CodeComboBox.SelectedIndex = 0
        CodeComboBox.SelectedIndex = fsi
        CaseComboBox.SelectedIndex = fci
        ' Only the one-case option stays visible; with c True the case can still be picked but not
        ' the code.
        OneCaseRadio.Checked = True
        MultiCodesRadio.Visible = False
        NoCodeRadio.Visible = False
        If c Then
            OneCaseRadio.Enabled = False
            CodeComboBox.Enabled = False
        End If
        ' Scope is fixed to all stages and its group disabled, so GetFRMvalues writes stage 0
        ' through the last.
        AllStagesRadio.Checked = True
        CaseGroup.Enabled = False
    End Sub
    ''' <summary>
    ''' Writes the choice into stages V1..V2 of the current section. If no scope option is checked,
    ''' V1 and V2 keep their zero defaults and only stage 0 is written.
    ''' </summary>
    Private Sub GetFRMvalues(ByRef N As Integer)
        Dim V1 As Integer
        Dim V2 As Integer
        Dim n_end As Integer
        n_end = CountryLookup.DesignSections(nDES).Stages.Count - 1

        If AllStagesRadio.Checked Then
            V1 = 0
            V2 = n_end
        End If
        If CurrentStageRadio.Checked Then
            V1 = N
            V2 = N
        End If
        If RangeRadio.Checked Then
            ' Range mode reads the two boxes as first and last stage index, both inclusive.
            V1 = FirstStageBox.Text
            V2 = StageCountBox.Text
        End If
        Try
            Dim x1 As Boolean = MultiCodesRadio.Checked
            Dim x2 As Boolean = OneCaseRadio.Checked
            Dim Code_Case As Integer = CaseComboBox.SelectedIndex
            Dim Code_Index As Integer = CodeComboBox.SelectedIndex
            ' Multiple codes go to every stage only after a yes answer; a no returns before any
            ' stage changes.
            If x1 Then
                Dim aviz As Integer
                aviz = MsgBox("Την τρέχουσα Λυγισμική Επιφάνεια την θέτω χρήση για όλα τα Στάδια;", vbYesNo, "")
                If aviz = vbYes Then
                    V1 = 0
                    V2 = CountryLookup.DesignSections(nDES).Stages.Count - 1
                Else
                    Return
                End If
            End If
            ' Flags are set on each stage in the span; code index and case change only in one-case
            ' mode, so other modes keep the earlier stored selection. An exception part-way, such
            ' as an index past the last stage, is swallowed with earlier stages already updated.
            For i1 As Integer = V1 To V2
                CountryLookup.DesignSections(nDES).Stages(i1).UseMultipleCodes = x1
                CountryLookup.DesignSections(nDES).Stages(i1).SoilCode_Use = x2
                If x2 Then
                    CountryLookup.DesignSections(nDES).Stages(i1).SoilCode_Index = Code_Index
                    CountryLookup.DesignSections(nDES).Stages(i1).SoilCode_Case = Code_Case
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Each option handler runs on both CheckedChanged and Click but acts only while its own option
    ''' is checked, so running twice per click gives the same result.
    ''' </summary>
    Private Sub RB_Code_No_CheckedChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles NoCodeRadio.CheckedChanged, NoCodeRadio.Click
        If NoCodeRadio.Checked Then
            CodeLabel.Visible = False
            CaseComboBox.Enabled = False
            CodeComboBox.Enabled = False
            EditCodesButton.Visible = False
        End If

    End Sub

    Private Sub RB_Code_OneCase_CheckedChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles OneCaseRadio.CheckedChanged, OneCaseRadio.Click
        If OneCaseRadio.Checked Then
            CodeLabel.Visible = False
            CaseComboBox.Visible = False
            CaseComboBox.Enabled = False
            CodeComboBox.Enabled = False
            EditCodesButton.Visible = True
        End If

    End Sub

    Private Sub RB_Code_Multi_CheckedChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles MultiCodesRadio.CheckedChanged, MultiCodesRadio.Click
        If MultiCodesRadio.Checked Then
            CodeLabel.Visible = False
            CaseComboBox.Visible = False
            CaseComboBox.Enabled = True
            CodeComboBox.Enabled = True
            EditCodesButton.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' With nothing chosen SelectedIndex is -1; the exception is swallowed and the case list stays
    ''' empty.
    ''' </summary>
    Private Sub CBX_SoilCode_SelectedIndexChanged(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CodeComboBox.SelectedIndexChanged
        Dim i As Integer = CodeComboBox.SelectedIndex
        Try
            CaseComboBox.Items.Clear()
            Dim j As Integer
            For j = 0 To SoilCodeDefaults.Columns(i).Cases.Count - 1
                CaseComboBox.Items.Add(SoilCodeDefaults.Columns(i).Cases(j).Name)
            Next
            CaseComboBox.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Works on clones of SoilCodeDefaults.ColumnList and the current stage's Mult_Codes flags, so
    ''' the shared list changes only when Codes_Accepted is True.
    ''' </summary>
    Private Sub RBTN_SCODES_EDIT_Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles EditCodesButton.Click

        Dim i As Integer
        Dim j As Integer
        Dim n As Integer
        Dim N_Codes As Integer = SoilCodeDefaults.ColumnList.Count - 1
        Dim Codes(N_Codes) As SoilCodeDefaults.SoilCodeSet
        Dim Codes_Active(N_Codes) As Boolean
        For i = 0 To N_Codes
            Codes(i) = New SoilCodeDefaults.SoilCodeSet
            Codes(i).ResetCases(0)
            Codes(i) = SoilCodeDefaults.ColumnList(i).Clone()
            Codes_Active(i) = CountryLookup.DesignSections(nDES).Stages(CountryLookup.DesignSections(nDES).CurrentStage).Mult_Codes(i)
        Next
        ' A separate copy of the flags is kept because ReDim without Preserve clears Codes_Active
        ' when the list is rebuilt below.
        Dim n1 As Integer = Codes_Active.GetUpperBound(0)
        Dim Codes_Active1(n1) As Boolean
        For i = 0 To n1
            Codes_Active1(i) = Codes_Active(i)
        Next

        Dim nn As Integer = Codes.GetUpperBound(0)
        Dim C_Name(nn) As String
        Dim C_Case(nn) As String
        Dim F_Fr(nn) As Double
        Dim F_C(nn) As Double
        Dim F_Su(nn) As Double
        Dim F_Wall(nn) As Double
        Dim F_ANCH_T(nn) As Double
        Dim F_ANCH_P(nn) As Double

        Dim F_LV(nn) As Double
        Dim F_LP(nn) As Double
        Dim F_EQ(nn) As Double
        Dim F_gDSTAB(nn) As Double
        Dim F_gSTAB(nn) As Double
        Dim F_RES(nn) As Double
        Dim F_DriveEarth(nn) As Double
        Dim F_WaterDR(nn) As Double
        Dim F_WaterRES(nn) As Double
        Dim F_HYDgDST(nn) As Double
        Dim F_HYDgSTAB(nn) As Double

        Dim UseGlobalMultiplierInParatie(nn) As Boolean


        Dim Codes_Accepted As Boolean = False
        ' Only case 0 of each code is gathered into the parallel arrays; other cases are not
        ' carried over.
        For j = 0 To nn

            C_Name(j) = Codes(j).Name
            C_Case(j) = Codes(j).Cases(0).Name
            F_Fr(j) = Codes(j).Cases(0).F_Fr
            F_C(j) = Codes(j).Cases(0).F_C
            F_Su(j) = Codes(j).Cases(0).F_Su
            F_Wall(j) = Codes(j).Cases(0).F_Wall
            F_ANCH_T(j) = Codes(j).Cases(0).F_ANCH_T
            F_ANCH_P(j) = Codes(j).Cases(0).F_ANCH_P

            F_LV(j) = Codes(j).Cases(0).F_LV
            F_LP(j) = Codes(j).Cases(0).F_LP
            F_EQ(j) = Codes(j).Cases(0).F_EQ
            F_gDSTAB(j) = Codes(j).Cases(0).F_gDSTAB
            F_gSTAB(j) = Codes(j).Cases(0).F_gSTAB
            F_RES(j) = Codes(j).Cases(0).F_RES
            F_DriveEarth(j) = Codes(j).Cases(0).F_DriveEarth
            F_WaterDR(j) = Codes(j).Cases(0).F_WaterDR
            F_WaterRES(j) = Codes(j).Cases(0).F_WaterRES
            F_HYDgDST(j) = Codes(j).Cases(0).F_HYDgDST
            F_HYDgSTAB(j) = Codes(j).Cases(0).F_HYDgSTAB
            UseGlobalMultiplierInParatie(j) = Codes(j).Cases(0).UseGlobalMultiplierInParatie
        Next
        Try

            ' When accepted, ColumnList is cleared and rebuilt with one entry per name, each
            ' holding a single case 0 built from the arrays.
            If Codes_Accepted = True Then
                N_Codes = C_Name.GetUpperBound(0)
                ReDim Codes(N_Codes)
                ReDim Codes_Active(N_Codes)
                SoilCodeDefaults.ColumnList.Clear()
                For j = 0 To N_Codes
                    Codes(j) = New SoilCodeDefaults.SoilCodeSet
                    Codes(j).ResetCases(0)
                    SoilCodeDefaults.ColumnList.Add(New SoilCodeDefaults.SoilCodeSet)
                    SoilCodeDefaults.ColumnList(j).ResetCases(0)
                    Codes_Active(j) = Codes_Active1(j)
                    Codes(j).Name = C_Name(j)
                    Codes(j).Cases(0).Name = C_Case(j)
                    Codes(j).Cases(0).F_ANCH_P = F_ANCH_P(j)
                    Codes(j).Cases(0).F_ANCH_T = F_ANCH_T(j)
                    Codes(j).Cases(0).F_C = F_C(j)
                    Codes(j).Cases(0).F_EQ = F_EQ(j)
                    Codes(j).Cases(0).F_Fr = F_Fr(j)
                    Codes(j).Cases(0).F_LP = F_LP(j)
                    Codes(j).Cases(0).F_LV = F_LV(j)
                    Codes(j).Cases(0).F_Su = F_Su(j)
                    Codes(j).Cases(0).F_Wall = F_Wall(j)
                    Codes(j).Cases(0).F_gDSTAB = F_gDSTAB(j)
                    Codes(j).Cases(0).F_gSTAB = F_gSTAB(j)
                    Codes(j).Cases(0).F_RES = F_RES(j)
                    Codes(j).Cases(0).F_DriveEarth = F_DriveEarth(j)
                    Codes(j).Cases(0).F_WaterDR = F_WaterDR(j)
                    Codes(j).Cases(0).F_WaterRES = F_WaterRES(j)
                    Codes(j).Cases(0).F_HYDgDST = F_HYDgDST(j)
                    Codes(j).Cases(0).F_HYDgSTAB = F_HYDgSTAB(j)
                    Codes(j).Cases(0).UseGlobalMultiplierInParatie = UseGlobalMultiplierInParatie(j)
                    SoilCodeDefaults.ColumnList(j) = Codes(j)
                    SoilCodeDefaults.ColumnList(j).Cases(0) = Codes(j).Cases(0)
                Next
                ' Flags go to every stage of the section at UnitConversions.SelectedLoadCase, not
                ' nDES.
                n = UnitConversions.SelectedLoadCase
                For i = 0 To CountryLookup.DesignSections(n).Stages.Count - 1
                    For j = 0 To Codes_Active.GetUpperBound(0)
                        ' CInt on a Boolean gives -1 for True and 0 for False, which is what
                        ' Mult_CodesIsIncludedSet receives.
                        CountryLookup.DesignSections(n).Stages(i).Mult_CodesIsIncludedSet(j, CInt(Codes_Active(j)))
                    Next
                Next
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' GetVals stays False, so the constructor skips writing values and resetting the section.
    ''' </summary>
    Private Sub RBTN_Cancel__Click(ByVal a As System.Object, ByVal b As System.EventArgs) Handles CancelButton.Click
        Me.Hide()

    End Sub
End Class
