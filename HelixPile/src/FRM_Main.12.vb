Imports DeepEx

Imports TopoMarkMapProjections
Imports GMap.NET.MapProviders
Imports GMap.NET
Imports GMap.NET.WindowsForms.Markers
Imports GMap.NET.WindowsForms
Imports DeepExLinkCsharp
Imports Elegant.Ui
Imports OpenTK.Graphics.OpenGL
Imports OpenTK
Imports ZedGraph
Imports CBIOS4NET
Imports System.Drawing.Drawing2D
Imports System.Math
Imports DeepExCloud

Imports netDxf
Imports netDxf.Entities
Imports netDxf.Tables
Imports netDxf.Header
Imports netDxf.Blocks
Imports Triangle.Meshing
Imports Triangle.Geometry
Imports Triangle.IO

Imports GeometryLibNet
Imports System.Numerics
Imports DeepEx.Project3D_This

Partial Public Class FRM_Main
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' After confirmation, pastes the stage numbered UnitConversions.ActiveSoilIndex over the
    ''' current stage of the selected section's parent. The index must lie within the selected
    ''' section's Stages. The prompt wording depends on whether StageCount, the language id, is 1.
    ''' </summary>
    Private Sub BTN_Stage_Paste_Click(sender As Object, e As EventArgs) Handles StagePasteButton.Click

        If UnitConversions.ActiveSoilIndex <= CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).Stages.Count - 1 Then
            Dim ANSW2 As Integer
            Dim message, title As String
            If UnitConversions.StageCount <> 1 Then

                title = UnitConversions.AppTitle + My.Resources.FRM_Main_1_0

                message = My.Resources.FRM_Main_1_1 + CStr(UnitConversions.ActiveSoilIndex) + My.Resources.FRM_Main_1_2 + CStr(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage) + My.Resources.FRM_Main_1_3
                message = message + My.Resources.FRM_Main_1_7
            Else
                title = UnitConversions.AppTitle + My.Resources.FRM_Main_1_4
                message = My.Resources.FRM_Main_1_5 + CStr(UnitConversions.ActiveSoilIndex) + My.Resources.FRM_Main_1_6 + CStr(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage) + My.Resources.FRM_Main_1_3
            End If


            ' YesNoCancel is shown, but only Yes continues; No and Cancel both do nothing.
            ANSW2 = MsgBox(message, MsgBoxStyle.YesNoCancel, title)

            If ANSW2 = MsgBoxResult.Yes Then
                ' Comparisons chain left to right before And, so each test reads as (comparison) =
                ' False. The paste proceeds only when the index is at least 1, differs from
                ' CurrentStage and is not above ANSW2. ANSW2 holds MsgBoxResult.Yes, which is 6.
                ' For example, with CurrentStage 2, an index of 3 pastes, while 0, 2 or 7 do
                ' nothing.
                If UnitConversions.ActiveSoilIndex < 1 = False And UnitConversions.ActiveSoilIndex = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage = False And UnitConversions.ActiveSoilIndex > ANSW2 = False Then
                    Dim MyParent = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, UnitConversions.SelectedLoadCase)
                    ' The paste runs on the parent section and also receives the parent as its
                    ' last argument, while CurrentStage comes from the selected section.
                    CountryLookup.Project3D.DesignSections(MyParent).PasteStage(UnitConversions.ActiveSoilIndex, CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage, CountryLookup.Project3D.DesignSections(MyParent))
                    SummaryTableBuilder.ExamineAllLinks(MyParent, CountryLookup.Project3D.DesignSections)
                    refreshViews()
                End If

            End If

        End If


    End Sub

    ''' <summary>
    ''' Applies the entered elevation to the last point of the current stage's LeftSurface in the
    ''' parent section. It is skipped while MyTabsAreUpdatingNow is set, so refilling the fields
    ''' does not write back. A level surface is reset as a whole through SetLevelSurface; otherwise
    ''' only the last point moves. Loads and water, stages and the tree are then rechecked, each in
    ''' its own Try.
    ''' </summary>
    Private Sub RTXT_SURFACE_L_Validated(ByVal a As Object, ByVal b As EventArgs) Handles NquTipInput.Validated
        If MyTabsAreUpdatingNow = True Then
            Exit Sub
        End If
        Dim t As Integer

        Dim Z As Double
        Dim dsm As Integer
        Dim stm As Integer
        Dim Count As Integer

        Dim SurfaceLIsLevel As Boolean
        Try


            dsm = UnitConversions.SelectedLoadCase
            dsm = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, dsm)
            stm = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            ' GetUpperBound gives the last index, so LeftSurface(Count) is the final surface
            ' point.
            Count = CountryLookup.Project3D.DesignSections(dsm).Stages(stm).LeftSurface.GetUpperBound(0)

            Z = NquTipInput.Value
            ' The sender's Text replaces the Value read just before. Text that does not convert to
            ' Double throws, and everything up to the water field refresh is skipped.
            Z = a.Text
            Dim ELevation As Double = CountryLookup.Project3D.DesignSections(dsm).Stages(stm).LeftSurface(Count).Y
            ' This is exact equality, so a value that differs only by rounding still goes through
            ' the update.
            If Z = ELevation Then
                Exit Sub
            End If


            SurfaceLIsLevel = CheckSurfaceIsLevel(CountryLookup.Project3D.DesignSections(dsm).Stages(stm).LeftSurface)


            If SurfaceLIsLevel = True Then
                CountryLookup.Project3D.DesignSections(dsm).SetLevelSurface(Z, 0, stm, stm)
            Else
                CountryLookup.Project3D.DesignSections(dsm).Stages(stm).LeftSurface(Count).Y = Z
            End If

            Try

                ' t is never assigned in this method, so zero is passed.
                StageArrayUtils.Recheck_LoadsWaterAndOthers(CountryLookup.Project3D.DesignSections(dsm), t, CountryLookup.Project3D)
            Catch ex As Exception
            End Try

            Try
                StageArrayUtils.Recheck_Stages(CountryLookup.Project3D.DesignSections(dsm).ProjectInfo, CountryLookup.Project3D.DesignSections(dsm), CountryLookup.Project3D)
            Catch ex As Exception
            End Try

            Try

                SummaryTableBuilder.Update_GenTreeStageAssumptions(dsm, stm, CountryLookup.Project3D.DesignSections, SectionTree)
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
        ' Has its own Try, so WallLevelInput is refreshed from the stage's WaterData.Z even when
        ' the surface update failed.
        Try
            If CountryLookup.Project3D.DesignSections(dsm).UseRightWall = False Then
                WallLevelInput.Text = CountryLookup.Project3D.DesignSections(dsm).Stages(stm).WaterData.Z
            Else
                WallLevelInput.Text = CountryLookup.Project3D.DesignSections(dsm).Stages(stm).WaterData.Z
            End If

        Catch ex As Exception
        End Try
        ' dsm is still zero here if an exception came before it was set.
        SummaryTableBuilder.ExamineAllLinks(dsm, CountryLookup.Project3D.DesignSections)


        refreshViews()

        Me.Invalidate()


    End Sub

    ''' <summary>
    ''' A key whose KeyValue text equals a resource string counts as a commit, and the validate
    ''' logic runs at once with empty EventArgs.
    ''' </summary>
    Private Sub RTXT_Surface_L_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles NquTipInput.KeyDown
        Try
            If b.KeyValue.ToString = My.Resources.FRM_Main_11_34 Then
                Dim x As New EventArgs
                RTXT_SURFACE_L_Validated(a, x)

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Every value change runs the full validate path, so the surface follows the control while it
    ''' changes, not only when focus leaves.
    ''' </summary>
    Private Sub RTXT_SurfaceEL_EL_ValueChanged(ByVal a As Object, ByVal b As EventArgs) Handles NquTipInput.ValueChanged
        RTXT_SURFACE_L_Validated(a, b)

    End Sub

    ''' <summary>
    ''' Writes WallLevelInput.Value as the water level Z of the parent section's current stage and
    ''' copies it into Y_Input_mode. CheckLinkedDS_Limitations returns the dependent section index
    ''' and may set AlterLinked. When it does, the same stage index of that section gets the same
    ''' level.
    ''' </summary>
    Private Sub RTXT_gwt_L_Validated(ByVal a As Object, ByVal b As EventArgs) Handles WallLevelInput.Validated
        If MyTabsAreUpdatingNow = True Then
            Exit Sub
        End If

        Dim MYDS As Integer
        Dim my_stage As Integer
        Dim AlterLinked As Boolean

        Try


            MYDS = UnitConversions.SelectedLoadCase
            MYDS = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, MYDS)


            my_stage = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage


            CountryLookup.Project3D.DesignSections(MYDS).Stages(my_stage).WaterData.Z = WallLevelInput.Value
            ' Y_Input_mode is copied from Z so the two hold the same value after an edit.
            CountryLookup.Project3D.DesignSections(MYDS).Stages(my_stage).WaterData.Y_Input_mode = CountryLookup.Project3D.DesignSections(MYDS).Stages(my_stage).WaterData.Z

            Dim DSused As Integer = UnitConversions.SelectedLoadCase
            ' AlterLinked starts False, so the linked section changes only if this call sets it.
            DSused = CheckLinkedDS_Limitations(CountryLookup.Project3D.DesignSections, MYDS, my_stage, 0, AlterLinked, My.Resources.aye_Lateral_Earth_Pressure_map_will_be_Linked_between_these_two_sections__Should_we_alter_the_Water_Level_on_dependent_Section_too_, True, False)
            If AlterLinked = True Then
                CountryLookup.Project3D.DesignSections(DSused).Stages(my_stage).WaterData.Z = WallLevelInput.Value
                CountryLookup.Project3D.DesignSections(DSused).Stages(my_stage).WaterData.Y_Input_mode = CountryLookup.Project3D.DesignSections(DSused).Stages(my_stage).WaterData.Z

            End If
            SummaryTableBuilder.Update_GenTreeStageAssumptions(MYDS, my_stage, CountryLookup.Project3D.DesignSections, SectionTree)
        Catch ex As Exception
        End Try

        ' Runs outside the Try, so MYDS is zero if the parent lookup was not reached.
        SummaryTableBuilder.ExamineAllLinks(MYDS, CountryLookup.Project3D.DesignSections)
        refreshViews()

        Me.Invalidate()


    End Sub

    Private Sub RTXT_gwt_L_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles WallLevelInput.KeyDown
        Try
            If b.KeyValue.ToString = My.Resources.FRM_Main_11_34 Then
                ' Clears MyTabsAreUpdatingNow before validating, so a commit key always applies
                ' the value, even while tabs are being refilled.
                MyTabsAreUpdatingNow = False
                Dim x As New EventArgs
                RTXT_gwt_L_Validated(a, x)

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Every value change writes the water level right away through the validate path.
    ''' </summary>
    Private Sub RTXT_Water_Left_ValueChanged(ByVal a As Object, ByVal b As EventArgs) Handles WallLevelInput.ValueChanged
        RTXT_gwt_L_Validated(a, b)

    End Sub

    ''' <summary>
    ''' On focus loss, reads the bearing safety factor and raises it to at least a BinaryResources
    ''' floor. The value goes to FS_HelicalBearing on the current stage, or after a Yes on every
    ''' stage of the parent section. When the selected section's GetNumberOfStages is zero, the
    ''' question is skipped and the all-stages range is used. If reading fails, the box is restored
    ''' from the stage's StabilityValue5, or 1 when that also fails.
    ''' </summary>
    Private Sub TXT_FS_Bearing_Validated(ByVal a As Object, ByVal b As EventArgs) Handles BearingFsInput.LostFocus

        Dim t As Integer
        Dim DSparent As Integer

        Try

            DSparent = UnitConversions.SelectedLoadCase
            DSparent = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, DSparent)
            t = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

            Dim newFs As Double = BearingFsInput.Text
            newFs = Max(newFs, BinaryResources.GetDouble(9))
            Dim message, title As String
            If UnitConversions.StageCount = 1 Then
                title = My.Resources.FRM_Main_8_11
                message = My.Resources.FRM_Main_8_12
                message = message + My.Resources.FRM_Main_8_13
            Else
                title = My.Resources.FRM_Main_8_66
                message = My.Resources.FRM_Main_8_67
                message = message + My.Resources.FRM_Main_8_68
            End If
            Dim ANSW2 As Integer
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GetNumberOfStages = 0 Then
                ANSW2 = MsgBoxResult.Yes
            Else
                ANSW2 = MsgBox(message, MsgBoxStyle.YesNo, title)
            End If


            Dim I, II, III As Integer
            I = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            II = I
            If ANSW2 = MsgBoxResult.Yes Then

                I = 0
                II = CountryLookup.Project3D.DesignSections(DSparent).Stages.Count - 1

            End If
            Try


                ' An index past the parent's stages throws into the empty Catch and stops the
                ' loop, keeping the stages already set.
                For III = I To II Step 1
                    CountryLookup.Project3D.DesignSections(DSparent).Stages(III).GeneralInfo.FS_HelicalBearing = newFs
                Next
            Catch ex As Exception
            End Try
            ' Shows the clamped value, so a number below the floor is visibly replaced.
            BearingFsInput.Text = newFs


        Catch ex As Exception
            Try

                BearingFsInput.Text = MOD_3D_Project.Project3D.DesignSections(DSparent).Stages(t).StabilityValue5
            Catch exx As Exception

                BearingFsInput.Text = 1
            End Try


        End Try

        ' Runs even after a failed read; DSparent is zero if GetMyDSparent was not reached.
        SummaryTableBuilder.ExamineAllLinks(DSparent, CountryLookup.Project3D.DesignSections)
        refreshViews()

        Me.Invalidate()

    End Sub

    Private Sub RTXT_WallFSBearing_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles BearingFsInput.KeyDown
        Try
            ' Commit key check; it runs the bearing update with empty EventArgs.
            If b.KeyValue.ToString = My.Resources.FRM_Main_11_34 Then
                Dim x As New EventArgs
                TXT_FS_Bearing_Validated(a, x)

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Same flow as the bearing handler, with its own prompts, but writes FS_HelicalShaft. If
    ''' reading fails, the box is restored from the stage's stored FS_HelicalShaft, or 1 when that
    ''' read also fails.
    ''' </summary>
    Private Sub TXT_FS_SHAFT_Validated(ByVal a As Object, ByVal b As EventArgs) Handles FsShaftTextBox.LostFocus

        Dim t As Integer
        Dim DSparent As Integer

        Try

            DSparent = UnitConversions.SelectedLoadCase
            DSparent = GetMyDSparent(MOD_3D_Project.Project3D.DesignSections, DSparent)
            t = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage

            Dim newFs As Double = FsShaftTextBox.Text
            newFs = Max(newFs, BinaryResources.GetDouble(9))
            Dim message, title As String
            If UnitConversions.StageCount = 1 Then
                title = My.Resources.FRM_Main_8_14
                message = My.Resources.FRM_Main_8_15
                message = message + My.Resources.FRM_Main_8_16
            Else
                title = My.Resources.FRM_Main_8_63
                message = My.Resources.FRM_Main_8_64
                message = message + My.Resources.FRM_Main_8_65
            End If
            Dim ANSW2 As Integer
            If CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).GetNumberOfStages = 0 Then
                ANSW2 = MsgBoxResult.Yes
            Else
                ANSW2 = MsgBox(message, MsgBoxStyle.YesNo, title)
            End If


            Dim I, II, III As Integer
            I = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).CurrentStage
            II = I
            If ANSW2 = MsgBoxResult.Yes Then

                I = 0
                ' The all-stages range comes from the parent's Stages, not from the selected
                ' section.
                II = CountryLookup.Project3D.DesignSections(DSparent).Stages.Count - 1

            End If
            Try


                For III = I To II Step 1
                    CountryLookup.Project3D.DesignSections(DSparent).Stages(III).GeneralInfo.FS_HelicalShaft = newFs
                Next
            Catch ex As Exception
            End Try
            FsShaftTextBox.Text = newFs


        Catch ex As Exception
            Try

                FsShaftTextBox.Text = CountryLookup.Project3D.DesignSections(DSparent).Stages(t).GeneralInfo.FS_HelicalShaft
            Catch exx As Exception

                FsShaftTextBox.Text = 1
            End Try


        End Try

        SummaryTableBuilder.ExamineAllLinks(DSparent, CountryLookup.Project3D.DesignSections)
        refreshViews()

        Me.Invalidate()


    End Sub
    Private Sub RTXT_FS_SHAFT_KeyPressed(ByVal a As Object, ByVal b As KeyEventArgs) Handles FsShaftTextBox.KeyDown

        Try
            ' Commit key check; it runs the shaft update with empty EventArgs.
            If b.KeyValue.ToString = My.Resources.FRM_Main_11_34 Then
                Dim x As New EventArgs
                TXT_FS_SHAFT_Validated(a, x)

            End If
        Catch ex As Exception
            MsgBox(ex.ToString)

        End Try

    End Sub

    ''' <summary>
    ''' Constructs the layer editor for the selected section's BoringIndex and disposes it, each
    ''' disposal error ignored. It then refreshes the tree and the boring list and reselects the
    ''' boring.
    ''' </summary>
    Private Sub btnBorings_Click(ByVal a As Object, ByVal b As EventArgs) Handles BoringsButton.Click

        Dim myNewLayerEditForm = New LayerData(CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).BoringIndex, UnitConversions.SelectedLoadCase, False, False)
        Dim BOR_ind As Integer


        Try
            myNewLayerEditForm.Dispose()

        Catch ex As Exception
        End Try
        Try
            SummaryTableBuilder.Update_TreeALL(SectionTree, True, 0, False)

        Catch ex As Exception
        End Try
        Try
            ' The list position is BoringIndex minus one; a position the list rejects throws into
            ' the empty Catch and leaves the selection unchanged.
            BOR_ind = CountryLookup.Project3D.DesignSections(UnitConversions.SelectedLoadCase).BoringIndex - 1
            Update_BoringListElegant(BoringBox, CountryLookup.Project3D.Borings)
            BoringBox.SelectedIndex = BOR_ind
        Catch ex As Exception
        End Try
        Me.Invalidate()

    End Sub ' this is used to open borehole form

    ''' <summary>
    ''' Enables the wall factor input exactly when UseWallFsCheck is ticked.
    ''' </summary>
    Private Sub CHK_Use_WallFS_CheckedChanged(ByVal a As Object, ByVal b As EventArgs) Handles UseWallFsCheck.CheckedChanged
        Try
            WallFsInput.Enabled = UseWallFsCheck.Checked

        Catch ex As Exception
        End Try

    End Sub



End Class
