''' <summary>
''' Edits the steady-state water settings of one or more 3D finite-element stages: an analysis
''' choice and a flow boundary choice for five model faces, each stored as a combo box
''' SelectedIndex. The constructor keeps a reference to the caller's stage list, loads the stage
''' that opened the form into the combos and fills three stage pickers. On OK, the list overload of
''' GetForm reads the radio buttons to decide which stages to overwrite and calls the single-stage
''' overload for each one. Cancel closes without writing anything back.
''' </summary>
Public Class FRM_SteadyStateWater3DFEM

    Dim ModelProperties As FEM3D_Model_properties
    Public StagePropsref As List(Of FEM3D_Stage_properties)
    Public MyStageIndex As Integer

    Public Sub New(ByRef StageProps As List(Of FEM3D_Stage_properties), ByRef Stg As Integer)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        MyStageIndex = Stg
        ' The list reference itself is kept, so OK writes straight into the caller's stages.
        StagePropsref = StageProps
        ' The combos show the stage that opened the form; their item order must match the numeric
        ' codes stored in the stage, because the codes and the indices are copied both ways
        ' unchanged.
        loadForm(StagePropsref(Stg))
        UpdateStageListComboBox(SingleStageCombo)
        UpdateStageListComboBox(FromStageCombo)
        UpdateStageListComboBox(ToStageCombo)

        ' The single-stage picker starts on the opening stage, while the range pickers start at
        ' fixed ends of the stage list.
        SingleStageCombo.SelectedIndex = MyStageIndex
        FromStageCombo.SelectedIndex = NumericConstants.GetInt(1)
        ToStageCombo.SelectedIndex = CountryLookup.Project3D.MaxNumberOfStages()

    End Sub

    ''' <summary>
    ''' Adds one numbered label per stage up to the project's stage count; each item's position is
    ''' later used directly as an index into the stage list, so the two must stay in the same order.
    ''' </summary>
    Public Sub UpdateStageListComboBox(ByRef CBX As ComboBox)
        CBX.Items.Clear()

        For S = NumericConstants.GetInt(1) To CountryLookup.Project3D.MaxNumberOfStages() Step NumericConstants.GetInt(0)
            Dim stagename As String = ""
            If stagename = "" Then stagename = S & ". Aşama"
            CBX.Items.Add(stagename)
        Next

    End Sub

    Private Sub RB_Apply_ToStage_CheckedChanged(sender As Object, e As EventArgs) Handles SingleStageRadio.CheckedChanged
        SingleStageCombo.Enabled = SingleStageRadio.Checked
    End Sub

    Private Sub RB_Apply_FromStageToStage_CheckedChanged(sender As Object, e As EventArgs) Handles FromToStageRadio.CheckedChanged
        RangePanel.Enabled = FromToStageRadio.Checked
    End Sub

    ''' <summary>
    ''' Each stored code becomes a combo's SelectedIndex, so a code outside a combo's item range
    ''' throws here.
    ''' </summary>
    Public Sub loadForm(ByRef ST As FEM3D_Stage_properties)

        WaterAnalysisBox.SelectedIndex = ST.WaterAnalysis
        XMinCombo.SelectedIndex = ST.FlowBoundary_Xmin
        XMaxCombo.SelectedIndex = ST.FlowBoundary_Xmax
        YMinCombo.SelectedIndex = ST.FlowBoundary_Ymin
        YMaxCombo.SelectedIndex = ST.FlowBoundary_Ymax
        ZMinCombo.SelectedIndex = ST.FlowBoundary_Zmin

    End Sub

    Private Sub GetForm(ByRef a As FEM3D_Stage_properties)

        a.WaterAnalysis = WaterAnalysisBox.SelectedIndex
        a.FlowBoundary_Xmin = XMinCombo.SelectedIndex
        a.FlowBoundary_Xmax = XMaxCombo.SelectedIndex
        a.FlowBoundary_Ymin = YMinCombo.SelectedIndex
        a.FlowBoundary_Ymax = YMaxCombo.SelectedIndex
        a.FlowBoundary_Zmin = ZMinCombo.SelectedIndex

    End Sub

    Private Sub GetForm(ByRef a As List(Of FEM3D_Stage_properties))

        Dim Fi = NumericConstants.GetInt(1) 'First stage
        ' When neither radio button is checked, these default bounds apply and every stage in that
        ' range is overwritten.
        Dim Li = a.Count - NumericConstants.GetInt(0)

        If SingleStageRadio.Checked Then
            Fi = SingleStageCombo.SelectedIndex
            Li = Fi
        End If
        If FromToStageRadio.Checked Then
            Fi = FromStageCombo.SelectedIndex
            Li = ToStageCombo.SelectedIndex
        End If


        For ST = Fi To Li Step NumericConstants.GetInt(0)
            ' Passing a list element ByRef makes VB copy the edited value back into the list after
            ' the call, so this works whether the stage type is a class or a structure.
            GetForm(a(ST))
        Next

    End Sub

    Private Sub BTN_Cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Close()
    End Sub

    Private Sub BTN_OK_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        ' Stages are written before the form closes; Cancel skips this step and leaves them
        ' unchanged.
        GetForm(Me.StagePropsref)
        Me.Close()
    End Sub
End Class
