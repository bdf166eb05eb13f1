' Modal dialog that edits the custom tip response settings of design-section stages. The
' constructor turns the section number into an index, loads the chosen stage's settings into the
' controls, and shows the form. After the form closes, it writes the values back only if OK set
' getVALS. The values go to one stage, every stage of that section, or every stage of all
' sections.
Imports CountryLookup

Public Class FRM_TipResponseFactors
    Public getVALS As Boolean
    Friend Sub New(ByRef DSnumber As Integer, ByRef Stagenumber As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        Dim DSindex As Integer = MOD_DesignSection.GetMyDSparent(CountryLookup.Project3D.DesignSections, DSnumber)

        updateFRM(CountryLookup.Project3D.DesignSections(DSindex).Stages(Stagenumber).GeneralInfo)


        ' Execution blocks here until either button calls Hide, so the write-back below only runs
        ' after the dialog closes.
        Me.ShowDialog()

        If getVALS Then
            If AllStagesCheckBox.Checked Then
                For Each St As StageSettings In CountryLookup.Project3D.DesignSections(DSindex).Stages
                    getFRM(St.GeneralInfo)
                Next
            Else
                getFRM(CountryLookup.Project3D.DesignSections(DSindex).Stages(Stagenumber).GeneralInfo)
            End If
            ' This is checked separately from AllStagesCheckBox, so it can overwrite stages
            ' already written above with the same values.
            If AllSectionsCheckBox.Checked Then
                For Each DS As SummaryTableBuilder.DesignSection In CountryLookup.Project3D.DesignSections
                    For Each St As StageSettings In DS.Stages
                        getFRM(St.GeneralInfo)
                    Next
                Next
            End If
        End If
    End Sub

    Private Sub updateFRM(ByRef myFRM As Helical_Analysis_Settings)
        ConsiderFactorsCheckBox.Checked = myFRM.ConsiderCustomTipResponse
        BaseResistanceTextBox.Text = myFRM.mTipBaseResistance
        ElasticResponseTextBox.Text = myFRM.mTipElasticResponse
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        getVALS = True
        Me.Hide()


    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

    Private Sub getFRM(ByRef myFRM As Helical_Analysis_Settings)
        myFRM.ConsiderCustomTipResponse = ConsiderFactorsCheckBox.Checked
        ' Non-numeric text makes TryParse store 0 in the field rather than keep its previous
        ' value.
        Double.TryParse(BaseResistanceTextBox.Text, myFRM.mTipBaseResistance)
        Double.TryParse(ElasticResponseTextBox.Text, myFRM.mTipElasticResponse)

    End Sub

    Private Sub CHK_ConsiderFactors_CheckedChanged(sender As Object, e As EventArgs) Handles ConsiderFactorsCheckBox.CheckedChanged
        ' This also fires when updateFRM changes Checked, so the panel matches the loaded setting.
        FactorsPanel.Visible = ConsiderFactorsCheckBox.Checked
    End Sub
End Class
