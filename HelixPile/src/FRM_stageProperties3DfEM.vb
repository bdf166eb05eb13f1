''' <summary>
''' A settings dialog for staged 3D finite-element runs. It shows one stage's analysis, solver and
''' substep values, plus project-wide minimum-cohesion and admissible-deflection values. On OK it
''' writes them back to that stage, a chosen stage or a range of stages. The constructor fills the
''' three stage combos first, then loads the controls from the given stage, then sets the combo
''' selections. OK calls the list overload of GetForm, which calls the single-stage overload for
''' each index in the range. Cancel closes without writing anything.
''' </summary>
Public Class FRM_stageProperties3DfEM
    Public StagePropsref As List(Of FEM3D_Stage_properties)
    Public MyStageIndex As Integer
    Public Sub New(ByRef StageProps As List(Of FEM3D_Stage_properties), ByRef Stg As Integer, ByRef changeToDyna As Boolean)
        ' This call is required by the designer.
        InitializeComponent()
        MyStageIndex = Stg
        StagePropsref = StageProps
        ' The combos must be filled before their SelectedIndex is set below, or those assignments
        ' would fall outside the item range.
        UpdateStageListComboBox(ApplyToStageCombo)
        UpdateStageListComboBox(FromStageCombo)
        UpdateStageListComboBox(FromStageToStageEndCombo)
        UpdateMyFRM(StageProps(Stg))
        ApplyToStageCombo.SelectedIndex = MyStageIndex
        FromStageCombo.SelectedIndex = 0
        ' The stage combos hold items 0 through MaxNumberOfStages, so this index picks the last
        ' item as the default range end.
        FromStageToStageEndCombo.SelectedIndex = CountryLookup.Project3D.MaxNumberOfStages()
        ' This runs after UpdateMyFRM has set the stored analysis type, so it replaces that value;
        ' the SelectedIndexChanged handler then shows the dynamic panel for index 2.
        If changeToDyna = True Then
            AnalysisTypeCombo.SelectedIndex = 2
        End If
        ' Add any initialization after the InitializeComponent() call.

    End Sub
    ''' <summary>
    ''' Each item's text is "i - stage", and an item's position equals its stage number, so
    ''' SelectedIndex is used directly as a stage index.
    ''' </summary>
    Sub UpdateStageListComboBox(ByRef CBX As ComboBox)
        CBX.Items.Clear()
        For i As Integer = 0 To CountryLookup.Project3D.MaxNumberOfStages()
            Dim txt = ""
            If txt = "" Then txt = i & " - stage"
            CBX.Items.Add(txt)
        Next
    End Sub

    Private Sub UpdateMyFRM(ByRef props As FEM3D_Stage_properties)

        UseArcLengthCheck.Checked = props.UseArcLengthControl

        InitialIncrementBox.Text = props.FE_InitialSubStepIncrement
        SubStepToleranceBox.Text = props.FE_SubStepRelativeTolerance

        AnalysisTypeCombo.SelectedIndex = props.AnalysisType

        DynaDtBox.Text = props.dynaDt
        DynaNBox.Text = props.dynaN
        ConsDurationBox.Text = props.Cons_Duration

        CombineAlgosCheck.Checked = props.combineAlgos

        AlgorithmCombo.SelectedIndex = props.Algorithm
        SubstepMethodCombo.SelectedIndex = props.substepMethod
        DesiredMaxIterationsBox.Text = props.desired_max_it
        DesiredMinIterationsBox.Text = props.desired_min_it
        MaxIterationsBox.Text = props.max_iterations
        OverRelaxationBox.Text = props.over_relaxation
        ' Unlike the substep handler, which tests for index 0, this load-time check compares
        ' against the stage's substepMethod_onlyDecrease value.
        If SubstepMethodCombo.SelectedIndex = props.substepMethod_onlyDecrease Then
            DesiredMaxIterationsBox.Enabled = False
            DesiredMinIterationsBox.Enabled = False
        Else
            DesiredMaxIterationsBox.Enabled = True
            DesiredMinIterationsBox.Enabled = True
        End If

        ' These values live on the project, not on the stage, so every stage shows the same ones.
        UseMinCohesionCheck.Checked = CountryLookup.Project3D.ModelProperties.UseMinimumCohesion
        MinCohesionBox.Text = CountryLookup.Project3D.ModelProperties.MinCohesion
        ProjectInfoLabel.Text = CountryLookup.Project3D.GeneralInfo.PileAdmissibleDeflection

    End Sub

    ''' <summary>
    ''' Mirrors UpdateMyFRM field by field. It also writes the shared project values, so they are
    ''' set once for each stage in the range; the last write wins, and all writes are the same.
    ''' </summary>
    Private Sub GetForm(ByRef props As FEM3D_Stage_properties)
        props.UseArcLengthControl = UseArcLengthCheck.Checked

        props.FE_SubStepRelativeTolerance = SubStepToleranceBox.Text
        props.FE_InitialSubStepIncrement = InitialIncrementBox.Text


        props.AnalysisType = AnalysisTypeCombo.SelectedIndex
        props.dynaDt = DynaDtBox.Text
        props.dynaN = DynaNBox.Text
        props.Cons_Duration = ConsDurationBox.Text
        props.combineAlgos = CombineAlgosCheck.Checked

        props.Algorithm = AlgorithmCombo.SelectedIndex

        props.substepMethod = SubstepMethodCombo.SelectedIndex
        props.desired_max_it = DesiredMaxIterationsBox.Text
        props.desired_min_it = DesiredMinIterationsBox.Text
        props.max_iterations = MaxIterationsBox.Text
        props.over_relaxation = OverRelaxationBox.Text

        CountryLookup.Project3D.ModelProperties.UseMinimumCohesion = UseMinCohesionCheck.Checked
        CountryLookup.Project3D.ModelProperties.MinCohesion = MinCohesionBox.Text
        CountryLookup.Project3D.GeneralInfo.PileAdmissibleDeflection = ProjectInfoLabel.Text

    End Sub

    ''' <summary>
    ''' If neither radio button is checked, the whole list from 0 to Count - 1 is written. With a
    ''' range start of 3 and an end of 1, the loop runs zero times and nothing changes.
    ''' </summary>
    Private Sub GetForm(ByRef propsList As List(Of FEM3D_Stage_properties))
        Dim xa1 As Integer = 0
        Dim xa2 As Integer = propsList.Count - 1

        If ApplyToStageRadio.Checked Then
            xa1 = ApplyToStageCombo.SelectedIndex
            xa2 = xa1
        End If
        If ApplyFromStageRadio.Checked Then
            xa1 = FromStageCombo.SelectedIndex
            xa2 = FromStageToStageEndCombo.SelectedIndex
        End If

        For i = xa1 To xa2 Step 1
            GetForm(propsList(i))
        Next

    End Sub

    Private Sub RB_Apply_ToStage_CheckedChanged(sender As Object, e As EventArgs) Handles ApplyToStageRadio.CheckedChanged
        ApplyToStageCombo.Enabled = ApplyToStageRadio.Checked
    End Sub

    Private Sub RB_Apply_FromStageToStage_CheckedChanged(sender As Object, e As EventArgs) Handles ApplyFromStageRadio.CheckedChanged
        FromStageToStagePanel.Enabled = ApplyFromStageRadio.Checked
    End Sub

    Public Sub Form_loading(sender As Object, e As EventArgs) Handles Me.Load
        VoiceCommands.EnableTracing = True
    End Sub

    Public Sub Form_VisibleChanged(sender As Object, e As EventArgs) Handles Me.VisibleChanged
        If Me.Visible = False Then
            VoiceCommands.EnableTracing = False
        End If
    End Sub

    ''' <summary>
    ''' Index 1 has no branch, so choosing it leaves both panels as they were.
    ''' </summary>
    Private Sub CBX_AnalysisType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles AnalysisTypeCombo.SelectedIndexChanged
        If AnalysisTypeCombo.SelectedIndex = 0 Then
            ConsDurationPanel.Visible = False
            DynaPanel.Visible = False
        ElseIf AnalysisTypeCombo.SelectedIndex = 3 Then
            ConsDurationPanel.Visible = True
            DynaPanel.Visible = False
        ElseIf AnalysisTypeCombo.SelectedIndex = 4 Then
            ConsDurationPanel.Visible = False
            DynaPanel.Visible = False
        ElseIf AnalysisTypeCombo.SelectedIndex = 2 Then
            ConsDurationPanel.Visible = False
            DynaPanel.Visible = True
        End If
    End Sub

    ''' <summary>
    ''' Index 0 disables the desired-iteration boxes, because they only apply to the other substep
    ''' methods.
    ''' </summary>
    Friend Sub CBX_substepmethod_SelectedIndexChanged(sender As Object, e As EventArgs) Handles SubstepMethodCombo.SelectedIndexChanged
        If SubstepMethodCombo.SelectedIndex = 0 Then
            DesiredMaxIterationsBox.Enabled = False
            DesiredMinIterationsBox.Enabled = False
        Else
            DesiredMaxIterationsBox.Enabled = True
            DesiredMinIterationsBox.Enabled = True
        End If
    End Sub

    Private Sub BTN_Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Values are written to the stage list only here, just before closing.
    ''' </summary>
    Private Sub BTN_OK_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        GetForm(StagePropsref)
        Me.Close()
    End Sub

    Private Sub CHK_UseMinC_CheckedChanged(sender As Object, e As EventArgs) Handles UseMinCohesionCheck.CheckedChanged
        MinCohesionGroup.Visible = UseMinCohesionCheck.Checked
    End Sub

End Class
