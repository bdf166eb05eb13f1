''' <summary>
''' Lets the user edit pile plugging settings for one stage of a design section in a modal dialog.
''' The constructor loads the stage's settings into the controls, shows the form, and copies the
''' edited values back only after OK. When the user ticks the apply boxes, the same values go to
''' every stage of the parent section or of all sections. The affected sections' calculated results
''' are then reset.
''' </summary>
Public Class FRM_PilePlugging

    ''' <summary>
    ''' Only the OK handler sets this; the constructor checks it after ShowDialog returns, so Cancel
    ''' leaves the settings unchanged.
    ''' </summary>
    Public GetVals As Boolean = False

    Friend Sub New(ByRef DSnumb As Integer, ByRef stage As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Dim parentDS = GetMyDSparent(CountryLookup.Project3D.DesignSections, DSnumb)


        updateFRM(CountryLookup.DesignSections(parentDS).Stages(stage).GeneralInfo)
        ' ShowDialog blocks here until OK or Cancel hides the form.
        Me.ShowDialog()

        'GetData
        If Me.GetVals Then

            GetForm(CountryLookup.DesignSections(parentDS).Stages(stage).GeneralInfo)

            'APPLY to ALL Stages
            If ApplyToAllStagesCheckBox.Checked Then
                For staNO = 0 To CountryLookup.DesignSections(parentDS).Stages.Count - 1
                    GetForm(CountryLookup.DesignSections(parentDS).Stages(staNO).GeneralInfo)
                Next
                ' Clears the section's calculated results after its stages change, then
                ' re-examines links for this section against all sections.
                SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.DesignSections(parentDS), False)
                SummaryTableBuilder.ExamineAllLinks(parentDS, CountryLookup.DesignSections())
            End If
            'APPLY to All Design Sections
            If ApplyToAllSectionsCheckBox.Checked Then
                ' GetUpperBound(0) is inclusive, so the loop reaches the last design section.
                For ip = 0 To CountryLookup.DesignSections.GetUpperBound(0)
                    For staNO = 0 To CountryLookup.DesignSections(ip).Stages.Count - 1
                        GetForm(CountryLookup.DesignSections(ip).Stages(staNO).GeneralInfo)
                    Next
                    SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.DesignSections(ip), False)
                Next
            End If
        End If
    End Sub

#Region "BUTTONS"

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        'save
        Me.GetVals = True
        ' Hiding rather than closing lets ShowDialog return while the controls still hold the
        ' values GetForm reads.
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        'do nothing on soil CSL
        Me.Hide()
    End Sub

    Private Sub CBX_PlugDepth_SelectedIndexChanged(sender As Object, e As EventArgs) Handles DepthModeComboBox.SelectedIndexChanged

        Select Case DepthModeComboBox.SelectedIndex

            ' Index 0 hides the user depth entry and index 1 shows it; other indexes leave it as
            ' it is.
            Case 0
                UserDepthPanel.Visible = False

            Case 1
                UserDepthPanel.Visible = True

        End Select
    End Sub

#End Region

#Region "FORM"

    Private Sub updateFRM(ByRef stage As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

        AnalysisMethodComboBox.SelectedIndex = stage.PlugAnalysisMethod 'initialized to Pile Axis
        DepthModeComboBox.SelectedIndex = stage.PlugDepthMode
        UserDepthTextBox.Text = stage.PlugDepthUser
        KFactorTextBox.Text = stage.PlugKfactor
        DepthUnitLabel.Text = CountryLookup.GeneralInfo.Panel

    End Sub

    Private Sub GetForm(ByRef stage As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

        stage.PlugAnalysisMethod = AnalysisMethodComboBox.SelectedIndex
        stage.PlugDepthMode = DepthModeComboBox.SelectedIndex 'initialized to Pile Axis
        stage.PlugDepthUser = UserDepthTextBox.Text
        stage.PlugKfactor = KFactorTextBox.Text

    End Sub

#End Region

End Class
