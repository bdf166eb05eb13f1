' Hosts an OpenTK viewport that draws the selected design section of CountryLookup.Project3D in
' one of three analysis modes (single pile, pile cap, bridge) and lets the user orbit, pan and
' zoom with the mouse. Work is split in two passes: update3DGraphics rebuilds the section's
' geometry for one stage when the form is built or the stage tab changes, and render3Dgraphics
' draws that geometry on every Paint, which RenderTimer triggers each tick. The stage tabs and the
' section's CurrentStage are synced in both directions, and currentStage is the shared index that
' every update and render call passes down. renderFooting stores its footing in currentfooting,
' which the Object overload of render2Dcomponents then reads, so that overload must run after
' renderFooting. Camera state lives in tarPos, target and viewUp; the mouse handlers change it in
' place and graphSetup reads it before each 3D pass.
Imports Csharp.DeepEx
Imports OpenTK.Graphics.OpenGL

Public Class FRM_3DVIEW
    ''' <summary>
    ''' Timer period in milliseconds; RenderTimer invalidates the viewport at this rate, so it sets
    ''' how often the scene is redrawn.
    ''' </summary>
    Dim renderInterval As Single = 15
    ''' <summary>
    ''' Camera (eye) position handed to graphSetup, the mouse rotations, panning and zooming; the
    ''' overloaded constructor replaces it with an offset from a given target.
    ''' </summary>
    Dim tarPos As New point3d(76, 2226, 76, 0)
    ''' <summary>
    ''' target is the look-at point; movingview and Tarup are the pan directions that
    ''' calculateMovingVectors fills on a left-button press and MouseMove reads while panning.
    ''' </summary>
    Dim target, movingview, Tarup As New point3d(0, 0, 0, 0)
    ''' <summary>
    ''' Gates every 3D drawing block in the render methods: geometry is drawn only while this is
    ''' True, and each timer tick sets it back to True.
    ''' </summary>
    Dim renderisNOtupdatingBOOL As Boolean = True
    Dim ismousedown As Boolean = False
    Dim ismousedownWheel As Boolean = False
    ''' <summary>
    ''' mousedownLocation is where the current drag began and CURRENTMOUSELOCATION is the previous
    ''' MouseMove sample; rotation speed is chosen by comparing the two.
    ''' </summary>
    Dim mousedownLocation, CURRENTMOUSELOCATION As New point2d(0, 0)
    Dim movemode As Boolean
    Public DeformationScale As Double = 85
    Dim barLimit As Integer
    Dim textHeight As Integer = 45
    Dim reversebarbool As Boolean = True
    ''' <summary>
    ''' The Z axis is the camera's up direction, so rotateGraphicsZ orbits around the vertical.
    ''' </summary>
    Dim viewUp As New point3d(0, 0, 1, 0)
    Dim tarscale As Double = 1
    ''' <summary>
    ''' Footing currently being updated or drawn; renderFooting and update3DpilecapMode set it, and
    ''' the Object overload of render2Dcomponents reads it for the colour bar and load labels.
    ''' </summary>
    Dim currentfooting As FootingModule.Footing
    ''' <summary>
    ''' Stage index shared by all update and render calls; the tab handler sets it, and
    ''' render3Dgraphics clamps it to the section's stage range.
    ''' </summary>
    Dim currentStage As Integer
    ''' <summary>
    ''' Most recently built colour bar; each 2D overlay pass rebuilds it before drawing its text.
    ''' </summary>
    Dim bar3D As colorbarGraphics3d

    Sub New()
        InitializeComponent()
        ' The timer is started before the GL context and resources are set up, but its ticks only
        ' run once the constructor has returned and the message loop is running.
        RenderTimer.Interval = renderInterval
        RenderTimer.Start()
        ' The GL context has to be current before the font and texture are loaded, because both
        ' upload data to the GPU through this context.
        Viewport.MakeCurrent()
        BoldFont3D.load14Font()
        loadtexture(2, UnitConversions.ProjectFolder & "\Resources\s.BMP")
        ' One tab per stage, named "Stage 1" to "Stage N"; Paint later adds or removes tabs so the
        ' count becomes the stage count plus one.
        Dim stagesize = CountryLookup.Project3D.DesignSections(SelectedLoadCase).GetNumberOfStages
        For js = 1 To stagesize
            StageTabs.TabPages.Add("Stage " & js)
        Next
        ' Setting SelectedIndex raises SelectedIndexChanged, so TBStages_IndexChanged runs here
        ' and already updates the geometry for the section's stage.
        StageTabs.SelectedIndex = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
        update3DGraphics()
    End Sub
    ''' <summary>
    ''' Same setup as the parameterless constructor, but the view is centred on the given point
    ''' (tarx, tary, tarz) instead of the default camera.
    ''' </summary>
    Sub New(ByVal tarx As Double, ByVal tary As Double, ByVal tarz As Double)
        InitializeComponent()
        RenderTimer.Interval = renderInterval
        RenderTimer.Start()
        Viewport.MakeCurrent()
        BoldFont3D.load14Font()
        loadtexture(2, UnitConversions.ProjectFolder & "\Resources\BG.BMP")
        Dim stagesize = CountryLookup.Project3D.DesignSections(SelectedLoadCase).GetNumberOfStages
        For js = 1 To stagesize
            StageTabs.TabPages.Add("Stagedsa " & js)
        Next
        StageTabs.SelectedIndex = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
        ' The eye is placed 195 units away on each axis, with the Y offset negative: for a target
        ' of (10, 20, 0) the camera sits at (205, -175, 195) looking at (10, 20, 0).
        tarPos.x = tarx + 195
        tarPos.y = tary - 195
        tarPos.z = tarz + 195
        target.x = tarx
        target.y = tary
        target.z = tarz
        update3DGraphics()
    End Sub
    ''' <summary>
    ''' Handles both tab events, so a single tab change can call update3DGraphics twice; any
    ''' exception is swallowed, leaving the previous stage's geometry on screen.
    ''' </summary>
    Public Sub TBStages_IndexChanged(sender As Object, e As EventArgs) Handles StageTabs.TabIndexChanged, StageTabs.SelectedIndexChanged
        Try
            Dim newstageindex = StageTabs.SelectedIndex

            ' SelectedIndex is -1 when no tab is selected, for example while the tab pages are
            ' being rebuilt.
            If newstageindex < 0 Then
                Exit Sub
            End If

            ' Paint keeps one more tab than there are stages, so the last tab's index is capped to
            ' the last valid stage: with 3 stages, selecting tab 3 gives stage 2.
            currentStage = Math.Min(newstageindex, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages.Count - 1)


            ' Stores the stage in the model so that Paint, which copies CurrentStage back into the
            ' tabs, keeps this selection.
            CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage = currentStage
            update3DGraphics()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Runs on every invalidate from the timer. It first syncs the tabs with the model, then draws
    ''' the scene.
    ''' </summary>
    Private Sub glcontrol1_Paint(sender As Object, e As PaintEventArgs) Handles Viewport.Paint
        ' If another part of the program changed the section's CurrentStage, the tab selection
        ' follows it; this raises the tab event, which recomputes the geometry.
        If StageTabs.SelectedIndex <> CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage Then
            StageTabs.SelectedIndex = CountryLookup.Project3D.DesignSections(SelectedLoadCase).CurrentStage
        End If

        ' Keeps stage count + 1 tabs. Example: 3 stages and 2 existing tabs gives reqtabs 4, so
        ' two tabs are added, named "Stage 2" and "Stage 3" (2 + js - 1 for js = 1 and 2).
        Dim reqtabs = CountryLookup.Project3D.DesignSections(SelectedLoadCase).GetNumberOfStages + 1
        Dim currentTabsCount = StageTabs.TabPages.Count

        If reqtabs > StageTabs.TabPages.Count Then
            For js = 1 To reqtabs - StageTabs.TabPages.Count
                StageTabs.TabPages.Add("Stage " & currentTabsCount + js - 1)
            Next
        ElseIf StageTabs.TabPages.Count > reqtabs Then
            ' Removes surplus tabs from the end, one at a time, until the count equals reqtabs.
            For js = 1 To StageTabs.TabPages.Count - reqtabs
                StageTabs.TabPages.RemoveAt(StageTabs.TabPages.Count - 1)
            Next

        End If


        render3Dgraphics()
    End Sub
    ''' <summary>
    ''' Draws one frame: background, then the mode-specific scene, then swaps buffers. It relies on
    ''' geometry prepared earlier by update3DGraphics.
    ''' </summary>
    Sub render3Dgraphics()
        Dim currentds As Integer = SelectedLoadCase
        ' Clamps the stage into 0..Stages.Count-1; with zero stages Min gives -1, and Max turns
        ' that into 0.
        currentStage = Math.Max(0, Math.Min(currentStage, CountryLookup.Project3D.DesignSections(SelectedLoadCase).Stages.Count - 1))

        Viewport.MakeCurrent()
        GL.ClearColor(Color.White)
        drawbackground()

        ' DeepFNDanalysisMode picks the scene: 0 is single pile, 1 is pile cap, 2 is bridge; any
        ' other value draws only the background.
        If CountryLookup.Project3D.DesignSections(currentds).DeepFNDanalysisMode = 0 Then
            Dim clear As Boolean = False
            renderSinglePile(currentds, clear)
        ElseIf CountryLookup.Project3D.DesignSections(currentds).DeepFNDanalysisMode = 1 Then
            renderPileCapMode(currentds)
        ElseIf CountryLookup.Project3D.DesignSections(currentds).DeepFNDanalysisMode = 2 Then
            renderBridgeMode(currentds)
        End If
        ' In OpenTK, a swap interval of -1 asks for adaptive vertical sync where the driver
        ' supports it.
        OpenTK.Graphics.GraphicsContext.CurrentContext.SwapInterval = -1
        Viewport.SwapBuffers()


    End Sub
    ''' <summary>
    ''' Draws a full-window 2D backdrop in pixel coordinates: a flat light-grey strip over the
    ''' bottom 10% of the height, and above it a vertical gradient from the same grey to a darker
    ''' grey at the top.
    ''' </summary>
    Sub drawbackground()
        GL.Clear(ClearBufferMask.ColorBufferBit Or ClearBufferMask.DepthBufferBit)
        GL.Clear(ClearBufferMask.StencilBufferBit Or ClearBufferMask.DepthBufferBit)

        GL.Disable(EnableCap.StencilTest)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        ' Pixel-space projection: (0,0) is the bottom-left corner and (Width, Height) the
        ' top-right, so the quads below are given in pixels.
        GL.Ortho(0, Viewport.Width, 0, Viewport.Height, -1, 1)

        Dim myYmid = 0.1
        GL.Begin(BeginMode.Quads)
        GL.Color3(0.95, 0.95, 0.95)
        GL.Vertex2(0, 0)
        GL.Vertex2(Viewport.Width, 0)
        GL.Color3(0.95, 0.95, 0.95)
        GL.Vertex2(Viewport.Width, Viewport.Height * myYmid)
        GL.Vertex2(0.0, Viewport.Height * myYmid)
        GL.End()

        GL.Begin(BeginMode.Quads)
        GL.Color3(0.95, 0.95, 0.95)
        GL.Vertex2(0.0, Viewport.Height * myYmid)
        GL.Vertex2(Viewport.Width, Viewport.Height * myYmid)
        GL.Color3(100 / 255, 101 / 255, 102 / 255)
        GL.Vertex2(Viewport.Width, Viewport.Height)
        GL.Vertex2(0, Viewport.Height)
        GL.End()

        ' Clears depth and stencil after the backdrop so that 3D geometry drawn later is not
        ' hidden behind it.
        GL.Clear(ClearBufferMask.StencilBufferBit Or ClearBufferMask.DepthBufferBit)
    End Sub
    ''' <summary>
    ''' Draws the single-pile scene: the FEM mesh or FEM results when an FEM model has been started
    ''' for this section, otherwise the anchor model together with its soil graphics.
    ''' </summary>
    Sub renderSinglePile(ByRef currentds As Integer, ByRef clear As Boolean)
        Dim show2Dresults As Boolean = False
        ' VB's And does not short-circuit, so FemModel.CurrentStage is read in the nested If only
        ' after this check has confirmed FemModel exists.
        If CountryLookup.Project3D.DesignSections(currentds).ModelType = 1 And IsNothing(CountryLookup.Project3D.DesignSections(currentds).FemModel) = False Then
            If CountryLookup.Project3D.DesignSections(currentds).FemModel.CurrentStage <> 0 Then
                show2Dresults = True
            End If

        End If

        If show2Dresults Then

            GL.LineWidth(0)
            GL.PolygonOffset(0, 0)
            graphSetup(Viewport, tarPos, target, viewUp, False, False)


            GL.Enable(EnableCap.DepthTest)
            If renderisNOtupdatingBOOL Then

                GL.EnableClientState(ArrayCap.VertexArray)
                GL.EnableClientState(ArrayCap.ColorArray)

                If Not IsNothing(CountryLookup.Project3D.DesignSections(currentds).FemModel) Then

                    ' The FEM model's own CurrentStage value picks what is drawn: 1 draws the
                    ' mesh, 2 draws results, but only if that stage has been calculated.
                    Select Case CountryLookup.Project3D.DesignSections(currentds).FemModel.CurrentStage
                        Case 1
                            CountryLookup.Project3D.DesignSections(currentds).FemModel.render3DFEMmesh(currentStage)

                        Case 2
                            If CountryLookup.Project3D.DesignSections(currentds).FemModel.IsCalculated(currentStage) Then
                                CountryLookup.Project3D.DesignSections(currentds).FemModel.render3DFEMpost(currentStage)
                                ' drawOverlay is False, so this call only resets to pixel
                                ' projection and toggles texturing; no colour bar or info text is
                                ' drawn.
                                render2Dcomponents(CountryLookup.Project3D.DesignSections(currentds).FemModel, False)
                            End If
                    End Select

                End If


                GL.Disable(EnableCap.DepthTest)
                GL.DisableClientState(ArrayCap.VertexArray)
                GL.DisableClientState(ArrayCap.ColorArray)
            End If
        Else
            GL.LineWidth(0)
            GL.PolygonOffset(0, 0)
            graphSetup(Viewport, tarPos, target, viewUp, clear, False)


            GL.Enable(EnableCap.DepthTest)
            If renderisNOtupdatingBOOL Then

                GL.EnableClientState(ArrayCap.VertexArray)
                GL.EnableClientState(ArrayCap.ColorArray)

                CountryLookup.Project3D.DesignSections(currentds).Anchors3(0).renderGraphics3D()
                If CountryLookup.Project3D.DesignSections(currentds).ModelType = 1 And CountryLookup.Project3D.DesignSections(currentds).UseModelCheck = True Then
                    CountryLookup.Project3D.DesignSections(currentds).Anchors3(0).renderSoilFemGraphics(currentds)
                End If
                ' Soil layers are shown for model type 0, or whenever the section has not been
                ' calculated yet.
                If CountryLookup.Project3D.DesignSections(currentds).ModelType = 0 Or CountryLookup.Project3D.DesignSections(currentds).IsCalculated = False Then
                    ' Left and Right are passed for both the X and Y extents, so the soil boxes
                    ' have a square footprint.
                    renderSoilLayers(CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Left, CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Right, CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Left, CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Right)
                End If


                GL.Disable(EnableCap.DepthTest)
                GL.DisableClientState(ArrayCap.VertexArray)
                GL.DisableClientState(ArrayCap.ColorArray)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Pile-cap scene: FEM mesh or results (with pile force diagrams) when an FEM stage is active,
    ''' otherwise each footing is drawn through renderFooting.
    ''' </summary>
    Sub renderPileCapMode(ByRef currentds As Integer)

        Dim show2Dresults As Boolean = False

        If CountryLookup.Project3D.DesignSections(currentds).ModelType = 1 And IsNothing(CountryLookup.Project3D.DesignSections(currentds).FemModel) = False Then
            If CountryLookup.Project3D.DesignSections(currentds).FemModel.CurrentStage <> 0 Then
                show2Dresults = True
            End If

        End If
        If show2Dresults Then


            GL.LineWidth(0)
            GL.PolygonOffset(0, 0)
            graphSetup(Viewport, tarPos, target, viewUp, False, False)


            GL.Enable(EnableCap.DepthTest)
            If renderisNOtupdatingBOOL Then

                GL.EnableClientState(ArrayCap.VertexArray)
                GL.EnableClientState(ArrayCap.ColorArray)



                If Not IsNothing(CountryLookup.Project3D.DesignSections(currentds).FemModel) Then

                    Select Case CountryLookup.Project3D.DesignSections(currentds).FemModel.CurrentStage
                        Case 1
                            CountryLookup.Project3D.DesignSections(currentds).FemModel.render3DFEMmesh(currentStage)
                        Case 2
                            If CountryLookup.Project3D.DesignSections(currentds).FemModel.IsCalculated(currentStage) Then


                                CountryLookup.Project3D.DesignSections(currentds).FemModel.render3DFEMpost(currentStage)

                                ' Only the first footing's piles get force diagrams in FEM result
                                ' mode.
                                renderMNQpiles(CountryLookup.Project3D.DesignSections(currentds).Footings(0), currentds)

                                render2Dcomponents(CountryLookup.Project3D.DesignSections(currentds).FemModel, False)

                            End If

                    End Select

                End If

                GL.Disable(EnableCap.DepthTest)
                GL.DisableClientState(ArrayCap.VertexArray)
                GL.DisableClientState(ArrayCap.ColorArray)
            End If
        Else
            If CountryLookup.Project3D.DesignSections(currentds).Footings.Count > 0 Then
                For ifoot = 0 To CountryLookup.Project3D.DesignSections(currentds).Footings.Count - 1
                renderFooting(currentds, ifoot, False)
                Next
            End If

        End If

    End Sub
    ''' <summary>
    ''' Draws force diagrams for each pile of a footing at currentStage. The diagram scale is 5% of
    ''' the Lf value of the pile's last Li entry, so a final Lf of 20 gives 1.0.
    ''' </summary>
    Friend Sub renderMNQpiles(ByRef pileFooting As FootingModule.Footing, ByRef currentds As Integer)

        For jpile = 0 To pileFooting.Piles.Count - 1
            ' A pile without stress points ends the whole loop, so piles after it get no diagram.
            If pileFooting.Piles(jpile).Element.MyRes.StressPoints Is Nothing Then
                Exit For
            End If

            ' Each pile is wrapped separately, so an exception on one pile (for example when
            ' currentStage has no stress point) only skips that pile.
            Try
                Dim scalocal = 0.05 * pileFooting.Piles(jpile).Element.MyPile.Li(pileFooting.Piles(jpile).Element.MyPile.Li.Count - 1).Lf

                renderPlotMQdxNonFEM(pileFooting.Piles(jpile).Element.MyRes.StressPoints(currentStage).X, pileFooting.Piles(jpile).Element.MyRes.StressPoints(currentStage).Y, pileFooting.Piles(jpile).Element.MyRes.StressPoints(currentStage).Z, pileFooting.Piles(jpile).Element.MyRes.StressPoints(currentStage), scalocal, MemberFlags, CountryLookup.Project3D.DesignSections(currentds).PileCapResults)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Overlay for FEM views: switches to pixel coordinates and, when drawOverlay is set, asks the
    ''' model for the colour-bar range and draws the bar and info text. The bar's geometry is drawn
    ''' before 2D texturing is enabled, and its text after.
    ''' </summary>
    Friend Sub render2Dcomponents(ByRef model As FeModelImporter, ByRef drawOverlay As Boolean)
        ' set modelview matrix to identity and load the projection matrix identity matrix
        GL.Disable(EnableCap.StencilTest)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.Ortho(0, Viewport.Width, 0, Viewport.Height, -1, 1)

        Dim resultheadingname As String = ""
        Dim resultMin As Double
        Dim resultMax As Double
        Dim reverse As Boolean
        Dim drawcolorbar As Boolean

        If drawOverlay Then

            ' getColorBarVars fills the heading, range, reverse flag and drawcolorbar through its
            ' ByRef arguments; drawcolorbar stays False when drawOverlay is False.
            model.getColorBarVars(currentStage, resultheadingname, resultMin, resultMax, reverse, drawcolorbar)
            If drawcolorbar = True Then
                ' Positions are in pixels from the ortho projection above; the bar's X positions
                ' are at 69% of the viewport width.
                bar3D = New colorbarGraphics3d(BoldFont3D, resultheadingname, resultMin, resultMax, 69 / 100 * Viewport.Width, 69 / 100 * Viewport.Width, 364, 373)
                bar3D.reversebarvalues = reverse
                bar3D.renderColorbar()

            End If
        End If


        GL.Enable(EnableCap.Texture2D)
        If drawOverlay Then
            If drawcolorbar = True Then
                bar3D.rendertext()
            End If
            model.RenderAdditionalInfoTopLeft(0, 69 / 100 * Viewport.Width, 248 / 100 * Viewport.Height)
        End If


        GL.Disable(EnableCap.Texture2D)
    End Sub
    ''' <summary>
    ''' Bridge scene: the bridge model first, then every footing of the section drawn over it in the
    ''' same frame.
    ''' </summary>
    Sub renderBridgeMode(ByRef currentds As Integer)


        renderBridge(currentds, 1.0)

        If CountryLookup.Project3D.DesignSections(currentds).Footings.Count > 0 Then
            For ifoot = 0 To CountryLookup.Project3D.DesignSections(currentds).Footings.Count - 1
                renderFooting(currentds, ifoot, False)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Sets up the camera and draws the bridge model for currentStage; the model also receives the
    ''' eye position tarPos.
    ''' </summary>
    Sub renderBridge(ByRef currentds As Integer, ByRef scalefactor As Double)
        GL.LineWidth(0)
        GL.PolygonOffset(0, 0)
        graphSetup(Viewport, tarPos, target, viewUp, False, True)
        GL.Enable(EnableCap.DepthTest)

        If renderisNOtupdatingBOOL Then

            GL.EnableClientState(ArrayCap.VertexArray)
            GL.EnableClientState(ArrayCap.ColorArray)

            CountryLookup.Project3D.DesignSections(currentds).Bridge.Model.RenderBridge(tarPos, currentds, currentStage)

            GL.DisableClientState(ArrayCap.VertexArray)
            GL.DisableClientState(ArrayCap.ColorArray)
        End If


    End Sub
    ''' <summary>
    ''' Draws one footing: loads, slab, piles, pile force diagrams when results exist, soil, then
    ''' the 2D overlay. It sets currentfooting first, because the overlay reads that field.
    ''' </summary>
    Sub renderFooting(ByRef currentDS As Integer, ByRef ifoot As Integer, ByRef clear As Boolean)

        currentfooting = CountryLookup.Project3D.DesignSections(currentDS).Footings(ifoot)

        GL.LineWidth(0)
        GL.PolygonOffset(0, 0)
        graphSetup(Viewport, tarPos, target, viewUp, clear, False)
        GL.Enable(EnableCap.DepthTest)

        If renderisNOtupdatingBOOL Then

            GL.EnableClientState(ArrayCap.VertexArray)
            GL.EnableClientState(ArrayCap.ColorArray)

            currentfooting.renderLoadGraphics()
            currentfooting.renderSlabGraphics(currentDS, currentStage)

            currentfooting.renderpilegraphics()
            GL.PolygonOffset(0, 0)
            ' Force diagrams need both pile springs on the footing and a calculated section; the
            ' analysis mode picks which coordinates and plot routine to use.
            If currentfooting.PileSprings.Count > 0 And CountryLookup.Project3D.DesignSections(currentDS).IsCalculated = True Then

                Select Case CountryLookup.Project3D.DesignSections(currentDS).DeepFNDanalysisMode
                    Case 1


                        For Eachpile = 0 To currentfooting.Piles.Count - 1
                            ' As in renderMNQpiles, the first pile without stress points ends the
                            ' loop.
                            If currentfooting.Piles(Eachpile).Element.MyRes.StressPoints Is Nothing Then
                                Exit For
                            End If

                            Try
                                Dim scalocal = 0.05 * currentfooting.Piles(Eachpile).Element.MyPile.Li(currentfooting.Piles(Eachpile).Element.MyPile.Li.Count - 1).Lf

                                renderPlotMQdxNonFEM(currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage).X, currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage).Y, currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage).Z, currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage), scalocal, MemberFlags, CountryLookup.Project3D.DesignSections(currentDS).PileCapResults)
                            Catch ex As Exception

                            End Try
                        Next
                    ' Bridge mode uses the X3D/Y3D/Z3D coordinates and renderPlotMQdx, instead of
                    ' X/Y/Z and the NonFEM routine used in pile-cap mode.
                    Case 2


                        For Eachpile = 0 To currentfooting.Piles.Count - 1
                            If currentfooting.Piles(Eachpile).Element.MyRes.StressPoints Is Nothing Then
                                Exit For
                            End If

                            Try
                                Dim scalocal = 0.05 * currentfooting.Piles(Eachpile).Element.MyPile.Li(currentfooting.Piles(Eachpile).Element.MyPile.Li.Count - 1).Lf

                                renderPlotMQdx(currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage).X3D, currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage).Y3D, currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage).Z3D, currentfooting.Piles(Eachpile).Element.MyRes.StressPoints(currentStage), scalocal, MemberFlags, CountryLookup.Project3D.DesignSections(currentDS).PileCapResults)
                            Catch ex As Exception

                            End Try
                        Next
                End Select

            End If

            If CountryLookup.Project3D.DesignSections(currentDS).ModelType = 0 Or CountryLookup.Project3D.DesignSections(currentDS).IsCalculated = False Then
                ' The parameterless overload sizes the soil boxes from the project extents rather
                ' than from the passed bounds.
                renderSoilLayers()
            End If

            GL.Disable(EnableCap.DepthTest)
            GL.DisableClientState(ArrayCap.VertexArray)
            GL.DisableClientState(ArrayCap.ColorArray)

            ' Called with one Integer argument, so VB picks the Object overload, not the
            ' FeModelImporter one.
            render2Dcomponents(currentDS)

        End If


    End Sub
    ''' <summary>
    ''' Footing overlay in pixel coordinates: a colour bar for the active slab result layer or for
    ''' the deformation model, then the footing's load labels and the bar text. currentds arrives as
    ''' Object and is used late-bound as the section index.
    ''' </summary>
    Sub render2Dcomponents(ByVal currentds As Object)
        ' set modelview matrix to identity and load the projection matrix identity matrix
        GL.Disable(EnableCap.StencilTest)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.Ortho(0, Viewport.Width, 0, Viewport.Height, -1, 1)

        Dim resultheadingname As String

        If ActiveLayer > 0 And CountryLookup.Project3D.DesignSections(currentds).IsCalculated Then

            ' This temporary importer is used only to translate ActiveLayer into a slab result
            ' identifier through DeepfndTodEEPEXslabresults.
            Dim footresultsCoordinationNo = New FeModelImporter(0.0, 0)


            ' The heading, minimum and maximum all come from the current footing's
            ' ShellCoordinators entry for currentStage, so renderFooting must have set
            ' currentfooting first.
            resultheadingname = currentfooting.ShellCoordinators(currentStage).getDesctiption(footresultsCoordinationNo.DeepfndTodEEPEXslabresults(ActiveLayer), CountryLookup.Project3D)

            bar3D = New colorbarGraphics3d(BoldFont3D, resultheadingname, currentfooting.ShellCoordinators(currentStage).getminValue(footresultsCoordinationNo.DeepfndTodEEPEXslabresults(ActiveLayer)), currentfooting.ShellCoordinators(currentStage).getmaxValue(footresultsCoordinationNo.DeepfndTodEEPEXslabresults(ActiveLayer)), 69 / 100 * Viewport.Width, 69 / 100 * Viewport.Width, 364, 373)
            bar3D.renderColorbar()

        End If
        If CountryLookup.Project3D.DesignSections(currentds).ModelType = 1 Then
            If SelectedNode > -1 And CountryLookup.Project3D.DesignSections(currentds).IsCalculated = True Then

                ' The deformation bar replaces any slab bar built above, so when both conditions
                ' hold, the text drawn below belongs to this bar.
                bar3D = New colorbarGraphics3d(BoldFont3D, currentfooting.DeformModels(currentStage).getDesctiption, currentfooting.DeformModels(currentStage).getminValue, currentfooting.DeformModels(currentStage).getmaxValue, 69 / 100 * Viewport.Width, 69 / 100 * Viewport.Width, 364, 373)
                bar3D.renderColorbar()
            End If

        End If

        GL.Enable(EnableCap.Texture2D)
        currentfooting.drawLoadTextGraphics(Viewport, tarPos, target)
        ' This condition repeats the one that built the slab bar, so rendertext is never called on
        ' a bar from an earlier frame.
        If ActiveLayer > 0 And CountryLookup.Project3D.DesignSections(currentds).IsCalculated = True Then
            bar3D.rendertext()

        End If
        If CountryLookup.Project3D.DesignSections(currentds).ModelType = 1 And SelectedNode > -1 And CountryLookup.Project3D.DesignSections(currentds).IsCalculated = True Then
            bar3D.rendertext()
        End If

        GL.Disable(EnableCap.Texture2D)
    End Sub

    ''' <summary>
    ''' Rebuilds the geometry of the selected section for currentStage. The mode dispatch matches
    ''' render3Dgraphics, so the update and render routines for a mode are always used together.
    ''' </summary>
    Sub update3DGraphics()
        Dim currentds As Integer = SelectedLoadCase

        Select Case CountryLookup.Project3D.DesignSections(currentds).DeepFNDanalysisMode
            Case 0
                update3DsinglepileMode()
            Case 1
                update3DpilecapMode()
            Case 2
                update3DbridgeMode()
        End Select


    End Sub
    ''' <summary>
    ''' Single-pile update: refreshes the FEM mesh or results for calculated FEM models, otherwise
    ''' rebuilds the anchor geometry, deformed or undeformed.
    ''' </summary>
    Sub update3DsinglepileMode()
        Dim currentds As Integer = SelectedLoadCase
        Dim stageLocal As Integer = currentStage

        Dim deformscale As Double


        If CountryLookup.Project3D.DesignSections(currentds).ModelType = 1 And CountryLookup.Project3D.DesignSections(currentds).IsCalculated = True Then


            If GroupFlag And CountryLookup.Project3D.DesignSections(currentds).IsCalculated Then
            End If
            Select Case CountryLookup.Project3D.DesignSections(currentds).FemModel.CurrentStage
                Case 1
                    CountryLookup.Project3D.DesignSections(currentds).FemModel.update3DFEMmesh(stageLocal)

                Case 2
                    If CountryLookup.Project3D.DesignSections(currentds).FemModel.IsCalculated(stageLocal) Then
                        ' Results are read for the stage before update3DFEMpost builds graphics
                        ' from them.
                        CountryLookup.Project3D.DesignSections(currentds).FemModel.readResults(stageLocal)
                        CountryLookup.Project3D.DesignSections(currentds).FemModel.update3DFEMpost(stageLocal)
                    End If
            End Select
        Else


            ' A deformed shape is shown only when GroupFlag is set and the section is calculated;
            ' otherwise deformscale stays 0 and the undeformed geometry is built.
            Dim isDeformed = GroupFlag And CountryLookup.Project3D.DesignSections(currentds).IsCalculated
            If isDeformed Then

                ' Example: ModelScale 2 and a displacement scale of 0.5 give 2 × 16 × 0.5 = 16.
                deformscale = CountryLookup.Project3D.DesignSections(currentds).ModelScale * 16 * CountryLookup.Project3D.DesignSections(currentds).Anchors3(0).getDispScale(stageLocal)
            End If


            If Not isDeformed Then

                CountryLookup.Project3D.DesignSections(currentds).Anchors3(0).updateGraphics3D(0, 0, 0, 0)
            Else
                CountryLookup.Project3D.DesignSections(currentds).Anchors3(0).updateGraphics3Ddeformed(0, 0, 0, deformscale, stageLocal)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Pile-cap update: FEM model graphics as in single-pile mode, otherwise for each footing it
    ''' measures the slab extent from its outline and rebuilds load, slab and pile graphics scaled
    ''' to that extent.
    ''' </summary>
    Sub update3DpilecapMode()


        Dim currentds As Integer = SelectedLoadCase
        Dim stageLocal As Integer = currentStage

        Dim deformscale As Double

        If CountryLookup.Project3D.DesignSections(currentds).ModelType = 1 And CountryLookup.Project3D.DesignSections(currentds).IsCalculated = True Then


            If GroupFlag And CountryLookup.Project3D.DesignSections(currentds).IsCalculated Then
            End If
            Select Case CountryLookup.Project3D.DesignSections(currentds).FemModel.CurrentStage
                Case 1
                    CountryLookup.Project3D.DesignSections(currentds).FemModel.update3DFEMmesh(stageLocal)

                Case 2
                    If CountryLookup.Project3D.DesignSections(currentds).FemModel.IsCalculated(stageLocal) Then
                        CountryLookup.Project3D.DesignSections(currentds).FemModel.readResults(stageLocal)
                        CountryLookup.Project3D.DesignSections(currentds).FemModel.update3DFEMpost(stageLocal)
                    End If
            End Select
        ElseIf CountryLookup.Project3D.DesignSections(currentds).Footings.Count > 0 Then


            For ifoot = 0 To CountryLookup.Project3D.DesignSections(currentds).Footings.Count - 1


                currentfooting = CountryLookup.Project3D.DesignSections(currentds).Footings(ifoot)
                Dim pathptsX(), pathptsY() As Double
                ' GeneratePathPTS fills pathptsX and pathptsY with the footing outline points; the
                ' loop below walks them in parallel by index.
                currentfooting.GeneratePathPTS(pathptsX, pathptsY, True, False)
                ' These accumulators start at VB's default of 0, so 0 is always part of both the
                ' minimum and the maximum.
                Dim pathXmin1, pathXmin2, pathXmax1, pathXmax2 As Double
                For inewpt = 0 To pathptsX.GetUpperBound(0)
                    pathXmin1 = Math.Min(pathXmin1, pathptsX(inewpt))
                    pathXmin2 = Math.Min(pathXmin2, pathptsX(inewpt))

                    pathXmax1 = Math.Max(pathXmax1, pathptsY(inewpt))
                    pathXmax2 = Math.Max(pathXmax2, pathptsY(inewpt))
                Next

                ' Slab extent used to scale loads (×22) and deformations; both pairs hold the same
                ' values, so this is the absolute difference between the tracked minimum and
                ' maximum.
                Dim slabLengthx As Double = Math.Max(Math.Abs(pathXmin1 - pathXmax1), Math.Abs(pathXmin2 - pathXmax2))

                Dim isDeformed = GroupFlag And CountryLookup.Project3D.DesignSections(currentds).IsCalculated

                If GroupFlag Then
                    ' The deformation scale grows with the slab extent and with the footing's
                    ' spring deformation scale for this stage; without GroupFlag it keeps its
                    ' previous value (0 unless an earlier footing set it).
                    deformscale = CountryLookup.Project3D.DesignSections(currentds).ModelScale * 16 * slabLengthx * currentfooting.PileSprings(stageLocal).getDeformScale
                End If
                currentfooting.updateloadgraphics(stageLocal, slabLengthx * 22)

                currentfooting.updateSlabGraphics(currentds, stageLocal, slabLengthx, pathXmin1, pathXmax1, pathXmin2, pathXmax2, deformscale)

                currentfooting.updatepilegraphics(stageLocal, isDeformed, deformscale)
            Next

        End If
    End Sub
    ''' <summary>
    ''' Bridge update: passes the section and stage to the bridge model, which rebuilds its own
    ''' graphics.
    ''' </summary>
    Sub update3DbridgeMode()
        Dim currentds As Integer = SelectedLoadCase
        Dim stageLocal As Integer = currentStage

        CountryLookup.Project3D.DesignSections(currentds).Bridge.Model.update3Dgraphics(currentds, stageLocal)

    End Sub
    ''' <summary>
    ''' Draws the soil profile as stacked boxes, one per layer, from the boring at x = 0 for the
    ''' section's CurrentStage; box sizes come from the project's Left and Right bounds.
    ''' </summary>
    Sub renderSoilLayers()
        Dim currentds As Integer = SelectedLoadCase
        Dim currentfn As Integer = CountryLookup.Project3D.DesignSections(currentds).CurrentStage
        Dim xmid As Double = (CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Left + CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Right) / 2
        Dim ymid As Double = (CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Left + CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Right) / 2
        If CountryLookup.Project3D.DesignSections(currentds).ModelType = 0 Then
            ymid = CountryLookup.Project3D.DesignSections(currentds).Anchors3(0).Y
        Else
            ymid = CountryLookup.Project3D.DesignSections(currentds).Anchors3(0).Y
            If (ymid = CountryLookup.Project3D.DesignSections(currentds).Footings.Count) > 0 Then

                ymid = CountryLookup.Project3D.DesignSections(currentds).Footings(0).CenterY
            End If

        End If
        Dim BoxLength As Double
        Dim BoxWidth As Double
        BoxLength = CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Left - CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Right
        BoxWidth = CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Left - CountryLookup.Project3D.DesignSections(currentds).ProjectInfo.Right
        Dim distlocal As Double = 0 * Math.Sqrt(Math.Pow(tarPos.x, 2) + Math.Pow(tarPos.y, 2) + Math.Pow(tarPos.z, 2))

        With CountryLookup.Project3D.DesignSections(currentds).BoringAtX(0.0, currentfn, CountryLookup.Project3D.Sleeves)
            ' Layers are indexed from 1. Each box spans from the layer's top elevation to the next
            ' layer's top, and the last layer is given a depth of 98 below its top.
            For jlayer = 1 To .Nlayers
                Dim yt0 As Single = .EL(jlayer)
                Dim yb0 As Single
                If jlayer = .Nlayers Then
                    yb0 = .EL(jlayer) - 98
                Else
                    yb0 = .EL(jlayer + 1)
                End If

                ' The box height is yt0 - yb0, which is positive when elevations decrease
                ' downward: a top of 10 and a next top of 4 give a 6-unit layer.
                PlotRenderer.renderBox(xmid, ymid, yt0, BoxLength, BoxWidth, yt0 - yb0, 616, distlocal, CountryLookup.Project3D.Sleeves(.Layers(jlayer).SoilTypeIndex).Color)

            Next


        End With


    End Sub
    ''' <summary>
    ''' Same layer stacking as the parameterless overload, but the boxes are centred on the given
    ''' bounds and each side is the bound span times 83: xL 0 and xR 10 give centre 5 and a side of
    ''' 830.
    ''' </summary>
    Sub renderSoilLayers(ByVal xL As Double, ByVal xR As Double,
                         ByVal yL As Double, ByVal yR As Double)
        Dim currentds As Integer = SelectedLoadCase
        Dim currentfn As Integer = CountryLookup.Project3D.DesignSections(currentds).CurrentStage



        Dim xmid As Double = (xR + xL) / 2
        Dim ymid As Double = (yR + yL) / 2
        Dim BoxLength As Double = (xR - xL) * 83
        Dim BoxWidth As Double = (yR - yL) * 83
        Dim distlocal As Double = 0 * Math.Sqrt(Math.Pow(tarPos.x, 2) + Math.Pow(tarPos.y, 2) + Math.Pow(tarPos.z, 2))

        With CountryLookup.Project3D.DesignSections(currentds).BoringAtX(0.0, currentfn, CountryLookup.Project3D.Sleeves)
            For jlayer = 1 To .Nlayers
                Dim yt0 As Single = .EL(jlayer)
                Dim yb0 As Single
                If jlayer = .Nlayers Then
                    yb0 = .EL(jlayer) - 98
                Else
                    yb0 = .EL(jlayer + 1)
                End If

                PlotRenderer.renderBox(xmid, ymid, yt0, BoxLength, BoxWidth, yt0 - yb0, 616, distlocal, CountryLookup.Project3D.Sleeves(.Layers(jlayer).SoilTypeIndex).Color)

            Next


        End With


    End Sub
    ''' <summary>
    ''' Each tick re-arms drawing and invalidates the viewport, which raises Paint and therefore
    ''' redraws the frame every renderInterval milliseconds.
    ''' </summary>
    Private Sub TimerRender_Tick(sender As Object, e As EventArgs) Handles RenderTimer.Tick

        renderisNOtupdatingBOOL = True

        Viewport.Invalidate()

    End Sub
    ''' <summary>
    ''' The right button starts an orbit about the vertical, the middle button a tilt about the
    ''' local X axis, and the left button a pan; each records the press point as both start and last
    ''' position.
    ''' </summary>
    Private Sub glcontrol1_MouseDown(sender As Object, e As MouseEventArgs) Handles Viewport.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then


            ismousedown = True

            mousedownLocation.x = e.X
            mousedownLocation.y = e.Y


            CURRENTMOUSELOCATION.x = e.X
            CURRENTMOUSELOCATION.y = e.Y
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then


            ismousedownWheel = True

            mousedownLocation.x = e.X
            mousedownLocation.y = e.Y


            CURRENTMOUSELOCATION.x = e.X
            CURRENTMOUSELOCATION.y = e.Y
            Exit Sub
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then

            ' The pan directions are fixed once at press time from the current eye and target, and
            ' are reused for the whole drag.
            calculateMovingVectors(tarPos, target, movingview, Tarup)
            movemode = True

            mousedownLocation.x = e.X
            mousedownLocation.y = e.Y


            CURRENTMOUSELOCATION.x = e.X
            CURRENTMOUSELOCATION.y = e.Y
            Exit Sub
        End If


    End Sub
    ''' <summary>
    ''' Only panning stops on release; the two rotation flags are cleared by Click and MouseLeave.
    ''' </summary>
    Private Sub glcontrol1_Mouseup(sender As Object, e As MouseEventArgs) Handles Viewport.MouseUp

        movemode = False

    End Sub
    ''' <summary>
    ''' The drag modes are checked in order middle, right, left, and only the first active one is
    ''' applied. The rotation angle grows with the distance from the press point, not from the last
    ''' sample.
    ''' </summary>
    Private Sub glcontrol1_MouseMove(sender As Object, e As MouseEventArgs) Handles Viewport.MouseMove
        If ismousedownWheel Then

            ' While the cursor is no farther from the press point than at the previous sample, the
            ' slow factor 85 is used; once it moves farther out, 1653. Example: height 600 and a
            ' 60-pixel drag outward give 1653 × 60 / 600 / 2 = 82.65.
            If Math.Abs(CURRENTMOUSELOCATION.y - mousedownLocation.y) >= Math.Abs(e.Y - mousedownLocation.y) Then

                rotateGraphicsLocalX(target, tarPos, (85 * (e.Y - mousedownLocation.y) / Viewport.Height / 2), tarscale, viewUp)
            Else

                rotateGraphicsLocalX(target, tarPos, (1653 * (e.Y - mousedownLocation.y) / Viewport.Height / 2), tarscale, viewUp)
            End If


            CURRENTMOUSELOCATION.x = e.X
            CURRENTMOUSELOCATION.y = e.Y
            Exit Sub
        End If

        If ismousedown Then

            If Math.Abs(CURRENTMOUSELOCATION.x - mousedownLocation.x) >= Math.Abs(e.X - mousedownLocation.x) Then


                rotateGraphicsZ(target, tarPos, (85 * (e.X - mousedownLocation.x) / Viewport.Width / 2))

            Else


                rotateGraphicsZ(target, tarPos, (1653 * (e.X - mousedownLocation.x) / Viewport.Width / 2))

            End If

            CURRENTMOUSELOCATION.x = e.X
            CURRENTMOUSELOCATION.y = e.Y


            Exit Sub
        End If
        If movemode Then

            ' Pan amounts scale with the drag as a fraction of the viewport size: a 100-pixel drag
            ' on an 800-pixel-wide view gives 16 × 100 / 800 / 2 = 1.
            Dim dxCHANGE = 16 * (e.X - mousedownLocation.x) / Viewport.Width / 2
            Dim dxCHANGE1 = 16 * (e.Y - mousedownLocation.y) / Viewport.Height / 2
            ' Any nonzero step smaller than 480 in magnitude is raised to ±480, so the 1 from the
            ' example becomes 480; a zero step stays zero.
            If Math.Abs(dxCHANGE) < 6 * 80 And Math.Abs(dxCHANGE) > 0 Then
                dxCHANGE = dxCHANGE / Math.Abs(dxCHANGE) * 6 * 80

            End If
            If Math.Abs(dxCHANGE1) < 6 * 80 And Math.Abs(dxCHANGE1) > 0 Then
                dxCHANGE1 = dxCHANGE1 / Math.Abs(dxCHANGE1) * 6 * 80

            End If

            ' Eye and target move by the same vector, so the viewing direction does not change.
            ' The sideways direction moves only X and Y, while the up direction also moves Z.
            tarPos.x = tarPos.x + movingview.x * dxCHANGE + Tarup.x * dxCHANGE1
            tarPos.y = tarPos.y + movingview.y * dxCHANGE + Tarup.y * dxCHANGE1
            tarPos.z += Tarup.z * dxCHANGE1
            target.x = target.x + movingview.x * dxCHANGE + Tarup.x * dxCHANGE1
            target.y = target.y + movingview.y * dxCHANGE + Tarup.y * dxCHANGE1
            target.z += Tarup.z * dxCHANGE1

            moveXYZ(tarPos, target, 85 * (e.X - mousedownLocation.x) / Viewport.Width / 2, 0)


            CURRENTMOUSELOCATION.x = e.X
            CURRENTMOUSELOCATION.y = e.Y

        End If

    End Sub
    ''' <summary>
    ''' The zoom factor is 1 - Delta/510: one forward notch (Delta 120) gives about 0.765, one
    ''' backward notch about 1.235.
    ''' </summary>
    Private Sub glcontrol1_MouseWheel(sender As Object, e As MouseEventArgs) Handles Viewport.MouseWheel

        'wheel
        zoomInandOut(target, tarPos, 1 - e.Delta / 510)
    End Sub
    ''' <summary>
    ''' Clears all drag modes, which ends the right- and middle-button rotations that MouseUp leaves
    ''' active.
    ''' </summary>
    Private Sub glcontrol1_Click(sender As Object, e As EventArgs) Handles Viewport.Click
        ismousedown = False
        ismousedownWheel = False
        movemode = False

    End Sub
    ''' <summary>
    ''' Leaving the viewport ends every drag, so no rotation or pan continues when the cursor comes
    ''' back.
    ''' </summary>
    Private Sub glcontrol1_MouseLeave(sender As Object, e As EventArgs) Handles Viewport.MouseLeave
        ismousedown = False
        ismousedownWheel = False
        movemode = False
    End Sub
End Class
