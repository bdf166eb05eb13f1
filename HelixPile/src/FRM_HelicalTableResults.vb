''' <summary>
''' A modal window that shows one design section's results in three grids: stress points, lateral
''' results along the pile, and axial capacity by depth. The constructor fills the section list and
''' then blocks in ShowDialog until the window closes. Choosing a section fills the stage list. When
''' DeepFNDanalysisMode is not 0, it also fills PileComboBox with that section's pile caps, and
''' PileCapComboBox then holds the piles of the chosen cap. Each change of stage or pile runs
''' UpdateTablesGen, which reads the current combo indexes and rebuilds every grid from
''' CountryLookup.DesignSections.
''' </summary>
Public Class FRM_HelicalTableResults
    ' DesignSection.DeepFNDanalysisMode: 0 a single pile (Anchors3(0)), 1 piles under pile caps
    ' (Footings), as the assumption tables read it.
    Private Enum MODEFOUNDATION
        DEEP_BEAM_ON_ELASTIC_FOUNDATION = 0
        BOTH_PILE_AND_DEEP = 1
    End Enum


    ''' <summary>
    ''' Stage index. It starts from iST but is overwritten with the stage combo's index on every
    ''' redraw.
    ''' </summary>
    Private MyN As Integer
    ''' <summary>
    ''' Index of the shown design section in CountryLookup.DesignSections, also reset from the combo
    ''' on every redraw.
    ''' </summary>
    Private nDES As Integer
    Sub New(ByVal MynDES As Integer, ByRef iST As Integer)
        ' This call is required by the designer.
        Me.InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.

        Me.MyN = iST
        ' A negative stage is clamped, so iST = -1 becomes 0.
        Me.MyN = Math.Max(Me.MyN, 0)
        MynDES = MynDES

        nDES = MynDES
        ' Each label starts with the 0-based index, so list position equals the array index: item
        ' 2 is DesignSections(2).
        For item As Integer = 0 To CountryLookup.DesignSections.GetUpperBound(0)
            DesignSectionComboBox.Items.Add(item & " . Section " & CountryLookup.DesignSections(item).Name)
        Next
        ' Setting the index fires CBX_DS_SelectedIndexChanged, which fills the stages and draws
        ' the first tables before the window is shown. An index outside the list throws
        ' ArgumentOutOfRangeException.
        Me.DesignSectionComboBox.SelectedIndex = nDES


        Me.ShowDialog()


    End Sub

    Private Sub CBX_DS_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DesignSectionComboBox.SelectedIndexChanged

        Me.StageComboBox.Items.Clear()
        For item As Integer = 0 To CountryLookup.DesignSections(Me.DesignSectionComboBox.SelectedIndex).Stages.Count - 1
            Me.StageComboBox.Items.Add(CountryLookup.DesignSections(Me.DesignSectionComboBox.SelectedIndex).Stages(item).Name)
        Next

        ' The section must have at least one stage, since selecting index 0 of an empty list
        ' throws. This selection redraws the tables while the pile combos still hold the previous
        ' section's entries.
        Me.StageComboBox.SelectedIndex = 0

        ' In mode 1, selecting the first pile cap here cascades into selecting its first pile,
        ' which redraws the tables again with pile cap 0 and pile 0.
        Call UpdateCBXpileCaps(CountryLookup.DesignSections(Me.DesignSectionComboBox.SelectedIndex))

    End Sub
    Private Sub UpdateCBXpileCaps(ByRef section As SummaryTableBuilder.DesignSection)
        Me.PileCapComboBox.Items.Clear()
        Me.PileComboBox.Items.Clear()

        ' In mode 0 both pile combos stay empty, so UpdateTablesGen later reads -1 for them, which
        ' the mode 0 branches ignore.
        If section.DeepFNDanalysisMode = 0 Then
            Me.PileCapPanel.Visible = True

            If Me.ResultTabs.TabPages.Contains(Me.AxialTab) = False Then
                Me.ResultTabs.TabPages.Add(Me.AxialTab)
            End If
        Else
            Me.PileCapPanel.Visible = False
            If Me.ResultTabs.TabPages.Contains(Me.AxialTab) = True Then
                Me.ResultTabs.TabPages.Remove(Me.AxialTab)
            End If
            Dim nPC As Integer = 0
            ' Labels count from 1, so "1. Pile Cap …" is Footings(0).
            For Each item In section.Footings
                nPC += 1
                Me.PileComboBox.Items.Add(nPC & ". Pile Cap " & item.Name)
            Next
            If nPC > 0 Then Me.PileComboBox.SelectedIndex = 0

        End If

    End Sub


    Private Sub CBX_StageN_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StageComboBox.SelectedIndexChanged
        ' Skips passes with no stage selected, such as while the list is emptied and refilled.
        If Me.StageComboBox.SelectedIndex < 0 Then Exit Sub
        Call UpdateTablesGen()


    End Sub


    Private Sub UpdateTablesGen()

        Me.nDES = Me.DesignSectionComboBox.SelectedIndex
        Me.MyN = Me.StageComboBox.SelectedIndex
        ' PileComboBox lists pile caps and PileCapComboBox lists piles, so iiiPC indexes Footings
        ' and iiiPILE indexes that footing's Piles.
        Dim iiiPC As Integer = Me.PileComboBox.SelectedIndex
        Dim iiiPILE As Integer = Me.PileCapComboBox.SelectedIndex
        Call Update_DGV_StressPoints(CountryLookup.DesignSections(Me.nDES), Me.StressPointsGrid, Me.MyN, iiiPC, iiiPILE)
        Call Update_DGV_LAT(CountryLookup.DesignSections(Me.nDES), Me.LatGrid, Me.MyN, iiiPC, iiiPILE)
        ' The axial grid always gets pile cap 0 and pile 0, whatever is selected.
        Call Update_DGV_AXIAL(CountryLookup.DesignSections(Me.nDES), Me.AxialGrid, Me.MyN, 0, 0)

    End Sub

    Private Sub Update_DGV_StressPoints(ByRef section As SummaryTableBuilder.DesignSection, ByRef grid As System.Windows.Forms.DataGridView, ByRef stage As Integer, ByRef pileCap As Integer, ByRef pile As Integer)

        grid.Rows.Clear()
        grid.Columns.Clear()
        Dim S(,) As String

        ' An uncalculated section leaves the grid cleared and empty.
        If section.IsCalculated = True Then


            If section.DeepFNDanalysisMode = MODEFOUNDATION.DEEP_BEAM_ON_ELASTIC_FOUNDATION Then

                section.Anchors3(0).MyRes.GenerateStressPointTable(section.Anchors3(0).MyRes.StressPoints(stage), S, True, section.ProjectInfo, section.Anchors3(0).MyPile)

                SummaryTableBuilder.GenerateGridFromString(Me.StressPointsGrid, S, True, True)

            ElseIf section.DeepFNDanalysisMode = MODEFOUNDATION.BOTH_PILE_AND_DEEP Then
                ' A -1 index means no pile cap or pile is selected, so the grid stays empty.
                If pileCap < 0 OrElse pile < 0 Then Exit Sub


                section.Footings(pileCap).Piles(pile).Element.MyRes.GenerateStressPointTable(section.Footings(pileCap).Piles(pile).Element.MyRes.StressPoints(stage), S, True, section.ProjectInfo, section.Anchors3(0).MyPile)

                SummaryTableBuilder.GenerateGridFromString(Me.StressPointsGrid, S, True, True)


            End If

        End If

    End Sub

    ''' <summary>
    ''' The lateral results along the pile at the stage, as the lateral stress-point report lists
    ''' them: of the single pile, or of pile "pile" of pile cap "pileCap".
    ''' </summary>
    Private Sub Update_DGV_LAT(ByRef section As SummaryTableBuilder.DesignSection, ByRef grid As System.Windows.Forms.DataGridView, ByRef stage As Integer, ByRef pileCap As Integer, ByRef pile As Integer)
        grid.Rows.Clear()
        grid.Columns.Clear()
        If Not section.IsCalculated Then Exit Sub
        Dim S(,) As String = Nothing
        If section.DeepFNDanalysisMode = MODEFOUNDATION.DEEP_BEAM_ON_ELASTIC_FOUNDATION Then
            Dim results = section.Anchors3(0).MyRes
            results.GenerateLateralAnalysisPointResultsTable(results.StressPoints(stage), S, True, section.ProjectInfo, stage)
        ElseIf section.DeepFNDanalysisMode = MODEFOUNDATION.BOTH_PILE_AND_DEEP Then
            ' Like the stress-point grid, the lateral grid is left empty when no pile cap or pile
            ' is selected.
            If pileCap < 0 OrElse pile < 0 Then Exit Sub
            Dim results = section.Footings(pileCap).Piles(pile).Element.MyRes
            results.GenerateLateralAnalysisPointResultsTable(results.StressPoints(stage), S, True, section.ProjectInfo, stage)
        End If
        ' S stays Nothing for any mode other than 0 or 1, and the grid then stays empty.
        If S IsNot Nothing Then SummaryTableBuilder.GenerateGridFromString(grid, S, True, True)
    End Sub

    ''' <summary>
    ''' The axial capacity of the pile by depth, as the report's depth-capacity table gives it.
    ''' </summary>
    Private Sub Update_DGV_AXIAL(ByRef section As SummaryTableBuilder.DesignSection, ByRef grid As System.Windows.Forms.DataGridView, ByRef stage As Integer, ByRef pileCap As Integer, ByRef pile As Integer)
        grid.Rows.Clear()
        grid.Columns.Clear()
        If Not section.IsCalculated Then Exit Sub
        Dim S(,) As String = Nothing
        If section.DeepFNDanalysisMode = MODEFOUNDATION.DEEP_BEAM_ON_ELASTIC_FOUNDATION Then
            section.Anchors3(0).MyRes.GenerateDepthCapacityTable(S, section.Anchors3(0).MyPile)
        ElseIf section.DeepFNDanalysisMode = MODEFOUNDATION.BOTH_PILE_AND_DEEP Then
            ' Returns with the axial grid already cleared when either index is unset.
            If pileCap < 0 OrElse pile < 0 Then Exit Sub
            Dim element = section.Footings(pileCap).Piles(pile).Element
            element.MyRes.GenerateDepthCapacityTable(S, element.MyPile)
        End If
        If S IsNot Nothing Then SummaryTableBuilder.GenerateGridFromString(grid, S, True, True)
    End Sub

    Private Sub CopyTableToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyTableMenuItem.Click
        ' Copies the stress-point grid, the only grid that opens this menu.
        Call CopyDataGridToClipBoard(Me.StressPointsGrid)

    End Sub

    Private Sub DGR_Rclick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles StressPointsGrid.MouseClick
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim cursorPosition As Drawing.Point = New Drawing.Point()
            cursorPosition.X = e.Location.X
            ' e.Location is relative to the grid, while Show places the menu relative to the form,
            ' so the point is shifted down by a fixed 364 pixels.
            cursorPosition.Y = e.Location.Y + 364

            Me.CopyTableMenuItem.Tag = sender ' we pass the DATAGRID from which the user clicks


            Me.GridContextMenu.Show(Me, cursorPosition)
        End If

    End Sub


    Private Sub CBX_PileCap_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PileComboBox.SelectedIndexChanged
        ' The pile list is emptied first, so an unset section or pile cap leaves it empty.
        Me.PileCapComboBox.Items.Clear()

        If Me.DesignSectionComboBox.SelectedIndex < 0 Then Exit Sub
        Dim iDES As Integer = Me.DesignSectionComboBox.SelectedIndex
        Dim iFC As Integer = Me.PileComboBox.SelectedIndex
        If iFC < 0 Then Exit Sub
        Dim iPILE As Integer = 0

        ' iFC matches the Footings index because PileComboBox was filled in Footings order.
        For Each item In CountryLookup.DesignSections(iDES).Footings(iFC).Piles
            iPILE += 1
            Me.PileCapComboBox.Items.Add(iPILE & ". Pile " & item.Element.MyPile.Name)
        Next

        ' Selecting the first pile fires CBX_PIle_SelectedIndexChanged and redraws the tables for
        ' pile 0 of this cap.
        If iPILE > 0 Then Me.PileCapComboBox.SelectedIndex = 0

    End Sub

    Private Sub CBX_PIle_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PileCapComboBox.SelectedIndexChanged
        ' Every pile change rebuilds all three grids, not only the pile-specific ones.
        Call UpdateTablesGen()
    End Sub
End Class
