''' <summary>
''' Edits the down-drag analysis settings of one stage in a design section and can copy them to
''' other stages or sections. The constructor fills the controls from the stored settings with
''' updateFRM, shows the form modally and waits. Once OK or Cancel hides it, the constructor
''' continues and, only if OK set GetFRM, writes the controls back with GetForm. The two selection
''' handlers show or hide groups and panels to match the chosen analysis type and neutral-zone
''' definition.
''' </summary>
Public Class FRM_DownDragSettings
    ''' <summary>
    ''' Stays False unless OK is clicked, so closing with Cancel leaves every stored setting
    ''' unchanged.
    ''' </summary>
    Public GetFRM As Boolean

    Public Sub New(ByRef nDES As Integer, ByRef iST As Integer)
        InitializeComponent()
        ' iu is the design-section index returned by GetMyDSparent for nDES, and it picks the
        ' section whose stages are edited below.
        Dim iu As Integer = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, nDES)

        updateFRM(MOD_3D_Project.DesignSections(iu).Stages(iST).GeneralInfo.DownDragSettings)
        ShowDialog()

        If GetFRM Then
            GetForm(MOD_3D_Project.DesignSections(iu).Stages(iST).GeneralInfo.DownDragSettings, MOD_3D_Project.DesignSections(iu).Stages(iST).GeneralInfo)
            If ChkAllStages.Checked Then
                ' Stages are rewritten from index 1 up, so stage 0 is skipped, and stage iST is
                ' written a second time.
                For i = 1 To MOD_3D_Project.DesignSections(iu).Stages.Count - 1
                    GetForm(MOD_3D_Project.DesignSections(iu).Stages(i).GeneralInfo.DownDragSettings, MOD_3D_Project.DesignSections(iu).Stages(i).GeneralInfo)
                Next
                MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections(iu), True)
                ' Only the all-stages branch calls ExamineAllLinks; the all-sections branch only
                ' resets each section.
                MOD_DesignSection.ExamineAllLinks(iu, MOD_3D_Project.DesignSections())
            End If
            If ChkAllSections.Checked Then
                ' Section index 0 is skipped here, as is stage index 0 in each section.
                For ii = 1 To MOD_3D_Project.DesignSections.GetUpperBound(0)
                    For i = 1 To MOD_3D_Project.DesignSections(ii).Stages.Count - 1
                        GetForm(MOD_3D_Project.DesignSections(ii).Stages(i).GeneralInfo.DownDragSettings, MOD_3D_Project.DesignSections(ii).Stages(i).GeneralInfo)
                    Next
                    MOD_DesignSection.ResetCalculatedDesignSection(MOD_3D_Project.DesignSections(ii), True)
                Next
            End If
        End If

    End Sub

    Private Sub updateFRM(ByRef a As DownDragModule.DownDragAnalysisSettings)
        CbxAnalysisType.SelectedIndex = a.ANALYSIS_TYPE
        CbxNeutralZone.SelectedIndex = a.NeutralZoneDefinition
        TxtDepth.Text = a.Depth
        TxtElevation.Text = a.NeutralZoneElevation
        LblDepthUnit.Text = MOD_3D_Project.GeneralInfo.pan
        LblElevationUnit.Text = MOD_3D_Project.GeneralInfo.pan
        LblInitialDepthUnit.Text = MOD_3D_Project.GeneralInfo.pan
        CbxPointMode.SelectedIndex = a.SettlementMode
        TxtInitialDepth.Text = a.InitialDepth
        TxtTolerance.Text = a.Tolerance
        Dim z As Integer = -1
        ' Appends the length unit between two fixed characters to the header each time this runs,
        ' so a second call would stack a second suffix.
        ColX.HeaderText += ChrW(59663) + MOD_3D_Project.GeneralInfo.pan + ChrW(62921)
        ColY.HeaderText += ChrW(59663) + MOD_3D_Project.GeneralInfo.d + ChrW(62921)
        For Each lp In a.SettlementPoints
            GridPoints.Rows.Add()
            z += 1
            ' Column 1 holds X and column 0 holds Y, the same swapped order that GetForm reads
            ' back.
            GridPoints.Item(1, z).Value = lp.X
            GridPoints.Item(0, z).Value = lp.Y
        Next
    End Sub
    Private Sub GetForm(ByRef a As DownDragModule.DownDragAnalysisSettings, ByRef b As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings)

        a.ANALYSIS_TYPE = CbxAnalysisType.SelectedIndex
        a.NeutralZoneDefinition = (CbxNeutralZone.SelectedIndex)
        a.Depth = TxtDepth.Text
        a.NeutralZoneElevation = TxtElevation.Text
        ' Analysis types above 1 set the flag to 0; for example, type 2 gives 0, while types 0 and
        ' 1 give 1.
        If a.ANALYSIS_TYPE > 1 Then
            b.UseMobAxialForSTRcheckAxial = 0
        Else
            b.UseMobAxialForSTRcheckAxial = 1
        End If

        a.SettlementMode = CbxPointMode.SelectedIndex
        a.InitialDepth = TxtInitialDepth.Text
        a.Tolerance = TxtTolerance.Text
        ' The list is cleared and rebuilt from the grid, and the blank new-entry row is skipped.
        a.SettlementPoints.Clear()
        For i = 0 To GridPoints.Rows.Count - 1
            If GridPoints.Rows(i).IsNewRow = False Then
                Dim lp As GraphDrawing2.DataPoint
                lp = New GraphDrawing2.DataPoint
                lp.X = GridPoints.Item(1, i).Value
                lp.Y = GridPoints.Item(0, i).Value
                a.SettlementPoints.Add(lp)
            End If
        Next


    End Sub


    Private Sub CBX_ANALYSIS_SelectedIndexChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles CbxAnalysisType.SelectedIndexChanged
        Dim vis As Boolean
        Dim foot As Boolean
        ' Index 0 hides both groups, 1 shows only the neutral-zone group, and 2 shows only the
        ' settlement-points group.
        Select Case CbxAnalysisType.SelectedIndex
            Case 0
            Case 1
                vis = True
            Case 2
                foot = True
        End Select
        GrpNeutralZone.Visible = vis
        GrpPoints.Visible = foot
    End Sub

    Private Sub CBX_Neutral_SelectedIndexChanged(ByVal a As Object, ByVal b As System.EventArgs) Handles CbxNeutralZone.SelectedIndexChanged
        Dim dp As Boolean
        Dim e As Boolean
        ' Index 0 shows the elevation panel and 1 shows the depth panel; any other index hides
        ' both.
        Select Case CbxNeutralZone.SelectedIndex
            Case 0
                e = True
            Case 1
                dp = True
        End Select
        PnlDepth.Visible = dp
        PnlElevation.Visible = e
    End Sub

    Private Sub BTNOk_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BtnOk.Click
        GetFRM = True
        ' Hiding the form ends ShowDialog, which lets the constructor go on to save the values.
        Me.Hide()
    End Sub
    Private Sub BTNCancel_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles BtnCancel.Click
        Me.Hide()
    End Sub

End Class
