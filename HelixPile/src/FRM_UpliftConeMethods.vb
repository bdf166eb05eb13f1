''' <summary>
''' A modal dialog that edits a stage's three uplift cone settings. The constructor copies the
''' settings into the controls, shows the dialog, and after OK writes the control values back to
''' that stage. If the apply-to-sections box is also checked, it writes them to the matching stage
''' of each other design section in CountryLookup. GetVals, set only by OK, tells the constructor
''' whether to write anything.
''' </summary>
Public Class FRM_UpliftConeMethods

    Friend Sub New(ByRef DS As SummaryTableBuilder.DesignSection, ByRef StageNum As Integer, ByRef index As Integer)

        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        UpdateFRM(DS.Stages(StageNum).GeneralInfo)
        ' This blocks until OK or Cancel hides the form, so the code below runs only after the
        ' user answers.
        ShowDialog()

        If GetVals Then
            GetFRM(DS.Stages(StageNum).GeneralInfo)
            ' An upper bound of 0 means there is a single section, so there is nothing else to
            ' update.
            If ApplyToSectionsCheckBox.Checked And CountryLookup.DesignSections().GetUpperBound(0) <> 0 Then

                For i = 0 To CountryLookup.DesignSections().GetUpperBound(0)
                    If i <> index Then
                        Dim StgNum = StageNum
                        ' Example: with StageNum 3 and a section whose GetNumberOfStages is 1,
                        ' stage 1 of that section is written.
                        StgNum = Math.Min(StgNum, CountryLookup.DesignSections(i).GetNumberOfStages())
                        GetFRM(CountryLookup.DesignSections(i).Stages(StgNum).GeneralInfo)
                    End If
                Next
            End If
        End If
    End Sub

    Private Sub GetFRMDS(ByRef DS As SummaryTableBuilder.DesignSection, ByRef StageIndex As Integer)
        If ApplyToAllCheckBox.Checked Then
            ' The loop is inclusive, covering stages 0 through GetNumberOfStages, and the
            ' calculated results of DS are reset afterwards.
            For i = 0 To DS.GetNumberOfStages()
                GetFRM(DS.Stages(i).GeneralInfo)
            Next
        Else
            GetFRM(DS.Stages(StageIndex).GeneralInfo)
        End If
        SummaryTableBuilder.ResetCalculatedDesignSection(DS, False)

    End Sub
    Private Sub UpdateFRM(ByRef LIC As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
        ' The combo index is offset by one, so method -1 shows as index 0; GetFRM subtracts the
        ' one back.
        MethodComboBox.SelectedIndex = LIC.UpliftConeMethod + 1
        DiameterMethodComboBox.SelectedIndex = LIC.UpliftDiameterMethod
        DiameterLimitTextBox.Text = LIC.UpliftDiameterLimit
    End Sub
    Private Sub GetFRM(ByRef LIC As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
        LIC.UpliftConeMethod = MethodComboBox.SelectedIndex - 1
        LIC.UpliftDiameterMethod = DiameterMethodComboBox.SelectedIndex
        ' CDbl throws if the box holds non-numeric text.
        LIC.UpliftDiameterLimit = CDbl(DiameterLimitTextBox.Text)
    End Sub


    Private Sub CBX_LIMIT_SelectedIndexChanged(a As Object, b As EventArgs) Handles DiameterMethodComboBox.SelectedIndexChanged
        If DiameterMethodComboBox.SelectedIndex > 0 Then
            LimitPanel.Visible = False
        Else
            LimitPanel.Visible = True
        End If
    End Sub

    Private Sub CBX_METHOD_SelectedIndexChanged(a As Object, b As EventArgs) Handles MethodComboBox.SelectedIndexChanged
        If MethodComboBox.SelectedIndex > 0 Then
            MethodPanel.Visible = False
        Else
            MethodPanel.Visible = True
        End If
    End Sub

    Private Sub BTNOk_Click(a As Object, b As EventArgs) Handles OkButton.Click
        ' Cancel leaves this False, so nothing is written.
        GetVals = True
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(a As Object, b As EventArgs) Handles CancelButton.Click

        Me.Hide()
    End Sub

    Public GetVals As Boolean
End Class
