''' <summary>
''' Edits the CPT tip-search settings of one stage in a design section as a modal dialog. The
''' constructor fills the controls from the chosen stage, blocks while the dialog is open, then
''' writes the control values back to that stage or to every stage if the user confirmed.
''' </summary>
Public Class FRM_CPT_AdvancedTipMethods

    ''' <summary>
    ''' Set only by the OK handler. Cancel or closing leaves it False, so nothing is written back.
    ''' </summary>
    Public getVals As Boolean

    Sub New(ByRef nD As Integer, ByRef MyN As Integer)
        InitializeComponent()
        UpdateFRM(CountryLookup.DesignSections(nD).Stages(MyN).GeneralInfo)
        Me.ShowDialog()
        If getVals Then
            Dim iiIndexStart As Integer = MyN
            Dim iiIndexEnd As Integer = MyN
            ' With three stages, the loop covers indices 0 to 2 instead of only MyN.
            If ApplyToAllCheckBox.Checked Then
                iiIndexStart = 0
                iiIndexEnd = CountryLookup.DesignSections(nD).Stages.Count - 1
            End If
            For iiIndex As Integer = iiIndexStart To iiIndexEnd Step 1
                GetFRM(CountryLookup.DesignSections(nD).Stages(iiIndex).GeneralInfo)
            Next
        End If

    End Sub

    Private Sub UpdateFRM(ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
        TipSearchComboBox.SelectedIndex = settings.CPT_TipSearchMethod
        AboveTipTextBox.Text = settings.CPT_SearchD_aboveTip
        BelowTipTextBox.Text = settings.CPT_SearchD_belowTip
        GeometricAverageCheckBox.Checked = settings.CPT_TipUseGeometricAverage
    End Sub

    ''' <summary>
    ''' Mirrors UpdateFRM field for field, so both must change together.
    ''' </summary>
    Private Sub GetFRM(ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)
        settings.CPT_TipSearchMethod = TipSearchComboBox.SelectedIndex
        settings.CPT_SearchD_aboveTip = AboveTipTextBox.Text
        settings.CPT_SearchD_belowTip = BelowTipTextBox.Text
        settings.CPT_TipUseGeometricAverage = GeometricAverageCheckBox.Checked
    End Sub


    Private Sub CBX_TipSearchMethods_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TipSearchComboBox.SelectedIndexChanged
        Dim MyInt As Integer = TipSearchComboBox.SelectedIndex
        Select Case MyInt
            Case 1
        End Select
    End Sub

    Private Sub BTNOk_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        getVals = True
        ' Hiding rather than closing ends ShowDialog and keeps the controls readable for the
        ' write-back.
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click
        Me.Hide()
    End Sub

End Class
