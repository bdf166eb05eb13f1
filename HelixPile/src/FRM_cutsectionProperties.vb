''' <summary>
''' Edits the finite-element model's plane section: the constructor loads the model's show flag, cut
''' type and cut position into the controls, and OK writes them back, rebuilding the section. The
''' enum ties each radio button to a PlaneSectionGraphics cut type, so stored types compare directly
''' against it. When the model has no FE model, the whole enable group is disabled and OK just
''' closes.
''' </summary>
Public Class FRM_cutsectionProperties
    ' The radio choices as PlaneSectionGraphics cut types (z is the elevation axis).
    Private Enum Enum_PLaneTypes
        PLANE_VERTICAL_X = PlaneSectionGraphics.PlaneType_xct
        PLANE_VERTICAL_Y = PlaneSectionGraphics.PlaneType_yct
        PLANE_HORIZONTAL = PlaneSectionGraphics.PlaneType_zct
    End Enum
    ''' <summary>
    ''' The model passed to the constructor; OK edits its FeModel in place.
    ''' </summary>
    Dim Data As CountryLookup.ProjectModel
    Friend Sub New(ByRef model As CountryLookup.ProjectModel)
        ' This call is required by the designer.
        Me.InitializeComponent()
        Me.Data = model
        Me.TitleLabel.Text = model.GeneralInfo.ProjectTitle
        ' Without an FE model there is nothing to show, so the controls keep their defaults and
        ' the enable group is disabled below.
        If Not IsNothing(model.FeModel) Then
            Me.EnableCheckBox.Checked = model.FeModel.ShowPlaneSection
            If model.FeModel.ShowPlaneSection Then
                ' Horizontal maps to radio 0, vertical X to radio 1 and vertical Y to radio 3; any
                ' other stored type leaves the radios untouched.
                If model.FeModel.PlaneSection.PLaneType = Enum_PLaneTypes.PLANE_HORIZONTAL Then
                    Me.RadioPlaneType0.Checked = True
                ElseIf model.FeModel.PlaneSection.PLaneType = Enum_PLaneTypes.PLANE_VERTICAL_X Then
                    Me.RadioPlaneType1.Checked = True
                ElseIf model.FeModel.PlaneSection.PLaneType = Enum_PLaneTypes.PLANE_VERTICAL_Y Then
                    Me.RadioPlaneType3.Checked = True
                End If
                Me.ValueTextBox.Text = model.FeModel.PlaneSection.CutPosition
            Else
                ' A hidden section still loads its last type and position, so re-enabling the
                ' checkbox starts from the previous cut; only PlaneGroup is disabled.
                Me.PlaneGroup.Enabled = False
                If model.FeModel.PlaneSection.PLaneType = Enum_PLaneTypes.PLANE_HORIZONTAL Then
                    Me.RadioPlaneType0.Checked = True
                ElseIf model.FeModel.PlaneSection.PLaneType = Enum_PLaneTypes.PLANE_VERTICAL_X Then
                    Me.RadioPlaneType1.Checked = True
                ElseIf model.FeModel.PlaneSection.PLaneType = Enum_PLaneTypes.PLANE_VERTICAL_Y Then
                    Me.RadioPlaneType3.Checked = True
                End If
                Me.ValueTextBox.Text = model.FeModel.PlaneSection.CutPosition

            End If
        Else
            Me.EnableGroup.Enabled = False
        End If

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    Private Sub BTN_ok_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        If Not IsNothing(Me.Data.FeModel) Then

            ' The show flag is saved even when unchecked; in that case the existing PlaneSection
            ' is kept, not cleared.
            Me.Data.FeModel.ShowPlaneSection = Me.EnableCheckBox.Checked
            If Me.EnableCheckBox.Checked Then
                If Me.RadioPlaneType0.Checked Then
                    ' Each branch replaces the section, builds its cut triangles, then refreshes
                    ' the active stage's cut-section view, in that order.
                    Me.Data.FeModel.PlaneSection = New PlaneSectionGraphics _
                                  (Enum_PLaneTypes.PLANE_HORIZONTAL, Me.ValueTextBox.Text)

                    Me.Data.FeModel.createPlaneCutTriangles()
                    Me.Data.FeModel.update3DFEMpost_onlyCutSection(Me.Data.ActiveStage)

                ElseIf Me.RadioPlaneType1.Checked Then
                    Me.Data.FeModel.PlaneSection = New PlaneSectionGraphics _
                                          (Enum_PLaneTypes.PLANE_VERTICAL_X, Me.ValueTextBox.Text)

                    Me.Data.FeModel.createPlaneCutTriangles()
                    Me.Data.FeModel.update3DFEMpost_onlyCutSection(Me.Data.ActiveStage)

                ElseIf Me.RadioPlaneType3.Checked Then
                    Me.Data.FeModel.PlaneSection = New PlaneSectionGraphics _
                                  (Enum_PLaneTypes.PLANE_VERTICAL_Y, Me.ValueTextBox.Text)

                    Me.Data.FeModel.createPlaneCutTriangles()
                    Me.Data.FeModel.update3DFEMpost_onlyCutSection(Me.Data.ActiveStage)

                End If
            End If

        End If
        Me.Close()

    End Sub

    Private Sub BTN_cancel_Click(sender As Object, e As EventArgs) Handles CancelButton.Click

        Me.Close()

    End Sub

    Private Sub CHK_enable_CheckedChanged(sender As Object, e As EventArgs) Handles EnableCheckBox.CheckedChanged
        ' PlaneGroup is usable only while the section is enabled.
        If Me.EnableCheckBox.Checked Then
            Me.PlaneGroup.Enabled = True
        Else
            Me.PlaneGroup.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' One handler serves all three radios: the label names the axis whose value the text box
    ''' holds, z for horizontal, y for vertical X and x for vertical Y.
    ''' </summary>
    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles RadioPlaneType0.CheckedChanged, RadioPlaneType1.CheckedChanged, RadioPlaneType3.CheckedChanged
        If Me.RadioPlaneType0.Checked Then
            Me.UnitLabel.Text = "z (m):    "
        ElseIf Me.RadioPlaneType1.Checked Then
            Me.UnitLabel.Text = "y (m):    "
        ElseIf Me.RadioPlaneType3.Checked Then
            Me.UnitLabel.Text = "x (m):    "
        End If
    End Sub

    Private Sub GroupBox2_Enter(sender As Object, e As EventArgs) Handles ButtonGroup.Enter

    End Sub

    Private Sub GroupBox3_Enter(sender As Object, e As EventArgs) Handles PlaneGroup.Enter

    End Sub

    Private Sub LBL_l1_Click(sender As Object, e As EventArgs) Handles TitleLabel.Click

    End Sub

    Private Sub LBL_vct_Click(sender As Object, e As EventArgs) Handles UnitLabel.Click

    End Sub

    Private Sub txt_vct_TextChanged(sender As Object, e As EventArgs) Handles ValueTextBox.TextChanged

    End Sub

    Private Sub GroupBox1_Enter(sender As Object, e As EventArgs) Handles EnableGroup.Enter

    End Sub
End Class
