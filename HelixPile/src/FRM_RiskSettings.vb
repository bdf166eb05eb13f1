''' <summary>
''' Edits a design stage's pile testing method, risk rating fields, tested-pile percentage and
''' high-redundancy flag in a modal dialog. The constructor fills the testing-method list, loads the
''' chosen stage's values into the controls and shows the form, and control returns to it once OK or
''' Cancel hides the form. The GetVals field, set only by OK, then decides whether the control
''' values are copied back into that stage or into a run of stages.
''' </summary>
Public Class FRM_RiskSettings
    Public GetVals As Boolean


    ''' <summary>
    ''' The list is filled before UpdateFrm so the stored method index has an item to select, and
    ''' ShowDialog blocks here until a button hides the form, so values are written back only after
    ''' the user is done.
    ''' </summary>
    Sub New(ByRef DS As Object, ByRef MyN As Object)

        ' This call is required by the designer.
        InitializeComponent()

        'Initialize the form to start on
        For i = BinaryResources.GetInt(1) To BinaryResources.GetInt(17) Step BinaryResources.GetInt(0)
            TestingMethodCombo.Items.Add(MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings.ReturnTestDescribe(i))
        Next
        UpdateFrm(DS, MyN)


        ' Add any initialization after the InitializeComponent() call.
        Me.ShowDialog()
        'If getting values then change these stats
        If DirectCast(Me, FRM_RiskSettings).GetVals Then

            GetForm(DS, MyN)

        End If

    End Sub

    ''' <summary>
    ''' Also fires when UpdateFrm sets SelectedIndex, so the details panel already matches the
    ''' loaded stage when the dialog opens.
    ''' </summary>
    Private Sub CBX_TestingMethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TestingMethodCombo.SelectedIndexChanged

        If TestingMethodCombo.SelectedIndex > BinaryResources.GetInt(0) Then
            TestingDetailsPanel.Visible = (BinaryResources.GetInt(0) <> 0)
        Else
            TestingDetailsPanel.Visible = (BinaryResources.GetInt(1) <> 0)
        End If

    End Sub

    Private Sub UpdateFrm(ByRef DS As SummaryTableBuilder.DesignSection, ByRef StageNo As Integer)

        ' A stored index outside the list's item range makes this assignment throw.
        TestingMethodCombo.SelectedIndex = DS.Stages(StageNo).GeneralInfo.PileTestingMethod

        'Get Risk Rating
        Dim Rsk As MOD_RiskRatingClass.PileRiskRating = DS.Stages(StageNo).GeneralInfo.RiskSettings

        GeotechDataBox.Text = Rsk.AmountAndQualityOfGeotechnicalData
        DesignMethodBox.Text = Rsk.DesignAdoptedMethod
        ExperienceBox.Text = Rsk.ExperienceWithSimilar
        InvestigationBox.Text = Rsk.ExtendGroundInvestigation
        ComplexityBox.Text = Rsk.GeologicalComplexity
        ConstructionControlBox.Text = Rsk.LevelOfConstructionControl
        MonitoringBox.Text = Rsk.LevelOfPerfomanceMonitoringAfterConstruction
        GeotechMethodBox.Text = Rsk.MethodOfAssesmentGeotechParameters
        InSituBox.Text = Rsk.MethodOfUtilizingInSituAndInstallation

        PercentPilesBox.Text = DS.Stages(StageNo).GeneralInfo.PercentTestedPiles
        HighRedundancyCheck.Checked = Rsk.IsHighRedundancy

    End Sub
    ''' <summary>
    ''' With the all-stages box checked, every stage from the stored start index through
    ''' GetNumberOfStages gets the same values; otherwise only StageNo is written.
    ''' </summary>
    Private Sub GetForm(ByRef DS As SummaryTableBuilder.DesignSection, ByRef StageNo As Integer)

        Dim CurrentStageInt As Integer = StageNo
        Dim FinalStageInt As Integer = StageNo
        If AllStagesCheckBox.Checked Then
            CurrentStageInt = BinaryResources.GetInt(1)
            FinalStageInt = DS.GetNumberOfStages
        End If

        'Get Values
        For i = CurrentStageInt To FinalStageInt Step BinaryResources.GetInt(0)

            'Get Values for for specific stage
            GetValsStage(DS.Stages(i))

        Next

    End Sub

    ''' <summary>
    ''' Mirrors UpdateFrm field for field, so a field added to one must be added to the other or it
    ''' will not round-trip.
    ''' </summary>
    Private Sub GetValsStage(ByRef Stage As StageListHelpers.StageSettings)

        Stage.GeneralInfo.PileTestingMethod = TestingMethodCombo.SelectedIndex

        'Get Risk Rating
        Dim Rsk As MOD_RiskRatingClass.PileRiskRating = Stage.GeneralInfo.RiskSettings

        Rsk.AmountAndQualityOfGeotechnicalData = GeotechDataBox.Text
        Rsk.DesignAdoptedMethod = DesignMethodBox.Text
        Rsk.ExperienceWithSimilar = ExperienceBox.Text
        Rsk.ExtendGroundInvestigation = InvestigationBox.Text
        Rsk.GeologicalComplexity = ComplexityBox.Text
        Rsk.LevelOfConstructionControl = ConstructionControlBox.Text
        Rsk.LevelOfPerfomanceMonitoringAfterConstruction = MonitoringBox.Text
        Rsk.MethodOfAssesmentGeotechParameters = GeotechMethodBox.Text
        Rsk.MethodOfUtilizingInSituAndInstallation = InSituBox.Text


        Stage.GeneralInfo.PercentTestedPiles = PercentPilesBox.Text

        Rsk.IsHighRedundancy = HighRedundancyCheck.Checked

    End Sub

    ''' <summary>
    ''' Hiding ends the modal ShowDialog in the constructor, which reads GetVals right after.
    ''' </summary>
    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click

        GetVals = BinaryResources.GetInt(0) <> 0
        Me.Hide()

    End Sub


    ''' <summary>
    ''' GetVals keeps its default False here, so no stage is changed.
    ''' </summary>
    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub
End Class
