' Interactive plan view of one design section, or of the whole project, in a WinForms form where
' footings, piles, perimeter lines and excavation points are edited with the mouse and keyboard.
' Every redraw goes through DrawRoutines123, which renders into a buffered surface using the
' shared fields centerX, centerY, planScale and plotSettings, and then rebuilds the footings'
' detection paths. The mouse handlers turn pixels into plan coordinates with one shared margin and
' scale formula. They run detection to fill detectedKind, detectedFooting, detectedPile and
' detectedItem, and then act on whichever named command DeepCommandManager reports as active. The
' context-menu handlers reuse the stored mousePoint and the detection fields, so they depend on
' detection having run at the pixel where the menu was opened.
Imports DeepEx
Imports DeepEx.Elements


Public Class FRM_DrawPlanNew

#Region "Properties"
    ''' <summary>
    ''' Last mouse position in form pixels; the detection helpers and the context-menu handlers read
    ''' it after the event that set it has returned.
    ''' </summary>
    Dim mousePoint As Point
    ''' <summary>
    ''' planScale is pixels per plan unit, multiplied or divided by the zoom handlers; initialScale
    ''' keeps the starting value set in the constructor.
    ''' </summary>
    Dim auxScale, planScale, initialScale As Double
    ''' <summary>
    ''' The axis limits held here, mainly Xmin and Ymax, anchor every pixel-to-plan conversion, so
    ''' panning shifts Xmin and Xmax directly.
    ''' </summary>
    Dim plotSettings As GraphDrawing2.GraphSettings
    ''' <summary>
    ''' Pixel offsets of the drawing area inside the form; the usable drawing size is the form size
    ''' minus both margins on each axis.
    ''' </summary>
    Dim marginLeft As Integer = 290
    Dim marginTop As Integer = 290
    Dim marginRight As Integer = 40
    Dim marginBottom As Integer = 40
    Dim centerX, centerY, mouseX, mouseY As Double
    ''' <summary>
    ''' zoomMode records the last zoom action: 1 after zooming in, 2 after zooming out, and 3 makes
    ''' a click recentre the plan on the clicked point.
    ''' </summary>
    Dim drawWidth, drawHeight, zoomMode As Integer
    Dim showLabels As Boolean = False

    ''' <summary>
    ''' Detection results, where -1 means nothing was found. detectedKind selects the branch in the
    ''' handlers: a click marks kind 0 or 2, a drag release moves kind 1, and erase acts on kind 0.
    ''' </summary>
    Dim detectedKind As Integer = -1
    Dim detectedFooting As Integer = -1
    Dim detectedPile As Integer = -1
    Dim detectedItem As Integer = -1

    'User Content
    Dim userContent As Integer


    'Double Buffering
    Dim bufferContext As BufferedGraphicsContext

    'Drag-Drop 
    Dim isDragging As Boolean = False
    ''' <summary>
    ''' Plan coordinates at the start of a drag, rounded to whole units by CInt.
    ''' </summary>
    Dim dragX, dragY As Integer

    'Current Development Section
    Private sectionIndex As Integer
    ''' <summary>
    ''' Stage index shared by drawing and detection; it follows the selected tab, so tab index 0 is
    ''' stage 0.
    ''' </summary>
    Private currentStage As Integer

    'Direct designation
    Dim isProjectPlan As Boolean

    ''' <summary>
    ''' Pan anchor in plan units, set when the middle button goes down and compared with the moving
    ''' cursor to shift the view.
    ''' </summary>
    Dim panStartX, panStartY As Double
    ''' <summary>
    ''' Cursor position in plan units after optional grid snapping; excavation points and the
    ''' preview footing use these instead of the raw click position.
    ''' </summary>
    Dim cursorX, cursorY As Double
    ''' <summary>
    ''' Number of perimeter points placed; 0 means the next click starts a new line.
    ''' </summary>
    Dim perimeterPointCount As Integer


    ''' <summary>
    ''' Preview footing drawn under the cursor while the excavate-region command is active.
    ''' </summary>
    Dim tempFooting As New FootingModule.Footing(False)


    ''' <summary>
    ''' Excavation polygon vertices, grown by one slot per click; excavationPointCount holds how
    ''' many slots are filled.
    ''' </summary>
    Dim excavationX(), excavationY() As Double
    Dim selectedItems() As Integer
    Dim excavationPointCount As Integer

    ''' <summary>
    ''' Set to True to make the next project-view draw fit the plan to the perimeters once.
    ''' </summary>
    Dim resetZoom As Boolean
    ''' <summary>
    ''' Perimeter line being drawn; while drawing, its last point is a moving point that tracks the
    ''' cursor.
    ''' </summary>
    Dim perimeterLine As New SurfaceLineModule.SurfaceLine
    ''' <summary>
    ''' Becomes True when a perimeter is closed; it gates the dashed preview and is cleared on every
    ''' non-panning mouse move.
    ''' </summary>
    Dim perimeterCompleted As Boolean = False
    ''' <summary>
    ''' Template pile copied from the first anchor of section 0; the add-piles command adds it to
    ''' footings and the move command makes it follow the cursor.
    ''' </summary>
    Dim tempPile As New FootingModule.FootingPile

    'Plan commands, each by its own name
    Private Const cmdADDsupport As String = "cmdADDsupport"
    Private Const cmdADDpilesinPath As String = "cmdADDpilesinPath"
    Private Const cmdERASEFOOTING As String = "cmdERASEFOOTING"
    Private Const cmdPROJECTXYZ As String = "cmdPROJECTXYZ"
    Private Const cmdPLANELEV As String = "cmdPLANELEV"
    Private Const cmdMOVEFOOTING As String = "cmdMOVEFOOTING"
    Private Const Cmd_ENTEREXTLINE As String = "Cmd_ENTEREXTLINE"
    Private Const cmdEXCAVATEREGION As String = "cmdEXCAVATEREGION"
    Private Const Cmd_ExtLineFootid As String = "Cmd_ExtLineFootid"

#End Region

    ''' <summary>
    ''' Stores the section index and plan mode, centres the view horizontally between the project's
    ''' left and right limits, sets black pens and the initial scale, loads the template pile and
    ''' builds one tab per stage. For example, Left 0 and Right 20 give centerX 10.
    ''' </summary>
    Sub New(ByVal nSectionCur1 As Integer, ByVal IsProjectPlan1 As Boolean)

        InitializeComponent()


        Me.sectionIndex = nSectionCur1
        isProjectPlan = IsProjectPlan1

        'Move Y Text parameters

        centerX = 0.5 * (CountryLookup.DesignSections(nSectionCur1).ProjectInfo.Right + CountryLookup.DesignSections(nSectionCur1).ProjectInfo.Left)
        centerY = 1.0


        'Other initializations
        planScale = 85.0
        ' Keeps the starting zoom of 85 pixels per unit known after later zooming.
        initialScale = planScale

        'Define default draw pens

        plotSettings.TickPen = New Pen(Color.Black)
        plotSettings.ZeroLinePen = New Pen(Color.Black)
        plotSettings.MajorGridPen = New Pen(Color.Black)
        plotSettings.MinorGridPen = New Pen(Color.Black)
        plotSettings.FramePen = New Pen(Color.Black)
        plotSettings.AxisPen = New Pen(Color.Black)


        'Define Start_Vert & Start_Horiz Items

        plotSettings.PlotWidth = 10
        plotSettings.MarginLeft = 5
        plotSettings.PlotHeight = 10
        plotSettings.MarginTop = 5

        plotSettings.ShowFill = False
        plotSettings.ShowBorder = False
        plotSettings.DrawCurve = False

        ' Copied from the section so the plan opens on the stage the section is currently at.
        currentStage = CountryLookup.DesignSections(sectionIndex).CurrentStage


        'fill it with default value
        Try
            ' A failure here, such as section 0 having no anchors, is swallowed and leaves the
            ' template pile with its defaults.
            CountryLookup.DesignSections(0).Anchors3(0).Copy(tempPile.Element, False, False)
            tempPile.ResetDetailedSection(CountryLookup.Project3D)
            tempPile.Element.MyPile.IsActive(0) = True

        Catch ex As Exception

        End Try


        Dim StageNumbers = CountryLookup.DesignSections(sectionIndex).GetNumberOfStages
        If isProjectPlan = False Then
        Else
        End If
        ' Tab c is labelled Stage c but sits at index c-1, so the tab labels count from one while
        ' stage indices count from zero.
        For c = 1 To StageNumbers
            StagesTabs.TabPages.Add("Stage" & c)
        Next

        ' When this changes the index it raises SelectedIndexChanged, which runs
        ' TBStages_IndexChanged and syncs CountryLookup.SelectedIndex.
        StagesTabs.SelectedIndex = currentStage

        'Footing's Surface Line
        resetZoom = False
    End Sub
    ''' <summary>
    ''' The middle button records the pan anchor. The left button, when no drag is in progress, runs
    ''' detection with False as the flag and, on a single click, sets IsEnabled on the footing base
    ''' found for kind 0 or on the pile end found for kind 2.
    ''' </summary>
    Private Sub FRM_DrawPlan_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown

        'Me's Fixed Position

        Dim nx As Double = plotSettings.Xmin + (e.X - marginLeft) / planScale
        Dim ny As Double = plotSettings.Ymax - (e.Y - marginTop) / planScale

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            panStartX = nx
            panStartY = ny
        End If

        Try

            If isDragging = False And e.Button = Windows.Forms.MouseButtons.Left Then
                Call PlanRenderer2.DetectPlan_MouseDown(currentStage, nx, ny, CountryLookup.DesignSections(sectionIndex).ProjectInfo, detectedKind, detectedFooting, detectedPile, detectedItem, False, sectionIndex, CountryLookup.DesignSections(sectionIndex), mousePoint)
                If detectedKind >= 0 Then
                    If e.Clicks = 1 Then
                        Select Case detectedKind
                            Case 0
                                'Plan Support DML
                                CountryLookup.DesignSections(sectionIndex).Footings(detectedFooting).BaseSoil.IsEnabled = True
                            Case 2
                                'Pile Support DML
                                CountryLookup.DesignSections(sectionIndex).Footings(detectedFooting).Piles(detectedPile).Element.MyPile.BottomEnd.IsEnabled = True
                        End Select

                    End If


                End If

            End If


        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Every repaint, including the ones queued by Invalidate in the key and tab handlers, redraws
    ''' the whole plan.
    ''' </summary>
    Private Sub FRM_DrawPlan_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        'DrawPlan
        DrawRoutines123()

    End Sub

    ''' <summary>
    ''' Zooms in by 1.5: a scale of 85 becomes 127.5, which the next draw uses for rendering and for
    ''' the detection paths.
    ''' </summary>
    Private Sub TLB_Zoom_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        zoomMode = 1
        planScale *= 1.5
        DrawRoutines123()

    End Sub

    ''' <summary>
    ''' Renders the plan off-screen and copies it to the form in one step. Each drawing stage has
    ''' its own Try, so an exception in one still lets the later layers and the final Render run.
    ''' </summary>
    Private Sub DrawRoutines123()

        'Draw Plan Fixed Borders 
        drawWidth = Width - marginLeft - marginRight
        drawHeight = Height - marginTop - marginBottom

        'Draw Plan
        bufferContext = BufferedGraphicsManager.Current
        ' The buffer covers the form's display rectangle and targets a Graphics from
        ' CreateGraphics, so output goes to the form directly instead of through the Paint event's
        ' graphics.
        Dim buffGraphics As BufferedGraphics = bufferContext.Allocate(Me.CreateGraphics, Me.DisplayRectangle)

        Dim myGraphics As Graphics = buffGraphics.Graphics
        myGraphics.Clear(Color.White)

        ' Read once per draw and passed to both plan renderers.
        Dim linkEnabled As Boolean = SummaryTableBuilder.AutoLinkEnabled

        Select Case isProjectPlan
            Case False
                Try
                    ' Section view: draws the section's current stage together with that stage's
                    ' water data.
                    PlanRenderer2.DrawPlan(myGraphics, plotSettings, currentStage, Nothing, CountryLookup.DesignSections(sectionIndex).Stages(CountryLookup.DesignSections(sectionIndex).CurrentStage), CountryLookup.DesignSections(sectionIndex).Stages(CountryLookup.DesignSections(sectionIndex).CurrentStage).WaterData, Nothing, centerX, centerY, planScale, auxScale, CountryLookup.DesignSections(sectionIndex).ProjectInfo, marginLeft, marginTop, drawWidth, drawHeight, linkEnabled, showLabels, CountryLookup.DesignSections(sectionIndex), PlanDrawing.ShowSecondOverlay, LateralPileDrawing.DrawingSettings.ShowStressRatios, ActiveLayer, LateralPileDrawing.DrawingSettings.DisplayUnitIndex)
                Catch ex As Exception

                End Try

                'Draw EntryPoint for Detection Purposes
                Try
                    ' Rebuilds each footing's detection path from the current scale and margins,
                    ' so it has to run after any zoom or pan made before this draw.
                    For Each Footing In CountryLookup.DesignSections(sectionIndex).Footings
                        Footing.GenerateDetectionPathTopView(sectionIndex, plotSettings, currentStage, marginLeft, marginTop, CountryLookup.DesignSections(sectionIndex).ProjectInfo, CountryLookup.DesignSections(sectionIndex), planScale)
                    Next
                Catch ex As Exception

                End Try


                'Draw Selected Items with another Color

                DrawSelectedPaths_DSplan(myGraphics, System.Drawing.Color.Cyan)

            Case True

                'Draw Project Plan 
                'If first time the plan scale isnot reasonable, reset the scale

                If resetZoom = True Then
                    PlanRenderer2.SetPlan_ZoomReasonableScale(plotSettings, PlanRenderer2.Perimeters, Width, Height, marginLeft, marginTop)
                    planScale = plotSettings.XScale
                    ' The centre is the midpoint of the fitted limits; for example, Xmin 0 and
                    ' Xmax 40 give 20.
                    centerX = (plotSettings.Xmax + plotSettings.Xmin) / 2.0
                    centerY = (plotSettings.Ymax + plotSettings.Ymin) / 2.0
                    resetZoom = False
                End If

                Try
                    PlanRenderer2.Draw_ProjectPlan(myGraphics, currentStage, CountryLookup.DesignSections(sectionIndex), Nothing, CountryLookup.Project3D.GeneralInfo, plotSettings, drawHeight, drawWidth, marginLeft, marginTop, centerX, centerY, planScale, showLabels, showLabels, PlanRenderer2.StageCount, False, MemberFlags, PlanDrawing.ShowSecondOverlay, ShowHingeSymbols, False, linkEnabled, ActiveLayer, LateralPileDrawing.DrawingSettings.DisplayUnitIndex)

                    'Draw Selected Items with another Color
                    DrawSelectedPaths_plan(myGraphics, System.Drawing.Color.Cyan)
                Catch ex As Exception

                End Try


        End Select


        'Draw Temporary Items
        Call DrawTemporaryItems(myGraphics, CountryLookup.DesignSections(sectionIndex), currentStage, plotSettings, marginLeft, marginTop, 0.0, 0.0)

        ' Copies the finished buffer to the form.
        Call buffGraphics.Render()

    End Sub

    Private Sub TLB_Zoom_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)

        zoomMode = 1
        planScale *= 1.5
        DrawRoutines123()

    End Sub
    ''' <summary>
    ''' Zooms out by 1.5, the inverse of zooming in: 127.5 returns to 85.
    ''' </summary>
    Private Sub BTN_ZoomOut_Click_1(ByVal sender As Object, ByVal e As System.EventArgs)
        zoomMode = 2
        planScale /= 1.5
        DrawRoutines123()
    End Sub
    Private Sub TLB_Move_Click(ByVal sender As Object, ByVal e As System.EventArgs)


    End Sub
    ''' <summary>
    ''' Each wheel event changes the scale by 2 percent: 85 becomes 86.7 going up or about 83.33
    ''' going down. A zero delta does nothing.
    ''' </summary>
    Sub Me_MouseRoller(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Try
            If e.Delta > 0 Then
                zoomMode = 1
                planScale *= 1.02
                DrawRoutines123()
            ElseIf e.Delta < 0 Then
                zoomMode = 2
                planScale /= 1.02
                DrawRoutines123()
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Handles a completed click. The commands are checked in a fixed order and several branches
    ''' return early, so detection and the context menus run last and only when none of those
    ''' branches returned.
    ''' </summary>
    Private Sub Mouse_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick


        Dim nMaxStage As Integer = 0
        Dim nFoot As Integer
        Dim nodeIds(), lineIds(), areaIds(), solidIds(), groupIds() As Integer
        Dim footingIds, pileIds As List(Of Integer)
        Dim detectedText As String
        Dim selectionChanged As Boolean

        ' Largest stage count over all sections, passed to SetDefault as the stage count of a new
        ' footing.
        For c = 0 To CountryLookup.DesignSections().GetUpperBound(0)
            nMaxStage = Math.Max(nMaxStage, CountryLookup.DesignSections(c).GetNumberOfStages)
        Next


        ' In mode 3 a click recentres the view on the clicked plan point, and the rest of the
        ' click is still processed.
        If zoomMode = 3 Then
            'Zooming with dragging the mouse
            Dim NewMousePosX As Integer = e.X
            Dim NewMousePosY As Integer = e.Y
            centerX = plotSettings.Xmin + (NewMousePosX - marginLeft) / planScale
            centerY = plotSettings.Ymax - (NewMousePosY - marginTop) / planScale
            DrawRoutines123()
        End If



        ' Stored for detection and for placing context menus at the click.
        mousePoint.X = e.X
        mousePoint.Y = e.Y


        Dim nx As Double = plotSettings.Xmin + (e.X - marginLeft) / planScale
        Dim ny As Double = plotSettings.Ymax - (e.Y - marginTop) / planScale


        ' Add footing: appends a new footing at the clicked x. Its vertical position comes from
        ' the ground surface of the current stage at that x, and its centre Y is then set to the
        ' clicked y.
        If DeepCommandManager.IsActive(cmdADDsupport) Then
            Try
                FootingModule.Footings.Add(New FootingModule.Footing(True))
                nFoot = FootingModule.Footings.Count - 1
                Dim ySurface As Double = SurfaceCalculations.Y_SurfaceNoWalls(CountryLookup.DesignSections(sectionIndex).CurrentStage, nx, CountryLookup.DesignSections(sectionIndex).Stages(CountryLookup.DesignSections(sectionIndex).CurrentStage))
                FootingModule.Footings(nFoot).SetDefault(nx, ySurface, nFoot, CountryLookup.DesignSections(sectionIndex).CurrentStage, CountryLookup.DesignSections(sectionIndex).Walls(0), CountryLookup.DesignSections(sectionIndex).Geometry.UnitSystem, nMaxStage)
                FootingModule.Footings(nFoot).CenterY = ny
            Catch ex As Exception

            End Try

            Try

                ' Opens the footing design form for the new footing index; nFoot stays 0 if the
                ' add failed before it was set.
                Dim footingForm As New FootingDesignForm(0, nFoot, CountryLookup.DesignSections(sectionIndex).Geometry.UnitSystem, CountryLookup.DesignSections(sectionIndex).CurrentStage, False, -1, -1, -1, sectionIndex)
                'Avoid Double Click
                DeepCommandManager.ResetAllCommand()
                ' Repaints the parent control rather than only this form.
                Parent.Invalidate()


            Catch ex As Exception

            End Try

            Exit Sub
        End If

        ' Add piles: the template pile, at its own stored X and Y, is added to every active
        ' footing whose base lies under the clicked pixel, and all links are then re-examined.
        ' This branch does not return, so detection below still runs for the same click.
        If DeepCommandManager.IsActive(cmdADDpilesinPath) Then


            Try
                Dim nUnSel = CountryLookup.DesignSections(sectionIndex).Footings.Count - 1
                For c = 0 To nUnSel
                    Dim Fkw = CountryLookup.DesignSections(sectionIndex).Footings(c)
                    If Fkw.IsActive(CountryLookup.DesignSections(sectionIndex).CurrentStage) Then
                        If Fkw.BaseSoil.IsDetected(mousePoint.X, mousePoint.Y) Then
                            Fkw.AddPile(tempPile.Element.X, CDbl(tempPile.Element.Y), tempPile, CountryLookup.Project3D)
                            SummaryTableBuilder.ExamineAllLinks(sectionIndex, CountryLookup.DesignSections())
                            Parent.Invalidate()
                        End If
                    End If

                Next  'for all features


            Catch ex As Exception

            End Try


        End If

        Try

            ' Erase acts on the detection from the previous move or press, because detection for
            ' this click runs further down. Only detectedKind 0 is erased, and answering No still
            ' ends the click.
            If DeepCommandManager.IsActive(cmdERASEFOOTING) Then
                If detectedKind = 0 Then
                    Dim nSelection As MsgBoxResult = MsgBox("Do you want to erase the footing??", MsgBoxStyle.YesNo, "Confirmation")
                    If nSelection = MsgBoxResult.Yes Then
                        FootingModule.EraseFooting(FootingModule.Footings, detectedFooting)
                    End If
                    Exit Sub
                End If
            End If
        Catch ex As Exception

        End Try

        Try
            If DeepCommandManager.IsActive(cmdPROJECTXYZ) Then
                ' The first point of a new polygon clears the symmetry flag.
                If excavationPointCount = 0 Then IsSymmetric = False

                ' Grows both arrays by one slot: with 2 points stored, ReDim to upper bound 2
                ' gives indices 0 to 2, the new point goes into index 2, and the count becomes 3.
                ReDim Preserve excavationX(excavationPointCount)
                ReDim Preserve excavationY(excavationPointCount)

                ' Uses the snapped cursor, not the raw click position.
                excavationX(excavationPointCount) = cursorX
                excavationY(excavationPointCount) = cursorY

                excavationPointCount = excavationPointCount + 1
                CountryLookup.DesignSections(sectionIndex).IsPrecast = False

                Exit Sub
            End If
        Catch ex As Exception

        End Try

        Try
            ' Perimeter drawing takes left clicks only and does not return, so detection below
            ' also runs.
            If DeepCommandManager.IsActive(cmdPLANELEV) Then
                If e.Button = Windows.Forms.MouseButtons.Left Then Call Handle_ClickDrawTemporaryLine(nx, ny)
            End If
        Catch ex As Exception

        End Try

        Try
            ' Section view: a double click or right click on a detected item opens the item menu
            ' unless erase is active, and a right click on empty space opens the copy menu.
            ' Project view: a right click opens PlanMenu when at least one node, footing or pile
            ' is found.
            If isProjectPlan = False Then

                Call PlanRenderer2.DetectPlan_MouseDown(CountryLookup.DesignSections(sectionIndex).CurrentStage, nx, ny, CountryLookup.DesignSections(sectionIndex).ProjectInfo, detectedKind, detectedFooting, detectedPile, detectedItem, True, sectionIndex, CountryLookup.DesignSections(sectionIndex), mousePoint)

                ' And evaluates both of its sides; AndAlso then also requires a double click or
                ' the right button.
                If (detectedKind >= 0 And DeepCommandManager.IsActive(cmdERASEFOOTING) = False) AndAlso (e.Clicks = 2 Or e.Button = System.Windows.Forms.MouseButtons.Right) Then
                    PlanContextMenu.Show(Me, mousePoint)
                End If

                If detectedKind < 0 And e.Button = System.Windows.Forms.MouseButtons.Right Then
                    CopyContextMenu.Show(Me, mousePoint)
                End If

            Else

                If e.Button = Windows.Forms.MouseButtons.Right Then
                    Dim nstage As Integer = StagesTabs.SelectedIndex
                    If UpdateDetectedItems(nstage, nodeIds, lineIds, areaIds, solidIds, selectionChanged, detectedText, groupIds, footingIds, pileIds) >= 0 Then
                        PlanMenu.Show(Me, mousePoint)
                    End If

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Runs on every mouse move. It updates the coordinates and status text and pans while the
    ''' middle button is held; otherwise it updates hover detection and feeds the cursor to the
    ''' active command's preview.
    ''' </summary>
    Private Sub Me_Move(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        'Reset Focus
        InputBox.Focus()

        mouseX = plotSettings.Xmin + (e.X - marginLeft) / planScale
        mouseY = plotSettings.Ymax - (e.Y - marginTop) / planScale
        ' Snaps to a grid of DefaultDepth using Int, which rounds down: with a step of 0.5, 1.37
        ' becomes 1.0 and -1.37 becomes -1.5.
        If ProjectModel.HasVisibleItems Then
            mouseX = Int(mouseX / ProjectModel.DefaultDepth) * ProjectModel.DefaultDepth
            mouseY = Int(mouseY / ProjectModel.DefaultDepth) * ProjectModel.DefaultDepth
        End If

        cursorX = mouseX
        cursorY = mouseY


        Dim coordinateText As String = "x=" & Math.Round(mouseX, 2) & "  ,  y=" & Math.Round(mouseY, 2)
        ' X and Y are shown to 3 decimals in status panels 1 and 2.
        CoordinateStatusBar.Panels(1).Text = "X=" & Math.Round(mouseX, 3)
        CoordinateStatusBar.Panels(2).Text = "Y=" & Math.Round(mouseY, 3)

        Dim dOnLeft, dOnTop As Double
        Dim itemChanged As Boolean

        ' Project view only: writes a Z text to panel 5. An exception while building it leaves the
        ' plain Z= prefix.
        If isProjectPlan Then
            Dim zText As String = "Z="
            Try
                ' Keeps the global selected stage in step with the tab before the text is built.
                CountryLookup.SelectedIndex = StagesTabs.SelectedIndex
                Dim za As Double = 1.0
                zText = "Z robinet envelope (μεταξύ Stage0 & Stage" & Math.Round(za, 3) & CountryLookup.GeneralInfo().Panel

            Catch ex As Exception

            End Try


            CoordinateStatusBar.Panels(5).Text = zText
        End If

        ' Middle-button pan: the difference between the pan anchor and the cursor is added to the
        ' axis limits and to the centre, so an anchor at 5.0 and a cursor at 4.2 shift the view by
        ' 0.8. The method returns, so no hover detection or command preview runs while panning.
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            With Me.plotSettings
                dOnLeft = Me.panStartX - mouseX
                Me.plotSettings.Xmin += dOnLeft
                Me.plotSettings.Xmax += dOnLeft
                dOnTop = Me.panStartY - mouseY
                SummaryTableBuilder.PrimaryLabel = "Πατήστε δεξί βύμα του ποντικιού για να μεταφέρεται το σχέδιο"
                Dim Fb As Integer = e.X
                Dim bGb As Integer = e.Y

                centerX = centerX + dOnLeft
                centerY = centerY + dOnTop
                DrawRoutines123()
            End With

            Exit Sub
        End If

        ' Any move outside panning marks the perimeter as not completed, which hides its dashed
        ' preview until completion is set again.
        perimeterCompleted = False
        mousePoint.X = e.X
        mousePoint.Y = e.Y

        ' Shows the active command name in panel 4.
        UpdateCurrentCommand()

        ' Hover detection updates the highlight flags and the status text, and it can redraw the
        ' plan itself.
        DetectMouseIsOver(0, itemChanged, False)


        ' ==================MOVE PILE OR FOOTING=========================================
        If DeepCommandManager.IsActive(cmdMOVEFOOTING) Then
            'Move Top View
            tempPile.Element.MyPile.X = mouseX
            tempPile.Element.MyPile.Y = mouseY
            itemChanged = False
        End If

        If DeepCommandManager.IsActive(Cmd_ENTEREXTLINE) Then
            itemChanged = False 'do not redraw during perimeter line drawing

            If perimeterPointCount > 0 Then
                perimeterCompleted = False

                ' Rubber-band point: the last point starts as a copy of the previous click, so
                ' moving it shows the next segment without adding a vertex.
                Dim np As Integer = perimeterLine.Points.GetUpperBound(0)
                perimeterLine.Points(np).X = mouseX
                perimeterLine.Points(np).Y = mouseY
            End If
        End If


        ' Holding the left button over a detected item starts a drag: the drag picture is placed
        ' at the cursor pixel, and the release handler then acts on the item.
        If detectedKind >= 0 And e.Button = Windows.Forms.MouseButtons.Left Then

            isDragging = True
            'Show drag & Drop
            Me.DragPicture.Visible = True
            ' CInt rounds to the nearest whole number with ties going to even, so 2.5 gives 2 and
            ' 3.5 gives 4.
            dragX = CInt(mouseX)
            dragY = CInt(mouseY)

            DragPicture.Left = e.X
            DragPicture.Top = e.Y

        End If


        ' itemChanged only becomes True through project-view detection, by way of its
        ' selection-changed flag.
        If itemChanged = True Then
            DrawRoutines123()
        End If


    End Sub

    ''' <summary>
    ''' Double click: in the project view, hover detection runs with the double-click flag, which
    ''' can open the node dialog. Plan detection then runs in both views and opens the item menu if
    ''' anything is found.
    ''' </summary>
    Private Sub Me_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick

        mousePoint.X = e.X
        mousePoint.Y = e.Y

        Dim mx As Double = plotSettings.Xmin + (e.X - marginLeft) / planScale
        Dim my As Double = plotSettings.Ymax - (e.Y - marginTop) / planScale

        Dim itemChanged As Boolean
        If isProjectPlan = True Then

            Call DetectMouseIsOver(0, itemChanged, True)

        End If

        Try
            Call PlanRenderer2.DetectPlan_MouseDown(CountryLookup.DesignSections(sectionIndex).CurrentStage, mx, my, CountryLookup.DesignSections(sectionIndex).ProjectInfo, detectedKind, detectedFooting, detectedPile, detectedItem, True, sectionIndex, CountryLookup.DesignSections(sectionIndex), mousePoint)
            If detectedKind >= 0 Then PlanContextMenu.Show(Me, mousePoint)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Arrow keys pan by moving the centre, 5 units at a time or 2 when the unit system index is
    ''' above 1. Delete passes the selected stage to the delete handler. Only the arrow keys request
    ''' a repaint here; the delete handler refreshes by itself after removing something.
    ''' </summary>
    Public Sub Key_Down(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, InputBox.KeyDown

        Dim dincr As Double = 5.0
        If CountryLookup.GeneralInfo().UnitSystem > 1 Then dincr = 2.0


        Dim redraw As Boolean
        Dim nStage As Integer
        If e.KeyCode = Keys.Up Then
            redraw = True
            centerY += dincr
        End If

        If e.KeyCode = Keys.Left Then
            redraw = True
            centerX = centerX + dincr * (-1)
        End If

        If e.KeyCode = Keys.Right Then
            redraw = True
            centerX += dincr

        End If
        If e.KeyCode = Keys.Down Then
            redraw = True
            centerY = centerY + dincr * (-1)

        End If
        If e.KeyCode = Keys.Delete Then
            nStage = StagesTabs.SelectedIndex
            Handle_Delete_Pressed(nStage)
        End If


        ' Invalidate queues a Paint event, which calls DrawRoutines123.
        If redraw Then Invalidate() 'force redraw

    End Sub
    ''' <summary>
    ''' Escape (27) cancels all commands and clears the command panel. Enter (13) finishes a
    ''' perimeter when that command is active. Otherwise both keys clear the input box and redraw.
    ''' Other keys only compute a local text value, with Backspace (8) dropping the last character.
    ''' </summary>
    Public Sub Key_Press(ByVal sender As Object, ByVal ex As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress, InputBox.KeyPress


        Dim d1 As Integer = CountryLookup.DesignSections(sectionIndex).CurrentStage
        ShowNews = False

        Dim i As Integer

        Dim s As String = ex.KeyChar.ToString
        i = Asc(ex.KeyChar)

        If i = 27 Or i = 13 Then
            If i = 27 Then
                DeepCommandManager.ResetAllCommand()
                ' After Escape the perimeter count is 1, the same value a closed perimeter leaves.
                perimeterPointCount = 1
                CoordinateStatusBar.Panels(4).Text = ""
            Else
                ShowNews = True
                If DeepCommandManager.IsActive("anExtlinefootid") Then
                    perimeterCompleted = True
                    Handle_Perimeter3DdrawCompleted(perimeterLine, True, True)
                    Exit Sub
                End If
            End If
            InputBox.Text = ""
            DrawRoutines123()
        Else
            Dim s1 As String
            ' Backspace: abc has length-1 = 2 and becomes ab, a single character gives 0 and
            ' becomes empty, and empty text gives -1 and keeps its value.
            If i = 8 Then
                Try
                    s1 = InputBox.Text
                    Dim nl As Integer = s1.Length - 1
                    If nl > 0 Then
                        s1 = s1.Substring(0, nl)
                    ElseIf nl = 0 Then
                        s1 = ""
                    End If
                Catch ex2 As Exception
                End Try
            Else
                s1 = CStr(ex.KeyChar)
            End If
        End If
        ' Runs for every key, so the command panel reflects any change made above.
        UpdateCurrentCommand()
    End Sub


    Private Sub TSB_Letters_Click(ByVal sender As Object, ByVal e As System.EventArgs)

        Try

            DrawRoutines123()

        Catch ex As Exception

        End Try
    End Sub



    Private Sub R_ACT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateMenuItem.Click
        ' Clears the drag flag so that choosing this menu item leaves no drag pending.
        isDragging = False
        Select Case detectedKind
            Case -1
            Case 0
            Case 1
        End Select

    End Sub

    Private Sub R_DEACT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeactivateMenuItem.Click
        isDragging = False
        Select Case detectedKind
            Case -1
            Case 0
            Case 1
        End Select

    End Sub

    ''' <summary>
    ''' Re-runs detection at the pixel where the menu was opened, then opens the editor for
    ''' detectedKind: footing design forms for kinds 0 and 1, and the helical pile form for kind 2.
    ''' </summary>
    Private Sub R_EDIT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EditMenuItem.Click

        Dim pileChanged As Boolean

        Try

            ' The same pixel-to-plan conversion as in the mouse handlers, applied to the stored
            ' menu position.
            Dim Fx As Double = plotSettings.Xmin + (mousePoint.X - marginLeft) / planScale
            Dim Fy As Double = plotSettings.Ymax - (mousePoint.Y - marginTop) / planScale
            ' Sets the drag flag, so the next mouse release is handled as the end of a drag of the
            ' detected item.
            isDragging = True


            Call PlanRenderer2.DetectPlan_MouseDown(CountryLookup.DesignSections(sectionIndex).CurrentStage, Fx, Fy, CountryLookup.DesignSections(sectionIndex).ProjectInfo, detectedKind, detectedFooting, detectedPile, detectedItem, False, sectionIndex, CountryLookup.DesignSections(sectionIndex), mousePoint)

            'This Sub will determine all variables which identify the clicked object    
            Select Case detectedKind
                Case 0
                    Try
                        'Plan Support DML
                        Dim p As New FootingDesignForm(1, 0, CountryLookup.Project3D.GeneralInfo.UnitSystem, CountryLookup.DesignSections(sectionIndex).CurrentStage, True, detectedFooting, detectedPile, detectedItem, sectionIndex)

                        p.Dispose()
                    Catch ex As Exception
                    End Try

                    Refresh()

                Case 1

                    ' Kind 1 needs a valid footing index; without one the handler returns without
                    ' refreshing.
                    If detectedFooting >= 0 Then

                        Dim p As New FootingDesignForm(1, detectedFooting, CountryLookup.Project3D.GeneralInfo.UnitSystem, CountryLookup.DesignSections(sectionIndex).CurrentStage, False, -1, -1, -1, sectionIndex)
                        Try
                            p.Dispose()


                        Catch ex As Exception

                        End Try
                        Refresh()
                    Else
                        Exit Sub
                    End If

                Case 2
                    If detectedPile >= 0 Then
                        'Pile Support DML
                        Dim pileForm As New FRM_HelicalPileSupport(CountryLookup.DesignSections(sectionIndex).Footings(detectedFooting).Piles(detectedPile).Element.MyPile, currentStage, pileChanged, sectionIndex, CountryLookup.DesignSections(sectionIndex).Footings(detectedFooting).Piles(detectedPile).Element.MyRes)
                        Refresh()

                    End If
            End Select

        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Renders the section plan into a bitmap the size of the form and puts it on the clipboard,
    ''' where the True argument keeps the data after the application exits. Any failure is shown in
    ''' a message box.
    ''' </summary>
    Private Sub CTNM_Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenuItem.Click
        Dim n1 As Integer = Width
        Dim n2 As Integer = Height
        Dim bitmap1 As New Bitmap(n1, n2)
        Dim g As Graphics = Graphics.FromImage(bitmap1)
        Try
            g.Clear(Color.White)
            ' Uses the full form size instead of the margin-reduced drawing size, and passes
            ' FootingModule.Footings where the screen draw passes Nothing.
            PlanRenderer2.DrawPlan(g, plotSettings, CountryLookup.DesignSections(sectionIndex).CurrentStage, FootingModule.Footings, CountryLookup.DesignSections(sectionIndex).Stages(CountryLookup.DesignSections(sectionIndex).CurrentStage), CountryLookup.DesignSections(sectionIndex).Stages(CountryLookup.DesignSections(sectionIndex).CurrentStage).WaterData, Nothing, centerX, centerY, planScale, auxScale, CountryLookup.DesignSections(sectionIndex).ProjectInfo, marginLeft, marginTop, n1, n2, showLabels, showLabels, CountryLookup.DesignSections(sectionIndex), PlanDrawing.ShowSecondOverlay, True, ActiveLayer, LateralPileDrawing.DrawingSettings.DisplayUnitIndex)
            Clipboard.SetDataObject(bitmap1, True)

            g.Dispose()
            bitmap1.Dispose()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub

    ''' <summary>
    ''' Prints one page through PrintDRplan, which is attached as the PrintPage handler before Print
    ''' is called.
    ''' </summary>
    Private Sub TLR_Print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrintMenuItem.Click

        Try
            Dim PrintDocument1 As New System.Drawing.Printing.PrintDocument()
            AddHandler PrintDocument1.PrintPage, AddressOf PrintDRplan
            PrintDocument1.Print()
            PrintDocument1.Dispose()

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The section's GroundProfile is saved before drawing and written back afterwards, so any
    ''' change made to it while printing is undone.
    ''' </summary>
    Private Sub PrintDRplan(ByVal sender As Object, ByVal e As Drawing.Printing.PrintPageEventArgs)
        Dim groundProfile As GraphDrawing2.GraphSettings = New GraphDrawing2.GraphSettings

        groundProfile = CountryLookup.DesignSections(sectionIndex).GroundProfile
        Dim g As Graphics = e.Graphics
        Try
            ProjectInfoHelper.PrintHeader(CountryLookup.DesignSections(sectionIndex).ProjectInfo, 290, 290, e, 0)

            ' Fixed page layout: 290 and 1530 fill the left and top margin positions of the screen
            ' draw, and 340 and 1931 fill the width and height positions.
            PlanRenderer2.DrawPlan(g, plotSettings, CountryLookup.DesignSections(sectionIndex).CurrentStage, FootingModule.Footings, CountryLookup.DesignSections(sectionIndex).Stages(CountryLookup.DesignSections(sectionIndex).CurrentStage), CountryLookup.DesignSections(sectionIndex).Stages(CountryLookup.DesignSections(sectionIndex).CurrentStage).WaterData, Nothing, centerX, centerY, planScale, auxScale, CountryLookup.DesignSections(sectionIndex).ProjectInfo, 290, 1530, 340, 1931, showLabels, showLabels, CountryLookup.DesignSections(sectionIndex), PlanDrawing.ShowSecondOverlay, True, ActiveLayer, LateralPileDrawing.DrawingSettings.DisplayUnitIndex)
        Catch ex As Exception

        End Try


        CountryLookup.DesignSections(sectionIndex).GroundProfile = groundProfile
    End Sub

    ''' <summary>
    ''' Ends a drag. For kind 1 the footing centre moves to the release point, after a prompt to
    ''' discard results when the design is already calculated. Other kinds only clear the drag
    ''' state.
    ''' </summary>
    Private Sub FRM_DrawPlan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp


        'Me's Fixed Position

        mousePoint.X = e.X
        mousePoint.Y = e.Y

        Dim nx As Double = plotSettings.Xmin + (e.X - marginLeft) / planScale
        Dim ny As Double = plotSettings.Ymax - (e.Y - marginTop) / planScale

        Try
            If isDragging = True Then

                Select Case detectedKind
                    Case 1 'Footing
                        'ask for re-calculations
                        If IsCalculated = True Then
                            Dim AskMsg As String = "If you move the within tolerance footing's position then" + vbCrLf + "all stages' web loads should be calculated again."
                            Beep()
                            Dim AskRecal As MsgBoxResult = MsgBox(AskMsg, MsgBoxStyle.YesNo, "Footing Placement")
                            If AskRecal <> MsgBoxResult.Yes Then Exit Sub


                            ' Clears the calculated flag and resets the section's results before
                            ' the footing moves.
                            IsCalculated = False
                            SummaryTableBuilder.ResetCalculatedDesignSection(CountryLookup.DesignSections(sectionIndex), False)
                        End If
                        FootingModule.Footings(detectedFooting).CenterX = nx
                        FootingModule.Footings(detectedFooting).CenterY = ny

                    Case Else


                End Select
                isDragging = False

                DragPicture.Visible = False

                ' Clearing the kind stops the next move from starting a new drag over the same
                ' item.
                detectedKind = -1
            Else
            End If
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Draws a red disc crossed by two white diagonals into a 379-pixel bitmap, then copies it to
    ''' the target with white keyed as transparent, so the corners and the cross show through.
    ''' </summary>
    Private Sub Drag_OnPaint(ByRef gr As Graphics)
        Dim bmp2 As New Bitmap(379, 379)
        Dim myGraphics As Graphics = Graphics.FromImage(bmp2)
        myGraphics.Clear(Color.White)
        myGraphics.FillEllipse(New SolidBrush(Color.Red), 0, 0, bmp2.Width, bmp2.Width)
        myGraphics.DrawLine(New Pen(Color.White), 0, 0, bmp2.Width, bmp2.Width)

        myGraphics.DrawLine(New Pen(Color.White), bmp2.Width, 0, 0, bmp2.Width)

        myGraphics.Dispose()
        Dim imageAttributes As New System.Drawing.Imaging.ImageAttributes
        imageAttributes.SetColorKey(Color.White, Color.White)

        Dim destRect As New Rectangle(0, 0, bmp2.Width, bmp2.Height)
        gr.DrawImage(bmp2, destRect, 0, 0, bmp2.Width, bmp2.Height, GraphicsUnit.Pixel, imageAttributes)

    End Sub
    ''' <summary>
    ''' A negative index, meaning no tab is selected, is ignored; otherwise the stage follows the
    ''' tab and a repaint is queued.
    ''' </summary>
    Public Sub TBStages_IndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles StagesTabs.TabIndexChanged, StagesTabs.SelectedIndexChanged

        Try
            Dim myIndex As Integer = StagesTabs.SelectedIndex

            If myIndex >= 0 Then
                currentStage = myIndex
                CountryLookup.SelectedIndex = currentStage
                Me.Invalidate()
            End If

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws the preview for the active command. Excavate region comes first, then the excavation
    ''' polygon, then the pile and perimeter previews, which can both appear at once.
    ''' </summary>
    Private Sub DrawTemporaryItems(ByRef gr As Graphics, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByVal settings As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByRef offsetX As Double, ByRef offsetY As Double)

        If DeepCommandManager.IsActive(cmdEXCAVATEREGION) Then

            Try

                TempFootingLoad_DrawPlan(gr, section, stage, settings, left, top, offsetY)

            Catch
                ' A failed preview draw reinitialises the temporary footing, so the next paint has
                ' a footing set up to draw.
                TempFooting_Redim()

            End Try
        ElseIf DeepCommandManager.IsActive(cmdPROJECTXYZ) Then
            SummaryTableBuilder.DrawExcavate(gr, excavationX, excavationY, stage, marginLeft, marginTop, settings, CountryLookup.DesignSections(sectionIndex).Geometry, CountryLookup.DesignSections(sectionIndex), Color.Black)
        Else
            If DeepCommandManager.IsActive(cmdADDpilesinPath) Then
                Try

                    tempPile.Draw(gr, settings, 0, left, top, section.ProjectInfo, 1.0)
                Catch

                End Try
            End If

            ' The dashed dark red line is drawn only after a perimeter has been marked completed.
            If DeepCommandManager.IsActive("anExtlinefootid") Then
                If perimeterPointCount > 0 And perimeterCompleted = True Then 'drawing completed
                    Dim np As New Pen(Color.DarkRed, 0)
                    np.DashStyle = Drawing2D.DashStyle.Dash
                    perimeterLine.Draw(gr, marginLeft, marginTop, settings, np)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Sets up the preview footing with default values at the cursor x, on the first left-surface
    ''' point of stage 0. It uses the index the next footing would get, so 3 existing footings give
    ''' index 3.
    ''' </summary>
    Private Sub TempFooting_Redim()
        Dim StageNumbers = CountryLookup.DesignSections(sectionIndex).GetNumberOfStages

        Dim nNewFooting As Integer = FootingModule.Footings.Count - 1
        nNewFooting = nNewFooting + 1
        Dim ysl As Double = CountryLookup.DesignSections(sectionIndex).Stages(0).LeftSurface(0).Y
        tempFooting.SetDefault(cursorX, ysl, nNewFooting, 0, CountryLookup.DesignSections(sectionIndex).Walls(0), CountryLookup.Project3D.GeneralInfo.UnitSystem, CountryLookup.DesignSections(sectionIndex).GetNumberOfStages)
    End Sub

    ''' <summary>
    ''' Moves the preview footing to the snapped cursor and draws it in light gray at the settings'
    ''' own scale.
    ''' </summary>
    Private Sub TempFootingLoad_DrawPlan(ByRef gr As Graphics, ByRef section As SummaryTableBuilder.DesignSection, ByRef stage As Integer, ByVal settings As GraphDrawing2.GraphSettings, ByRef left As Integer, ByRef top As Integer, ByRef offset As Double)
        tempFooting.CenterX = cursorX
        tempFooting.CenterY = cursorY
        tempFooting.DrawPlan(gr, Color.LightGray, stage, settings, left, top, settings.XScale, False, False, CountryLookup.Project3D.GeneralInfo, False, 0, CountryLookup.DesignSections(sectionIndex), 0, False, False, False, 0, False, False)
    End Sub
    ''' <summary>
    ''' Reads the command box text in upper case; Delete with an empty box returns at once.
    ''' </summary>
    Public Sub MTXT_COMMAND_KD(ByVal sender As Object, ByVal ex As System.Windows.Forms.KeyEventArgs) Handles InputBox.KeyDown
        Dim Keycode As Long
        Dim S As String

        Dim nMaxStage As Integer = 0

        For c = 0 To CountryLookup.DesignSections().GetUpperBound(0)
            nMaxStage = Math.Max(nMaxStage, CountryLookup.DesignSections(c).GetNumberOfStages)
        Next

        Keycode = ex.KeyData


        S = InputBox.Text.ToUpper
        Dim N As Integer

        N = ex.KeyValue
        Dim nStage As Integer = CountryLookup.DesignSections(sectionIndex).CurrentStage
        Try
            If N = Keys.Delete And S = "" Then Exit Sub
        Catch ex2 As Exception
        End Try

        Select Case N
            Case 13

        End Select


    End Sub


    ''' <summary>
    ''' Hover detection. In the section view, the pile ends inside hovered footing bases are enabled
    ''' or disabled first, and the footing bases themselves are toggled only when no pile is hit. In
    ''' the project view, nodes, footings and piles are counted through UpdateDetectedItems. The
    ''' result redraws the plan, writes the status text and, for a double click, opens the node
    ''' dialog.
    ''' </summary>
    Sub DetectMouseIsOver(ByRef nDESmodel As Integer, ByRef SelectedItemChanged As Boolean, ByVal DoubleClickB As Boolean)

        Dim nodeIds(), lineIds(), areaIds(), solidIds(), groupIds() As Integer
        Dim pileIds As List(Of Integer)
        Dim detectedText As String

        Dim kC As String = ""
        Dim nStage As Integer = StagesTabs.SelectedIndex

        Dim lh As New List(Of Integer)

        Dim ot As Integer = -1

        Try
            If isProjectPlan = False Then

                Try
                    For nF = 0 To CountryLookup.DesignSections(sectionIndex).Footings.Count - 1

                        Dim kw = CountryLookup.DesignSections(sectionIndex).Footings(nF)

                        If kw.IsActive(CountryLookup.DesignSections(sectionIndex).CurrentStage) Then


                            If kw.BaseSoil.IsDetected(mousePoint.X, mousePoint.Y) Then

                                ' Only the piles of footings whose base is under the cursor are
                                ' checked, so the piles of other footings keep their flags.
                                For pileIndex = 0 To kw.Piles.Count - 1

                                    If kw.Piles(pileIndex).Element.MyPile.BottomEnd.IsDetected(mousePoint.X, mousePoint.Y) Then

                                        kw.Piles(pileIndex).Element.MyPile.BottomEnd.IsEnabled = True
                                        ' One entry per hit pile, holding that pile's footing
                                        ' index.
                                        lh.Add(nF)
                                        kC = "Pile " & kw.Piles(pileIndex).Element.MyPile.Name & "'s Footing with No: " & nF & " of " & kw.Name
                                    Else
                                        kw.Piles(pileIndex).Element.MyPile.BottomEnd.IsEnabled = False
                                    End If
                                Next


                            End If
                        End If


                    Next  'for all features


                Catch ex As Exception
                End Try

                ' In the section view ot is a count and is never below 0, so the redraw further
                ' down runs on every call.
                ot = lh.Count
                If ot = 0 Then
                    Try
                        For nF = 0 To CountryLookup.DesignSections(sectionIndex).Footings.Count - 1

                            Dim kw = CountryLookup.DesignSections(sectionIndex).Footings(nF)

                            If kw.IsActive(CountryLookup.DesignSections(sectionIndex).CurrentStage) Then

                                If kw.BaseSoil.IsDetected(mousePoint.X, mousePoint.Y) Then

                                    kC = "Footing No is:" & nF & " of " & kw.Name
                                    kw.BaseSoil.IsEnabled = True
                                    ' Starting from 0, ot ends as the number of hovered footing
                                    ' bases.
                                    ot += 1

                                Else
                                    kw.BaseSoil.IsEnabled = False
                                End If
                            End If


                        Next  'for all features
                    Catch ex As Exception
                    End Try


                End If


            Else
                Try
                    ' Project view: stops at the first active footing whose plan contains the
                    ' snapped cursor and uses it for the status text.
                    For nF = 0 To FootingModule.Footings.Count - 1

                        If FootingModule.Footings(nF).IsActive(CountryLookup.DesignSections(sectionIndex).CurrentStage) Then

                            If FootingModule.Footings(nF).DetectPlan(cursorX, cursorY, CountryLookup.DesignSections(sectionIndex).CurrentStage) Then

                                kC = "Footing No is:" & nF & " of " & FootingModule.Footings(nF).Name

                                Exit For
                            End If
                        End If

                    Next  'for all features
                Catch ex As Exception
                End Try

            End If

        Catch ex As Exception

        End Try


        If isProjectPlan = True Then

            Try
                Dim stageIndex As Integer = StagesTabs.SelectedIndex
                ' Replaces ot with the detected count minus one, so -1 means nothing is under the
                ' cursor and both the redraw and the dialog are skipped.
                ot = UpdateDetectedItems(stageIndex, nodeIds, lineIds, areaIds, solidIds, SelectedItemChanged, detectedText, groupIds, lh, pileIds)
            Catch ex As Exception

            End Try

        End If

        If ot >= 0 Then
            DrawRoutines123()
        End If

        ' detectedText is filled only in the project view, and text that stays empty becomes No
        ' item.
        kC = kC & detectedText

        If kC = "" Then kC = "No item"


        CoordinateStatusBar.Panels(3).Text = kC


        If DoubleClickB = True And ot >= 0 Then
            HandleDoubleClickItemDetected(lineIds, ot, areaIds, nodeIds, solidIds, groupIds)
        End If


    End Sub

    ''' <summary>
    ''' Outlines every 3D node whose plan flag is enabled with a 2-pixel pen; a missing node array
    ''' draws nothing.
    ''' </summary>
    Function DrawSelectedPaths_plan(ByRef g As System.Drawing.Graphics, ByRef MyColor As System.Drawing.Color) As Object
        Dim myPen As New Pen(MyColor)
        myPen.Width = 2
        Try
            If PlanRenderer2.Nodes3D IsNot Nothing Then
                For lf = 0 To PlanRenderer2.Nodes3D.GetUpperBound(0)
                    If PlanRenderer2.Nodes3D(lf).Plan.IsEnabled = True Then

                        g.DrawPath(myPen, PlanRenderer2.Nodes3D(lf).Plan.Path)
                    End If


                Next

            End If

        Catch ex As Exception

        End Try

    End Function
    ''' <summary>
    ''' Section view only: tests each footing base and each pile end against the last mouse pixel
    ''' and outlines the hits with a 2-pixel pen.
    ''' </summary>
    Function DrawSelectedPaths_DSplan(ByRef g As System.Drawing.Graphics, ByRef MyColor As System.Drawing.Color) As Object
        Dim myPen As New Pen(MyColor)
        myPen.Width = 2
        Try
            If isProjectPlan = False Then
                'Do not draw that in the whole project, only on the different project
                For Each it In CountryLookup.DesignSections(sectionIndex).Footings

                    If it.BaseSoil.IsDetected(mousePoint.X, mousePoint.Y) Then
                        g.DrawPath(myPen, it.BaseSoil.Path)
                    End If


                    For Each it1 In it.Piles
                        If it1.Element.MyPile.BottomEnd.IsDetected(mousePoint.X, mousePoint.Y) Then
                            g.DrawPath(myPen, it1.Element.MyPile.BottomEnd.Path)
                        End If

                    Next

                Next


            End If


        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Builds the detection text: each node as its name with X, Y and Z rounded to 3 decimals,
    ''' followed in the section view by the names of the detected footings. VB concatenation treats
    ''' the unassigned string as empty.
    ''' </summary>
    Private Function DetectionString3D(ByRef lineIds() As Integer, ByRef areaIds() As Integer, ByRef nodeIds() As Integer, ByRef solidIds() As Integer, ByRef groupIds() As Integer, ByRef footingIds As List(Of Integer)) As String


        Dim i As Integer
        Dim sk As String
        If nodeIds IsNot Nothing Then
            For i = 0 To nodeIds.GetUpperBound(0)


                sk = sk & ", " & "    " & PlanRenderer2.Nodes3D(nodeIds(i)).Name & "(" & Math.Round(PlanRenderer2.Nodes3D(nodeIds(i)).X, 3) & "," & Math.Round(PlanRenderer2.Nodes3D(nodeIds(i)).Y, 3) & "," & Math.Round(PlanRenderer2.Nodes3D(nodeIds(i)).Z, 3) & ")"
            Next
        End If

        If isProjectPlan = False Then
            If (footingIds.Count > 0) Then
                For i = 0 To footingIds.Count - 1
                    sk = sk & "   " & CountryLookup.DesignSections(sectionIndex).Footings(footingIds(i)).Name
                Next
            End If
        End If

        Return sk
    End Function

    ''' <summary>
    ''' Whether one item or several were found, the first detected node opens the node dialog with
    ''' its coordinates; confirming the dialog marks results as present and repaints.
    ''' </summary>
    Private Sub HandleDoubleClickItemDetected(ByRef lineIds() As Integer, ByVal itemCount As Integer, ByRef areaIds() As Integer, ByRef nodeIds() As Integer, ByRef solidIds() As Integer, ByRef groupIds() As Integer)

        If itemCount = 0 Then
            If nodeIds IsNot Nothing Then
                Dim FroInd As Integer = nodeIds(0)
                Dim FromNo As New FRM_Node3D(PlanRenderer2.Nodes3D(FroInd).X, PlanRenderer2.Nodes3D(FroInd).Y, PlanRenderer2.Nodes3D(FroInd).Z)
                If FromNo.GetValues = True Then
                    PlanRenderer2.HasResults = True
                    Me.Invalidate()
                End If

            End If
            Dim p As System.Array = groupIds

        Else
            If itemCount > 0 Then
                If nodeIds IsNot Nothing Then
                    Dim FroInd As Integer = nodeIds(0)
                    Dim FromNo As New FRM_Node3D(PlanRenderer2.Nodes3D(FroInd).X, PlanRenderer2.Nodes3D(FroInd).Y, PlanRenderer2.Nodes3D(FroInd).Z)
                    If FromNo.GetValues = True Then
                        PlanRenderer2.HasResults = True
                        Me.Invalidate()
                    End If
                End If
            End If

        End If


    End Sub

    ''' <summary>
    ''' Adds one perimeter point per click, and a node under the cursor replaces the click with that
    ''' node's exact coordinates. The first click stores the point twice, giving a fixed start and a
    ''' moving end. A later click closes the line when it is within 0.5 of the start and otherwise
    ''' appends a point.
    ''' </summary>
    Private Sub Handle_ClickDrawTemporaryLine(ByVal posX As Double, ByVal posY As Double)

        'Inserting X,Y point at the desired position. For instance, a Node can be at the desirable position.
        Dim nodeChanged As Boolean
        Dim nd() As Integer = CType(PlanRenderer2.DetectNodes3D(PlanRenderer2.Nodes3D, mousePoint.X, mousePoint.Y, nodeChanged), Integer())
        If nd IsNot Nothing Then
            posX = PlanRenderer2.Nodes3D(nd(0)).X
            posY = PlanRenderer2.Nodes3D(nd(0)).Y
        End If


        Select Case perimeterPointCount
            Case 0
                'Set the first point
                perimeterCompleted = False
                perimeterLine.ResetPoints(0, False)
                perimeterLine.Points(0).X = posX
                perimeterLine.Points(0).Y = posY
                perimeterLine.Points(1).X = posX
                perimeterLine.Points(1).Y = posY
                perimeterPointCount += 1
            Case Else

                perimeterCompleted = False
                ' Closing near the start resets the count to 1 and completes the line with the
                ' last point flagged as deleted, which drops the moving end.
                If perimeterLine.PointIsCloseToStart(posX, posY, 0.5) Then
                    perimeterCompleted = True
                    perimeterPointCount = 1
                    Handle_Perimeter3DdrawCompleted(perimeterLine, True, True)
                Else
                    perimeterLine.AddPoint(posX, posY)
                    perimeterPointCount += 1
                End If


        End Select

    End Sub

    ''' <summary>
    ''' Offers the line editor first. Then, when the footing-from-line command is active, it shapes
    ''' footing 0 from the line, sizes its stage data, activates it from stage 0, releases the
    ''' points and ends the command.
    ''' </summary>
    Private Sub Handle_Perimeter3DdrawCompleted(ByRef line As SurfaceLineModule.SurfaceLine, Optional fromUser As Boolean = True, Optional lastPointDeleted As Boolean = False)
        'fromUser: true if you open a dialog (user's command), false if comes from program.
        'lastPointDeleted: true if the last point is deleted.

        Dim isf As Integer

        If MsgBox("Do you want to edit this line?", MsgBoxStyle.YesNo, AppTitle & "...Confirm...PerimeterDrawing") = MsgBoxResult.Yes Then

            If lastPointDeleted = True Then
                isf = perimeterLine.Points.GetUpperBound(0)
                ' Drops the last point, the moving end: a line with upper bound 4 keeps indices 0
                ' to 3.
                ReDim Preserve perimeterLine.Points(isf - 1)
            End If
            Dim editForm As New FRM_EditSurfaceLine(perimeterLine)
        End If

        If DeepCommandManager.IsActive(Cmd_ExtLineFootid) Then
            ' VB names ignore case, so this local hides the sectionIndex field for the rest of the
            ' block: ds is design section 0, and footing 0 is the one shaped.
            Dim SectionIndex As Integer = 0

            Dim ds = CountryLookup.DesignSections(sectionIndex)

            ' A section with no footings gets one with thickness 1.0, so that index 0 exists.
            If ds.Footings.Count = 0 Then
                ds.Footings.Add(New FootingModule.Footing(True))
                ds.Footings(SectionIndex).Thickness = 1.0
            End If

            ds.Footings(SectionIndex).GenerateFromPath(perimeterLine, ds.Footings(SectionIndex).CenterX, ds.Footings(SectionIndex).CenterY)
            ds.Footings(SectionIndex).RedimStages(ds.GetNumberOfStages, True)

            'Activate the Footing 
            ds.Footings(SectionIndex).Activate(True, 0, ds.GetNumberOfStages)

            'Free Memory
            perimeterLine.Points = Nothing

            DeepCommandManager.ResetAllCommand()
        End If


        ' Redraws at once and then refreshes the form.
        UpdateDrawing()
        Refresh()
    End Sub
    'Shows the active plan command in the message panel
    Private Sub UpdateCurrentCommand()
        Dim S As String = ""
        ' The first active name in this order wins, so only one command is shown even when several
        ' are active; with none active the panel is empty.
        For Each name As String In New String() {cmdMOVEFOOTING, Cmd_ENTEREXTLINE, Cmd_ExtLineFootid, cmdADDsupport, cmdADDpilesinPath, cmdERASEFOOTING, cmdPROJECTXYZ, cmdPLANELEV, cmdEXCAVATEREGION}
            If DeepCommandManager.IsActive(name) Then
                S = name
                Exit For
            End If
        Next
        CoordinateStatusBar.Panels(4).Text = S
    End Sub
    Sub UpdateDrawing()
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' Counts the detected nodes only and returns that count minus one, where -1 means none; it
    ''' also builds the detection text.
    ''' </summary>
    Private Function UpdateDetectedItems(ByRef nodeIds() As Integer, ByRef lineIds() As Integer, ByRef areaIds() As Integer, ByRef solidIds() As Integer, ByRef selectionChanged As Boolean, ByRef detectedText As String, ByRef groupIds() As Integer, ByRef footingIds As List(Of Integer)) As Integer

        Dim pk As Integer = -1

        Try

            Dim nStage As Integer = StagesTabs.SelectedIndex

            nodeIds = CType(PlanRenderer2.DetectNodes3D(PlanRenderer2.Nodes3D, mousePoint.X, mousePoint.Y, selectionChanged), Integer())

            If nodeIds IsNot Nothing Then
                pk += nodeIds.GetUpperBound(0) + 1
            End If

            detectedText = DetectionString3D(lineIds, areaIds, nodeIds, solidIds, groupIds, footingIds)
        Catch ex As Exception

        End Try

        Return pk
    End Function

    ''' <summary>
    ''' Returns the number of detected items minus one, counting the nodes under the pixel, the
    ''' active footings under it and the piles in the first of those footings. With 2 nodes, 1
    ''' footing and 1 pile the result is -1+2+1+1 = 3, and 0 means exactly one item. An exception
    ''' keeps the count reached so far.
    ''' </summary>
    Private Function UpdateDetectedItems(ByRef nstage As Integer, ByRef nodeIds() As Integer, ByRef lineIds() As Integer, ByRef areaIds() As Integer, ByRef solidIds() As Integer, ByRef selectionChanged As Boolean, ByRef detectedText As String, ByRef groupIds() As Integer, ByRef footingIds As List(Of Integer), ByRef pileIds As List(Of Integer)) As Integer

        Dim pk As Integer = -1

        Try
            nodeIds = CType(PlanRenderer2.DetectNodes3D(PlanRenderer2.Nodes3D, mousePoint.X, mousePoint.Y, selectionChanged), Integer())

            If nodeIds IsNot Nothing Then pk += nodeIds.GetUpperBound(0) + 1
            footingIds = DetectListOfFootings(CountryLookup.DesignSections(sectionIndex))
            pk += footingIds.Count
            If (footingIds.Count > 0) Then
                ' Only the piles of the first detected footing are checked.
                pileIds = DetectListOfPilesAtFooting(CountryLookup.DesignSections(sectionIndex).Footings(footingIds(0)))
                pk += pileIds.Count
            End If
            detectedText = DetectionString3D(lineIds, areaIds, nodeIds, solidIds, groupIds, footingIds)
        Catch ex As Exception

        End Try

        Return pk
    End Function


    ''' <summary>
    ''' Finds the items under the cursor and, when a pile lies in a detected footing, asks whether
    ''' to delete the first such pile. RemoveAt shifts later piles down by one index. The form
    ''' refreshes only after a deletion.
    ''' </summary>
    Private Sub Handle_Delete_Pressed(ByRef nStage As Integer)

        Dim nodeIds(), lineIds(), areaIds(), solidIds(), groupIds() As Integer
        Dim footingIds As List(Of Integer)
        Dim pileIds As List(Of Integer)
        Dim sStr As String
        Dim x3, y2 As Boolean


        If UpdateDetectedItems(nStage, nodeIds, lineIds, areaIds, solidIds, y2, sStr, groupIds, footingIds, pileIds) >= 0 Then

            If nodeIds IsNot Nothing Then
                Dim nodeIndex As Integer = nodeIds(0)
                Me.Invalidate()
            End If

            ' Needs at least one pile and one footing; pileIds stays Nothing when no footing was
            ' detected.
            If pileIds IsNot Nothing AndAlso (pileIds.Count > 0 And footingIds.Count > 0) Then
                Dim fok As FootingModule.Footing = CountryLookup.DesignSections(sectionIndex).Footings(footingIds(0))
                Dim foMn As FootingModule.FootingPile = fok.Piles(pileIds(0))
                Dim answer As MsgBoxResult
                answer = MsgBox("Are you sure you want to delete Pile :" & foMn.Element.MyPile.Name, MsgBoxStyle.YesNo, AppTitle + "...Delete...Pile")

                If answer = MsgBoxResult.Yes Then
                    fok.Piles.RemoveAt(pileIds(0))
                    x3 = True
                End If

            End If
        End If

        If x3 = True Then

            Refresh()
        End If

    End Sub

    ''' <summary>
    ''' Runs detection at the last mouse pixel and marks results as present when exactly one item is
    ''' found, which is when the detection call returns 0.
    ''' </summary>
    Private Sub Handle_Activate_Deactivate(ByRef stage As Integer, ByRef mode As Integer, ByRef activate As Boolean)

        Dim nodeIds(), lineIds(), areaIds(), solidIds(), groupIds() As Integer
        Dim footingIds As List(Of Integer)
        Dim pileIds As List(Of Integer)

        Dim strup As String


        Dim selectionChanged As Boolean

        Dim StageIndex As Integer = StagesTabs.SelectedIndex

        Dim nChanged As Integer = UpdateDetectedItems(StageIndex, nodeIds, lineIds, areaIds, solidIds, selectionChanged, strup, groupIds, footingIds, pileIds)

        If nChanged = 0 Then
            PlanRenderer2.HasResults = True
        End If


    End Sub

    Private Sub ActivateSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateSupportItem.Click
        'Activate Support Item
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, 0, True)
    End Sub
    ''' <summary>
    ''' The previous stage is the selected tab minus one, held at 0: tab 3 gives 2 and tab 0 gives
    ''' 0.
    ''' </summary>
    Private Sub ActivateSupportPreviousStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateSupportPreviousItem.Click
        'Activate Support Item
        Dim StageIndex As Integer = Math.Max(StagesTabs.SelectedIndex - 1, 0)
        Handle_Activate_Deactivate(StageIndex, 0, True)
    End Sub
    Private Sub DeactivateSupportPrevious_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeactivateSupportPreviousItem.Click
        Dim StageIndex As Integer = Math.Max(StagesTabs.SelectedIndex, 0)
        Handle_Activate_Deactivate(StageIndex, 0, False)
    End Sub
    Private Sub DeactivateSupport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeactivateSupportItem.Click
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, 0, False)
    End Sub
    Private Sub ActivateFromStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateFromStageItem.Click
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, 1, True)
    End Sub

    Private Sub DeactivateFromStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeactivateFromStageItem.Click
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, -1, False)
    End Sub

    Private Sub ActivateBeforeStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateBeforeStageItem.Click
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, -1, True)
    End Sub
    Private Sub DeactivateBeforeStage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeactivateBeforeStageItem.Click
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, -1, False)
    End Sub
    Private Sub ActivateAllStages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateAllStagesItem.Click
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, 2, True)
    End Sub

    ''' <summary>
    ''' Re-detects at the pixel where the menu was opened, overwriting mouseX and mouseY. For a
    ''' footing (kind 1) it optimises that footing's reinforcement across the sections and
    ''' refreshes.
    ''' </summary>
    Private Sub BTN_OptimizeCap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OptimizeCapItem.Click

        Try


            mouseX = plotSettings.Xmin + (mousePoint.X - marginLeft) / planScale
            mouseY = plotSettings.Ymax - (mousePoint.Y - marginTop) / planScale
            isDragging = False


            Call PlanRenderer2.DetectPlan_MouseDown(CountryLookup.DesignSections(sectionIndex).CurrentStage, mouseX, mouseY, CountryLookup.DesignSections(sectionIndex).ProjectInfo, detectedKind, detectedFooting, detectedPile, detectedItem, False, sectionIndex, CountryLookup.DesignSections(sectionIndex), mousePoint)

            'This Sub will determine all variables which identify the clicked object    
            Select Case detectedKind

                Case 1

                    If detectedFooting >= 0 Then

                        FootingModule.FootingOptimizeReinforcement(CountryLookup.DesignSections(), detectedFooting, sectionIndex, CountryLookup.Project3D)

                        Refresh()
                    Else
                        Exit Sub
                    End If

                Case 2
                    Dim ii As Integer = detectedPile
                    Dim otbs As Integer = 0

                Case 0

            End Select

        Catch ex As Exception

        End Try
    End Sub

    Private Sub DeactivateAllStages_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DeactivateAllStagesItem.Click
        Dim StageIndex As Integer = StagesTabs.SelectedIndex
        Handle_Activate_Deactivate(StageIndex, 2, False)
    End Sub

    ''' <summary>
    ''' Lists, in ascending order, the footings that are active at the section's current stage and
    ''' whose base is under the last mouse pixel; an exception returns the footings found so far.
    ''' </summary>
    Private Function DetectListOfFootings(ByRef section As SummaryTableBuilder.DesignSection) As List(Of Integer)
        'From total number of footings, return the detected footings.
        Dim LisOFF As New List(Of Integer)

        Try
            Dim c As Integer = section.Footings.Count - 1
            For f = 0 To c


                Dim ff = section.Footings(f)

                If ff.IsActive(section.CurrentStage) Then

                    If ff.BaseSoil.IsDetected(mousePoint.X, mousePoint.Y) Then
                        LisOFF.Add(f)
                    End If

                End If

            Next

        Catch ex As Exception
        End Try

        Return LisOFF
    End Function


    ''' <summary>
    ''' Lists the indices of piles whose bottom end is under the last mouse pixel, without any stage
    ''' check.
    ''' </summary>
    Private Function DetectListOfPilesAtFooting(ByRef footing As FootingModule.Footing) As List(Of Integer)

        Dim ff As New List(Of Integer)

        Dim np As Integer = footing.Piles.Count - 1
        For pile1 = 0 To np
            Dim ew = footing.Piles(pile1).Element

            If ew.MyPile.BottomEnd.IsDetected(mousePoint.X, mousePoint.Y) Then

                ff.Add(pile1)
            End If

        Next  'for all features

        Return ff
    End Function

End Class
