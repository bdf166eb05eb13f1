''' <summary>
''' Dialog that edits one 3D finite-element model properties object. The constructor localizes the
''' form, gives the length fields one unit label and the cohesion field another from
''' CountryLookup.Project3D.GeneralInfo, and copies each stored property into its control. OK copies
''' the values back into the femProperties instance stored at construction, regenerates
''' CountryLookup.Project3D.FeModel, resets its stage and closes. Cancel closes without writing
''' anything back. The two CheckedChanged handlers keep the dependent mesh and cohesion controls in
''' step with their checkboxes.
''' </summary>
Public Class FRM_projectProperties3DFEM
    Dim femProperties As FEM3D_Model_properties

    Public Sub New(ByRef FEM3dproperties As FEM3D_Model_properties)


        ' This call is required by the designer.
        InitializeComponent()
        Dim currentForm As Form = Me
        FormLocalizer.InitFormLocale(currentForm)

        ' Add any initialization after the InitializeComponent() call.
        SoilMeshUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.pan
        XMinUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.pan
        YMinUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.pan
        ZMinUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.pan
        XMaxUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.pan
        YMaxUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.pan
        CohesionUnitLabel.Text = CountryLookup.Project3D.GeneralInfo.f

        Me.femProperties = FEM3dproperties
        XMinTextBox.Text = FEM3dproperties.Xmin
        YMinTextBox.Text = FEM3dproperties.Ymin
        ZMinTextBox.Text = FEM3dproperties.Zmin
        XMaxTextBox.Text = FEM3dproperties.Xmax
        YMaxTextBox.Text = FEM3dproperties.Ymax
        ' The stored value is used directly as SelectedIndex, so a value outside the combo's item
        ' range throws ArgumentOutOfRangeException while the form is being built.
        MeshDiscretizationCombo.SelectedIndex = FEM3dproperties.FE_MeshDiscritization3D
        ' Setting Checked raises CheckedChanged only when the value differs from the designer's,
        ' so when the stored flag matches it, SoilMeshPanel and the discretization combo keep
        ' their designer state.
        UserDefinedMeshCheck.Checked = FEM3dproperties.FE_UserdefinedMesh3D
        UnitConversions.WriteTextBox(FEM3dproperties.FE_soilmesh3D, Me.SoilMeshTextBox, 1, False)
        Me.UseMinCohesionCheck.Checked = Me.femProperties.UseMinimumCohesion
        Me.MinCohesionTextBox.Text = CStr(Me.femProperties.MinCohesion)
        HardeningSolutionCombo.SelectedIndex = FEM3dproperties.FE_HardeningSoil_Solution
        EnableK0Check.Checked = FEM3dproperties.FEMenableK0Conditions
        WallSegmentsSingleCheck.Checked = FEM3dproperties.ModelWallSegmentsAsSingleItems
    End Sub

    Private Sub BTN_ok_Click(sender As Object, e As EventArgs) Handles OkActionButton.Click
        ' CDbl parses with the current culture and throws InvalidCastException on unreadable text;
        ' fields are written one at a time, so a bad entry in a later box leaves the earlier
        ' fields already changed and the form still open.
        Me.femProperties.Xmin = CDbl(XMinTextBox.Text)
        Me.femProperties.Ymin = CDbl(YMinTextBox.Text)
        Me.femProperties.Zmin = CDbl(ZMinTextBox.Text)
        Me.femProperties.Xmax = CDbl(XMaxTextBox.Text)
        Me.femProperties.Ymax = CDbl(YMaxTextBox.Text)
        Me.femProperties.FE_MeshDiscritization3D = MeshDiscretizationCombo.SelectedIndex
        Me.femProperties.FE_UserdefinedMesh3D = UserDefinedMeshCheck.Checked
        Me.femProperties.FE_soilmesh3D = CDbl(SoilMeshTextBox.Text)
        ' Called only after the discretization, the user-defined flag and the soil mesh size have
        ' been stored.
        Me.femProperties.AdjustAutomaticMeshFactors()

        Me.femProperties.FE_HardeningSoil_Solution = HardeningSolutionCombo.SelectedIndex
        Me.femProperties.FEMenableK0Conditions = EnableK0Check.Checked
        Me.femProperties.UseMinimumCohesion = Me.UseMinCohesionCheck.Checked
        Me.femProperties.MinCohesion = CDbl(Me.MinCohesionTextBox.Text)
        ' A new FeModelImporter replaces the project model on every OK, even when nothing was
        ' edited, and its current stage is set back to 0.
        CountryLookup.Project3D.FeModel = New FeModelImporter(CountryLookup.Project3D, False, False)
        CountryLookup.Project3D.FeModel.CurrentStage = 0
        Me.femProperties.ModelWallSegmentsAsSingleItems = Me.WallSegmentsSingleCheck.Checked

        Me.Close()
    End Sub

    Private Sub BTN_Cancel_Click(sender As Object, e As EventArgs) Handles CancelActionButton.Click
        Me.Close()
    End Sub

    Private Sub CHK_userdefinedmesh_CheckedChanged(sender As Object, e As EventArgs) Handles UserDefinedMeshCheck.CheckedChanged
        ' Only one mesh input is usable at a time: the explicit size panel when the box is
        ' checked, the discretization combo otherwise.
        SoilMeshPanel.Enabled = UserDefinedMeshCheck.Checked
        MeshDiscretizationCombo.Enabled = (UserDefinedMeshCheck.Checked = False)
    End Sub

    Private Sub CHK_UseMinC_CheckedChanged(sender As Object, e As EventArgs) Handles UseMinCohesionCheck.CheckedChanged
        ' The group is hidden rather than disabled; its text is still parsed and stored on OK
        ' whatever the checkbox state.
        Me.CohesionGroup.Visible = UseMinCohesionCheck.Checked
    End Sub
End Class
