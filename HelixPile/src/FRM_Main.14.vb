Imports System.IO
Imports System.Numerics
Imports Elegant.Ui
Imports System.ComponentModel
Imports GMap.NET
Imports GMap.NET.WindowsForms
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.MapProviders
Imports HelixPile.CAD_Math_Functions
Imports OpenTK
Imports Triangulator
Imports netDxf
Imports HelixPile.OpenTkControl
Imports System.Xml.Serialization
Imports System.Windows.Forms.DataVisualization.Charting
Imports System.Drawing.Drawing2D
Imports ZedGraph
Imports System.Drawing.Printing
Imports RenveVo.SecurityLibrary
Imports Elegant.Ui.Tabs
Imports System.Runtime
Imports RenveVo.IO.RenveVoIO
Imports DevExpress.Utils.Serializing
Imports DevExpress.XtraPrinting
Imports RenveVo.Validation
Imports RenveVoLink
Imports RenveVoCloud
Imports DevExpress.XtraPrinting.Drawing
Imports RenveVo.Messages
Imports RenveVo.MEC
Imports RenveVo.MEC.MathematicEngine
Imports RenveVo.MEC.ReportEngine
Imports RenveVoGallery
Imports RenveVo.TypeDescriptor
Imports Microsoft.SqlServer
Imports System.Windows.Forms.DataVisualization
Imports RenveVo.CSX
Imports ProjWPF

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Site holds the section's name before ProjectData_DS is constructed. The loop gives any tab
    ''' still showing that earlier name the name read afterwards; when the two are equal the
    ''' captions stay as they were. The tree is rebuilt and the views redrawn afterwards.
    ''' </summary>
    Private Sub btnDesignSectionInfo_Click(sender As Object, e As EventArgs) Handles DesignSectionInfoButton.Click

        Dim Site As String = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Name

        Dim iCount As Integer

        Dim vDesignSection As New ProjectData_DS(SelectedLoadCase)

        Try
            ' A failure inside the renaming loop is swallowed, so the tree rebuild and the redraw
            ' still run.
            For iCount = 0 To DesignSectionTabs.TabCount() - 1
                If DesignSectionTabs.TabPages.Item(iCount).Text = Site Then
                    DesignSectionTabs.TabPages.Item(iCount).Text = CountryLookup.Project3D.DesignSections(SelectedLoadCase).Name
                End If
            Next
        Catch ex As Exception

        End Try


        Try
            SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, False)

        Catch ex As Exception

        End Try

        refreshViews()

        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' This and the results toggles that follow all write the button's Pressed state into
    ''' MemberFlags at their PlotType slot and then redraw. The nested Not test is simply the False
    ''' case. For example, releasing this toggle sets MemberFlags(0) to False.
    ''' </summary>
    Private Sub RBTN_Results_Sht_Wall_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsShtWallButton.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        Dim vChecked As Boolean = ResultsShtWallButton.Pressed

        vSubStage = PlotType.SHT_Walls
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RBTN_Results_WallM_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsWallMToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        Dim vChecked As Boolean = ResultsWallMToggle.Pressed

        ' M_Wall is the second enum member, so this toggle switches MemberFlags(1).
        vSubStage = PlotType.M_Wall
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TOG_RES_AxialLoadDistribute_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles AxialLoadDistributeToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        Dim vChecked As Boolean = AxialLoadDistributeToggle.Pressed

        ' AxialLoadDistribute is slot 2 of MemberFlags.
        vSubStage = PlotType.AxialLoadDistribute
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub RBTN_Results_Shear_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsShearToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        ' Pressed is read from the sender through late binding rather than from the toggle field.
        ' A sender without a Pressed member raises an exception here, outside the Try. This
        ' handler switches slot 3.
        Dim vChecked As Boolean = a.Pressed

        vSubStage = PlotType.Shear
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RBTN_Results_Displacement_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsDisplacementToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        ' Late-bound read of the sender, as in the shear handler; Displacement is slot 4.
        Dim vChecked As Boolean = a.Pressed

        vSubStage = PlotType.Displacement
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RRBTN_Results_Settlemen_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsSettlementToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        ' SETTLEMENT is slot 5 of MemberFlags.
        Dim vChecked As Boolean = a.Pressed

        vSubStage = PlotType.SETTLEMENT
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RRBTN_Results_rot_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsRotationToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        ' ROTATION is slot 6 of MemberFlags.
        Dim vChecked As Boolean = a.Pressed

        vSubStage = PlotType.ROTATION
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RBTN_Results_WavePressures_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsWavePressuresToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        Dim vChecked As Boolean = ResultsWavePressuresToggle.Pressed

        ' WaveLoadSeis is slot 7 of MemberFlags.
        vSubStage = PlotType.WaveLoadSeis
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RBTN_Results_FlowPressures_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsFlowPressuresToggle.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        Dim vChecked As Boolean = ResultsFlowPressuresToggle.Pressed

        ' WaveLoadFlow is slot 8 of MemberFlags.
        vSubStage = PlotType.WaveLoadFlow
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' The Critical, Cylinder and PlateMethod toggles act as a group. Pressing one of them clears
    ''' the flags and Pressed states of the other two. Releasing one clears only its own flag.
    ''' </summary>
    Private Sub TOG_ShowCritical_PressedChanged(sender As Object, e As EventArgs) Handles ShowCriticalToggle.Click
        IsPileVisible = ShowCriticalToggle.Pressed
        If IsPileVisible Then
            IsPileAutoSaveEnabled = False
            IsPileLocked = False

            ShowCylinderToggle.Pressed = False
            ShowPlateMethodToggle.Pressed = False
        End If

        refreshViews()
    End Sub
    Private Sub TOG_ShowCylinder_PressedChanged(sender As Object, e As EventArgs) Handles ShowCylinderToggle.Click
        IsPileAutoSaveEnabled = ShowCylinderToggle.Pressed

        ' Unlike its two siblings, this handler clears the other two options when ShowWeldMarks is
        ' True, whatever state this toggle has.
        If ShowWeldMarks Then
            IsPileVisible = False
            IsPileLocked = False

            ShowCriticalToggle.Pressed = False
            ShowPlateMethodToggle.Pressed = False

        End If

        refreshViews()
    End Sub

    Private Sub TOG_ShowPlateMethod_PressedChanged(sender As Object, e As EventArgs) Handles ShowPlateMethodToggle.Click
        IsPileLocked = ShowPlateMethodToggle.Pressed
        ' Pressing PlateMethod clears both other pile flags and releases the Critical and Cylinder
        ' buttons.
        If IsPileLocked Then
            IsPileVisible = False
            IsPileAutoSaveEnabled = False

            ShowCriticalToggle.Pressed = False
            ShowCylinderToggle.Pressed = False
        End If


        refreshViews()
    End Sub

    Private Sub TOG_ShowTension_PressedChanged(sender As Object, e As EventArgs) Handles ShowTensionToggle.Click
        IsPileHidden = ShowTensionToggle.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_ShowAllGEOcaps_Click(sender As Object, e As EventArgs) Handles ShowAllGeoCapsToggle.Click
        IsPileRounded = ShowAllGeoCapsToggle.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Pressing sets ShowCentroids and switches off annotations and dimension lines, releasing
    ''' OptionToggle3 and PrimaryToggle. Releasing clears ShowCentroids only and leaves the other
    ''' two options off.
    ''' </summary>
    Private Sub TOG_RAT_COMB_Clicked(ByVal a As Object, ByVal b As System.EventArgs) Handles RatCombToggle.Click

        If RatCombToggle.Pressed Then
            ShowCentroids = True
            ShowAnnotations = False
            ShowDimensionLines = False

            OptionToggle3.Pressed = False
            PrimaryToggle.Pressed = False

        Else
            ShowCentroids = False
        End If

        Try
            refreshViews()

        Catch ex As Exception

        End Try

    End Sub

    Private Sub RBTN_Results_STR_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ResultsStrButton.Click

        Dim vDesignSection = SelectedLoadCase
        Dim vSubStage As Integer

        Dim vChecked As Boolean = a.Pressed

        ' STR is the last member of PlotType, slot 9, so MemberFlags must hold at least ten
        ' entries.
        vSubStage = PlotType.STR
        If vChecked Then
            MemberFlags(vSubStage) = True
        Else
            If Not vChecked Then
                MemberFlags(vSubStage) = False
            End If
        End If


        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' A second handler wired to ShowAllFactorsToggle.Click; both run on each click.
    ''' </summary>
    Private Sub TOG_ShowAllFactors_Clicked(ByVal a As Object, ByVal b As System.EventArgs) Handles ShowAllFactorsToggle.Click

        ShowHingeSymbols = ShowAllFactorsToggle.Pressed

        refreshViews()

    End Sub

    Private Sub Transparent_ScrollBarValueChanged(ByVal a As Object, ByVal b As Elegant.Ui.ScrollBarValueChangedEventArgs) Handles TransparencyScrollBar.ValueChanged

        Try

            ' The scrollbar value is always stored, but a redraw happens only while
            ' ShowGridNumbers is on and the section is calculated. Otherwise the value simply
            ' waits for the next draw. VB And evaluates both operands, so the section lookup runs
            ' even when the flag is off.
            CutoffDepth = TransparencyScrollBar.Value

            If (ShowGridNumbers) = True And CountryLookup.Project3D.DesignSections(SelectedLoadCase).IsCalculated Then
                refreshViews()
            End If

        Catch ex As Exception

        End Try


    End Sub

    Private Sub BTN_ModelTransparent_Clicked(ByVal a As Object, ByVal b As System.EventArgs) Handles ModelTransparentToggle.Click

        Try

            ShowGridNumbers = ModelTransparentToggle.Pressed

            ' Redraws only when switching on with a calculated section; switching off does not
            ' redraw here.
            If (ShowGridNumbers) = True And CountryLookup.Project3D.DesignSections(SelectedLoadCase).IsCalculated Then

                refreshViews()
            End If
        Catch ex As Exception

        End Try

    End Sub

    Private Sub RBTN_Print_Screen_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles PrintScreenButton.Click

        ' Builds a report of the current screen for the selected section and current stage.
        ' Nothing means there is nothing to print, so no preview opens.
        Dim vReport As DevExpress.XtraReports.UI.XtraReport = ReportModule.createCurrentScreenReport(SelectedLoadCase, CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage)
        If vReport Is Nothing = False Then
            Dim tool As New DevExpress.XtraReports.UI.ReportPrintTool(vReport)
            ' The cast assumes the DevExpress preview form derives from PrintPreviewFormExBase.
            ' SaveState False keeps the preview from storing its window layout.
            CType(tool.PreviewForm, DevExpress.XtraPrinting.Preview.PrintPreviewFormExBase).SaveState = False
            tool.PreviewForm.StartPosition = FormStartPosition.CenterScreen
            tool.ShowPreviewDialog()
        End If

    End Sub

    Private Sub RBTN_ReportOptions_Click(ByVal a As Object, ByVal b As System.EventArgs) Handles ReportOptionsSplitButton.ButtonClick
        ' When DataFileFound is True, only a message box is shown; otherwise the report designer
        ' opens modally and is disposed after it closes.
        If DataFileFound Then
            MsgBox(RenveVo.TypeDescriptor.regHelixPileReportBuilder, vbOKOnly, RenveVo.TypeDescriptor.regHelixPileReportBuilderTitle)
        Else
            Dim vTempFrmReportDesigner As FRM_Reports

            vTempFrmReportDesigner = New FRM_Reports

            Try
                vTempFrmReportDesigner.ShowDialog()
                vTempFrmReportDesigner.Dispose()
            Catch ex As Exception

            End Try
        End If

        Me.Focus()
    End Sub

    ''' <summary>
    ''' Fills Path with one entry per tree level, from the top-level ancestor down to the selected
    ''' node. Path(k) holds the child index at level k. For example, a level-2 node that is the
    ''' third child of the second child of the first root gives {0, 1, 2}. When SpeciDialog is True,
    ''' the path also picks which editor to open.
    ''' </summary>
    Private Sub SelectedTreeAllPath(ByRef Path() As Integer, ByRef SpeciDialog As Boolean)
        Dim k, jj, Level As Integer
        Dim msg As String = ""
        Dim isWall As Boolean = False

        Try
            ' With no selected node, SelectedNode is Nothing, the exception is swallowed and Path
            ' keeps whatever the caller passed.
            Level = SectionTree.SelectedNode.Level
            If Level >= 0 Then

                ' ReDim without Preserve replaces the caller's array with a zeroed one of length
                ' Level + 1.
                ReDim Path(Level)

                Path(Level) = Level
                Path(Level) = SectionTree.SelectedNode.Index

                msg = ""

                ' Each case walks up the Parent chain once per level, filling Path from the bottom
                ' up. Levels above 4 leave the upper entries at 0.
                Select Case Level
                    Case 0
                    Case 1
                        jj = SectionTree.SelectedNode.Parent.Index
                        Path(0) = jj
                    Case 2
                        jj = SectionTree.SelectedNode.Parent.Index
                        Path(1) = jj
                        jj = SectionTree.SelectedNode.Parent.Parent.Index
                        Path(0) = jj
                    Case 3

                        jj = SectionTree.SelectedNode.Parent.Index
                        Path(2) = jj
                        jj = SectionTree.SelectedNode.Parent.Parent.Index
                        Path(1) = jj
                        jj = SectionTree.SelectedNode.Parent.Parent.Parent.Index
                        Path(0) = jj
                    Case 4
                        jj = SectionTree.SelectedNode.Parent.Index
                        Path(3) = jj
                        jj = SectionTree.SelectedNode.Parent.Parent.Index
                        Path(2) = jj
                        jj = SectionTree.SelectedNode.Parent.Parent.Parent.Index
                        Path(1) = jj
                        jj = SectionTree.SelectedNode.Parent.Parent.Parent.Parent.Index
                        Path(0) = jj

                End Select

                For k = 0 To Level
                    msg = msg & CStr(k) & "= " & CStr(Path(k)) & ""
                Next
            End If

        Catch ex As Exception

        End Try
        ' With SpeciDialog False, only the path is computed; no editor opens and the view is not
        ' redrawn.
        If SpeciDialog = False Then Exit Sub
        Try

            ' Path(0) is the index of the top-level tree node and chooses the editor family. Root
            ' 0 leads to section items chosen by Path(2), root 1 to soil data, root 2 to layer
            ' data and root 3 to the helical group.
            Select Case Path(0)
                Case 0
                    If Path(1) >= 0 Then
                        Select Case Path(2)
                            Case 0
                                ' An upper bound above 2 means the node is at level 3 or deeper,
                                ' so Path(3) exists. Path(1) indexes DesignSections and Path(3)
                                ' the item inside it.
                                If Path.GetUpperBound(0) > 2 Then


                                    SelectedTreeStageEdit(Path(3), CountryLookup.Project3D.DesignSections(Path(1)),
                                                          Path(1), SectionTree)

                                End If

                            Case 1
                                msg = msg
                                If Path.GetUpperBound(0) > 2 Then
                                    ' After the pile support form is constructed and disposed, the
                                    ' tree is rebuilt so it shows any change.
                                    Dim TempFrm As New FRM_HelicalPileSupport(Path(3), CountryLookup.Project3D.DesignSections(Path(1)).CurrentStage, Path(1), isWall)
                                    Try
                                        TempFrm.Dispose()
                                    Catch ex As Exception

                                    End Try
                                    Try
                                        SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)

                                    Catch ex As Exception

                                    End Try
                                End If

                            Case 2

                                If Path.GetUpperBound(0) > 2 Then

                                    ' Opens the load group editor on the MyLoads of anchor Path(3)
                                    ' in section Path(1), then rebuilds the tree.
                                    Dim vFrmInfluenceGroup As New FRM_LoadGroup(CountryLookup.Project3D.DesignSections(Path(1)).Anchors3(Path(3)).MyLoads, 0)
                                    Try
                                        vFrmInfluenceGroup.Dispose()
                                    Catch ex As Exception

                                    End Try

                                    Try
                                        SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)

                                    Catch ex As Exception

                                    End Try
                                End If

                            Case 3
                                If Path.GetUpperBound(0) > 2 Then
                                    ' At level 3 the footing editor opens for footing Path(3). At
                                    ' level 4 the pile support form opens for pile Path(4) of that
                                    ' footing, and the tree is rebuilt only if GetValues returns
                                    ' True.
                                    Select Case Path.GetUpperBound(0)
                                        Case 3
                                            Dim pp As New FootingDesignForm(-1, Path(3), 0, CountryLookup.Project3D.DesignSections(Path(1)).CurrentStage, False, 0, 0, 0, Path(1))
                                            Try
                                                SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)
                                            Catch ex As Exception

                                            End Try

                                        Case 4

                                            Dim isShell As Boolean
                                            Dim TempFrm As New FRM_HelicalPileSupport(CountryLookup.Project3D.DesignSections(Path(1)).Footings(Path(3)).Piles(Path(4)).Element.MyPile,
                                                                                         CountryLookup.Project3D.DesignSections(Path(1)).CurrentStage, isShell, Path(1), CountryLookup.Project3D.DesignSections(Path(1)).Footings(Path(3)).Piles(Path(4)).Element.MyRes)

                                            If TempFrm.GetValues Then
                                                Try
                                                    SummaryTableBuilder.Update_TreeALL(SectionTree, False, 0, True)

                                                Catch ex As Exception

                                                End Try
                                            End If

                                    End Select
                                End If

                        End Select
                    End If
                Case 1
                    If Path.GetUpperBound(0) > 0 Then
                        ' Turns the zero-based child index into a one-based number of at least 1;
                        ' for example Path(1) = 2 gives 3. The upper-bound test skips the root
                        ' node itself.
                        Dim PP As New SoilData(SelectedLoadCase, Math.Max(Path(1) + 1, 1), False)
                        PP.ShowDialog()
                        Try
                            PP.Dispose()
                        Catch ex As Exception

                        End Try
                        Try
                            SummaryTableBuilder.Update_TreeALL(SectionTree, False, 2, True)

                        Catch ex As Exception

                        End Try
                    End If

                Case 2
                    If Path.GetUpperBound(0) > 0 Then
                        ' The same zero-based to one-based conversion as for soil data, here for
                        ' the layer number.
                        Dim subNumber As Integer = Path(1) + 1
                        Dim ppt As New LayerData(subNumber, SelectedLoadCase, False, True)

                        Try
                            ppt.Dispose()
                        Catch ex As Exception

                        End Try
                        Try
                            SummaryTableBuilder.Update_TreeALL(SectionTree, False, 1, True)

                        Catch ex As Exception

                        End Try

                        Try
                            Dim SelIndex As Integer
                            ' BoringIndex is stored one-based, so subtracting 1 gives the list
                            ' position after the list is rebuilt; for example BoringIndex 1
                            ' selects the first entry.
                            SelIndex = CountryLookup.Project3D.DesignSections(SelectedLoadCase).BoringIndex - 1
                            Update_BoringListElegant(BoringBox, CountryLookup.Project3D.Borings)
                            BoringBox.SelectedIndex = SelIndex
                        Catch ex As Exception

                        End Try

                    End If

                Case 3
                    If Path.GetUpperBound(0) >= 0 Then
                        ' Only the first child of this root, Path(1) = 0, opens the helical form;
                        ' other children fall through to the redraw.
                        Select Case Path(1)
                            Case 0

                                Dim Group As New FRM_Helical(Path(1), SelectedLoadCase)
                                Try
                                    Group.Dispose()
                                Catch ex As Exception

                                End Try

                                Try
                                    SummaryTableBuilder.Update_TreeALL(SectionTree, False, BinaryResources.GetInt(43), True)

                                Catch ex As Exception

                                End Try
                        End Select
                    End If
            End Select

        Catch ex As Exception

        End Try


        ' Redraws after any branch, including when no editor matched the path.
        Try
            refreshViews()

        Catch ex As Exception

        End Try
        Me.Invalidate()

    End Sub


    ' The MemberFlags slot that each results toggle of the ribbon switches. No file gives
    ' the numbers: the members are numbered in the order the toggles stand in this file.
    Public Enum PlotType
        ''' <summary>
        ''' SHT_Walls is 0 and each following member is one higher, up to STR at 9.
        ''' </summary>
        SHT_Walls
        M_Wall
        AxialLoadDistribute
        Shear
        Displacement
        SETTLEMENT
        ROTATION
        WaveLoadSeis
        WaveLoadFlow
        STR
    End Enum
End Class
