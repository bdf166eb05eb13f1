' Hosts an OpenGL view of the project's 3D finite element model with one tab per construction
' stage, and redraws it about 30 times a second from a timer. Each frame clears and paints a
' shaded 2D background, sets the camera from the Camera and target fields, then has the shared
' FeModel draw whichever of its three views CurrentStage selects: preprocessing, mesh or results.
' Over that it draws 2D overlays: a colour bar and extra info for results, plus a rotation toggle
' button. The model geometry is rebuilt only in updateGraphics, which runs on stage-tab changes,
' while paint calls only draw. Mouse handlers orbit, pan and zoom by changing Camera and target in
' place, and the next timer tick shows the change.
Imports OpenTK
Imports OpenTK.Graphics
Imports OpenTK.Vector3
Imports OpenTK.Graphics.OpenGL
Imports System.Runtime.InteropServices
Imports System.Drawing.Imaging
Public Class FRM_3DFEM
    Dim UpdateInterval As Single = 30
    ''' <summary>
    ''' Eye position fed to graphSetup every frame; the constructor overwrites these starting values
    ''' with an offset from the requested target.
    ''' </summary>
    Dim Camera As New point3d(76, 2226, 76, 0)
    ''' <summary>
    ''' Look-at point; orbiting, panning and zooming all move it together with Camera.
    ''' </summary>
    Dim target As New point3d(0, 0, 0, 0)
    ''' <summary>
    ''' Both panning vectors are computed once per middle-button press by calculateMovingVectors and
    ''' reused for the whole drag.
    ''' </summary>
    Dim MovingVectorNormal As New point3d(0, 0, 0, 0)
    Dim MovingVectorUpperNormal As New point3d(0, 0, 0, 0)
    Dim Handle3d As Boolean = True
    Dim Handle2dZ As Boolean = False
    Dim Handle2dLocalX As Boolean = False
    ''' <summary>
    ''' Set only on mouse-down, so every drag offset in MouseMove is measured from the press point
    ''' rather than from the previous move event.
    ''' </summary>
    Dim MousepointBefore As New point2d(0, 0)
    Dim MousepointAfter As New point2d(0, 0)
    Dim MoveBuilding As Boolean
    Public DeformationScale As Double = 300
    Dim myselectedtab As Integer
    Dim MyNextTab As Integer = 45
    Dim Plot3Liner As Boolean = True
    ''' <summary>
    ''' Passed to graphSetup in the slot the shared renderer calls its up vector, starting as +Z,
    ''' and also handed to rotateGraphicsLocalX so that call can adjust it.
    ''' </summary>
    Dim cornerDistance As point3d = New point3d(0, 0, 1, 0)
    Dim angleorbital As Double = 1.0#
    ''' <summary>
    ''' True means left and right drags rotate the view; False means a right click opens the context
    ''' menu instead. Toggled by clicking the top-left corner.
    ''' </summary>
    Dim rotatebttn As Boolean = True

    ''' <summary>
    ''' Per tots els Graficotsystems - CODI RECICLAT.
    ''' </summary>
    ''' <remarks></remarks>
    Dim Colorbar As colorbarGraphics3D
    Public Arial14 As New font3D(0)

    ''' <summary>
    ''' Stays False until the stage tabs exist, so the tab-change handler ignores the selection
    ''' events raised while they are being added.
    ''' </summary>
    Dim updatefloor As Boolean = False
    Public Shared graphics3Dpath As String
    ''' <summary>
    ''' Shared flag other code can raise to ask this form to resync its tabs with the stage count;
    ''' it is checked on every frame and on every Invalidated event.
    ''' </summary>
    Public Shared UpdateStageTabs As Boolean = False

    Public Sub New(ByVal tarx As Double, ByVal tary As Double, tarz As Double)

        ' This call is required by the designer.
        InitializeComponent()
        ControlPanel.Visible = False
        ' 1000 / 30 gives 33.33 ms, stored in the Integer Interval as 33, which is roughly 30
        ' redraws per second.
        RenderTimer.Interval = 1000 / UpdateInterval

        RenderTimer.Start()
        ' The GL context must be current before the font and the textures below are uploaded,
        ' since they load into whichever context is active.
        GraphicsView.MakeCurrent()
        Arial14.load14Font()

        If AppState.IsPadEnabled Then
            ' The texture folder comes from the project folder in pad mode and otherwise from the
            ' per-model folder under the user documents folder.
            graphics3Dpath = UnitConversions.ProjectFolder & "\graphics3D"
        Else
            graphics3Dpath = FileUtilities.GetDeepEXDocumentsFolder() & "\DeepExUserModels\" & UnitConversions.FileNameZ & "\graphics3D"
        End If

        ' Texture slots 2, 3 and 4 are the fixed ids that renderRotationButton later binds
        ' directly.
        GraphicsHelpers2.loadtexture(2, graphics3Dpath & "\rotation1.png")
        CountryLookup.Project3D.ModelProperties.UseFEM3D = True
        GraphicsHelpers2.loadtexture(3, graphics3Dpath & "\rotation2.png")

        GraphicsHelpers2.loadtexture(4, graphics3Dpath & "\rotation2_hover.png")

        ' One tab per stage, labelled from "Stage 1" up to MaxNumberOfStages().
        For i As Integer = 1 To CountryLookup.Project3D.MaxNumberOfStages()
            StageTabs.TabPages.Add("Stage " & i)
        Next
        ' Set before SelectedIndex is assigned below, so that assignment may already run the tab
        ' handler; updateGraphics checks for a Nothing FeModel, so this is harmless before the
        ' model exists.
        updatefloor = True
        ' Clamps a stored stage that is past the current stage count; a value of -1 is handled
        ' next by falling back to the first tab.
        CountryLookup.Project3D.ActiveStage = Math.Min(CountryLookup.Project3D.ActiveStage, CountryLookup.Project3D.MaxNumberOfStages())
        If CountryLookup.Project3D.ActiveStage = -1 Then
            StageTabs.SelectedIndex = 0
            CountryLookup.Project3D.ActiveStage = 0
        Else

            StageTabs.SelectedIndex = CountryLookup.Project3D.ActiveStage
        End If

        UpdateStageTabs = False

        ' Places the eye 195 units from the target along +X, -Y and +Z, a diagonal view down onto
        ' the point passed in.
        Camera.x = tarx + 195
        Camera.y = tary - 195
        Camera.z = tarz + 195

        target.x = tarx
        target.y = tary
        target.z = tarz


        ' StageProperties is kept at MaxNumberOfStages() + 1 entries, indices 0 to Max. A fresh
        ' model gets all of them added here.
        If IsNothing(CountryLookup.Project3D.FeModel) Then
            For i As Integer = 0 To CountryLookup.Project3D.MaxNumberOfStages()
                CountryLookup.Project3D.StageProperties.Add(New FEM3D_Stage_properties)
            Next

        ElseIf CountryLookup.Project3D.MaxNumberOfStages() > CountryLookup.Project3D.StageProperties.Count - 1 Then
            ' Grows an existing list, e.g. Max = 3 and Count = 2 adds indices 2 and 3, giving
            ' Count 4.
            For i As Integer = CountryLookup.Project3D.StageProperties.Count To CountryLookup.Project3D.MaxNumberOfStages()
                CountryLookup.Project3D.StageProperties.Add(New FEM3D_Stage_properties)
            Next
        ElseIf CountryLookup.Project3D.MaxNumberOfStages() < CountryLookup.Project3D.StageProperties.Count - 1 Then
            ' Shrinks from the end, e.g. Max = 3 and Count = 6 removes 6 - 1 - 3 = 2 entries,
            ' giving Count 4.
            For ix As Integer = 1 To CountryLookup.Project3D.StageProperties.Count - 1 - CountryLookup.Project3D.MaxNumberOfStages()
                CountryLookup.Project3D.StageProperties.RemoveAt(CountryLookup.Project3D.StageProperties.Count - 1)
            Next
        End If

        If IsNothing(CountryLookup.Project3D.FeModel) Then

            ' Boundaries are fitted to the world perimeter before the importer is built, so the
            ' new FeModel sees the adjusted limits.
            CountryLookup.Project3D.ModelProperties.AdjustBoundariesFromWorldPerimeter(CountryLookup.Project3D)
            CountryLookup.Project3D.FeModel = New FeModelImporter(CountryLookup.Project3D, False, False)
        Else
            ' updateGraphics takes its index ByRef and may replace a negative value, so the
            ' possibly changed value is written back to the tabs.
            Dim SelIndex As Integer = StageTabs.SelectedIndex
            updateGraphics(SelIndex)

            StageTabs.SelectedIndex = SelIndex
        End If

    End Sub

    Private Sub glcontrol1_Paint(ByVal a As Object, ByVal b As PaintEventArgs) Handles GraphicsView.Paint
        ' Each paint, whether from the timer or from Windows, runs a full frame draw.
        render3Dgraphics()
    End Sub
    Private Sub TimerRender_Tick(ByVal a As Object, ByVal b As EventArgs) Handles RenderTimer.Tick
        Handle3d = True
        ' Invalidate only queues a repaint, so the actual draw happens in the Paint handler.
        GraphicsView.Invalidate()

    End Sub
    Public Sub render3Dgraphics()
        GraphicsView.MakeCurrent()

        GL.ClearColor(Color.White)
        ' The background runs first and ends by clearing the depth buffer, so the 3D scene always
        ' draws in front of it.
        drawbackground()


        renderPreprocessing(GraphicsView)

        ' SwapInterval is set on every frame before the swap, so this vsync mode is reapplied to
        ' whatever context is current.
        GraphicsContext.CurrentContext.SwapInterval = -1
        GraphicsView.SwapBuffers()
    End Sub

    Public Sub renderPreprocessing(ByRef g As GLControl)

        Dim MySelectedIndex As Integer = StageTabs.SelectedIndex

        ' Resyncs the tabs first and clamps the index, so the FeModel is never asked to draw a
        ' stage whose tab has just been removed.
        If UpdateStageTabs Then
            updateMyStageTabs()
            MySelectedIndex = Math.Min(MySelectedIndex, CountryLookup.Project3D.MaxNumberOfStages())

        End If
        GL.LineWidth(0)
        GL.PolygonOffset(0, 0)
        ' The projection and view set here are replaced by the pixel-space orthographic setup in
        ' render2Dcomponents, so the 3D draw must come first.
        GraphicsHelpers2.graphSetup(g, Camera, target, cornerDistance, False, False)


        GL.Enable(EnableCap.Texture2D)
        GL.EnableClientState(ArrayCap.VertexArray)
        GL.EnableClientState(ArrayCap.TextureCoordArray)
        ' Draw only: geometry is refreshed in updateGraphics. Only the results view (2) turns on
        ' the colour-bar overlay, and a CurrentStage outside 0 to 2 draws no model.
        Select Case CountryLookup.Project3D.FeModel.CurrentStage
            Case 0
                CountryLookup.Project3D.FeModel.render3DFEMpreprocessing(MySelectedIndex)
                render2Dcomponents(False)
            Case 1
                CountryLookup.Project3D.FeModel.render3DFEMmesh(MySelectedIndex)
                render2Dcomponents(False)
            Case 2
                CountryLookup.Project3D.FeModel.render3DFEMpost(MySelectedIndex)
                render2Dcomponents(True)
        End Select

        GL.Disable(EnableCap.Texture2D)
        GL.DisableClientState(ArrayCap.VertexArray)
        GL.DisableClientState(ArrayCap.TextureCoordArray)


    End Sub

    ''' <summary>
    ''' Self-contained variant taking the control, stage index, colour bar, camera and font as
    ''' parameters. Unlike renderPreprocessing it rebuilds geometry on every call, then draws it.
    ''' </summary>
    Public Shared Sub RenderFEM3D(ByRef g As GLControl, ByRef MyN As Integer, ByRef colorBar As colorbarGraphics3d, ByRef Camera As point3d, ByRef target As point3d, ByRef upvector As point3d, ByRef Arial14 As font3D)

        GL.LineWidth(0)
        GL.PolygonOffset(0, 0)

        GraphicsHelpers2.graphSetup(g, Camera, target, upvector, False, False)

        GL.Enable(EnableCap.Texture2D)
        GL.EnableClientState(ArrayCap.VertexArray)
        GL.EnableClientState(ArrayCap.TextureCoordArray)
        Select Case CountryLookup.Project3D.FeModel.CurrentStage
            Case 0
                CountryLookup.Project3D.FeModel.update3DFEMpreprocessing(MyN)
                CountryLookup.Project3D.FeModel.render3DFEMpreprocessing(MyN)

            Case 1
                CountryLookup.Project3D.FeModel.update3DFEMmesh(MyN)
                CountryLookup.Project3D.FeModel.render3DFEMmesh(MyN)
            Case 2
                ' Results are read and drawn only for a calculated stage. Otherwise it falls back
                ' to the mesh view with no colour bar and no message.
                If CountryLookup.Project3D.FeModel.IsCalculated(MyN) Then
                    CountryLookup.Project3D.FeModel.update3DFEMmesh(MyN)
                    CountryLookup.Project3D.FeModel.readResults(MyN)
                    CountryLookup.Project3D.FeModel.render3DFEMpost(MyN)
                    render2Dcomponents(g, MyN, colorBar, Arial14)
                Else
                    CountryLookup.Project3D.FeModel.update3DFEMmesh(MyN)
                    CountryLookup.Project3D.FeModel.render3DFEMmesh(MyN)

                End If

        End Select

        GL.Disable(EnableCap.Texture2D)
        GL.DisableClientState(ArrayCap.VertexArray)
        GL.DisableClientState(ArrayCap.TextureCoordArray)

    End Sub



    Public Sub drawbackground()


        ' Both buffers are cleared before the background, then depth is cleared again at the end
        ' so the gradient never hides later geometry.
        GL.Clear(ClearBufferMask.ColorBufferBit)
        GL.Clear(ClearBufferMask.DepthBufferBit)

        GL.Disable(EnableCap.Lighting)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()

        ' Maps one unit to one pixel with y = 0 at the bottom edge, so the first quad covers the
        ' lowest 8% of the view, e.g. 40 px of a 500 px tall view.
        GL.Ortho(0.0#, GraphicsView.Width, 0.0#, GraphicsView.Height, -1.0#, 1.0#)
        Dim ratio As Double = 0.08

        ' Draw top
        GL.Begin(BeginMode.Quads)
        GL.Color3(428.0#, 428.0#, 428.0#) : GL.Vertex2(0, 0)
        GL.Vertex2(GraphicsView.Width, 0)
        GL.Color3(428.0#, 428.0#, 428.0#) : GL.Vertex2(GraphicsView.Width, GraphicsView.Height * ratio)
        GL.Vertex2(0.0#, GraphicsView.Height * ratio)
        GL.End()

        ' Draw bottom
        GL.Begin(BeginMode.Quads)
        GL.Color3(428.0#, 428.0#, 428.0#) : GL.Vertex2(0.0#, GraphicsView.Height * ratio)
        GL.Vertex2(GraphicsView.Width, GraphicsView.Height * ratio)
        ' The colour changes only at the upper vertices, so OpenGL blends the second quad from one
        ' colour at the 8% line to another at the top edge.
        GL.Color3(1650.0#, 1651.0#, 1652.0#) : GL.Vertex2(GraphicsView.Width, GraphicsView.Height)
        GL.Vertex2(0, GraphicsView.Height)

        GL.End()
        GL.Clear(ClearBufferMask.DepthBufferBit)
    End Sub

    ''' <summary>
    ''' Per tots els Grafic, InterGrafic, i referencies a splitters que tenen graficots separats.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub render2Dcomponents(ByRef renderPost As Boolean)

        GL.Disable(EnableCap.Lighting)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.Ortho(0.0#, GraphicsView.Width, 0.0#, GraphicsView.Height, -1.0#, 1.0#)

        ' BarTitle and the other locals are filled ByRef by getColorBarVars, and renderBar decides
        ' whether a colour bar is drawn in this frame.
        Dim BarTitle As String = ""
        Dim colorfrom As Double, colorto As Double, reverbar As Boolean, renderBar As Boolean
        If renderPost Then

            CountryLookup.Project3D.FeModel.getColorBarVars(StageTabs.SelectedIndex, BarTitle, colorfrom, colorto, reverbar, renderBar)
            If renderBar Then

                ' A new colour bar is built every frame from the current range, anchored at 69% of
                ' the view width, so range changes show up on the next tick.
                Colorbar = New colorbarGraphics3D(Arial14, BarTitle, colorfrom, colorto, 0.69 * GraphicsView.Width,
           0.69 * GraphicsView.Width, 364, 373)
                Colorbar.reversebarvalues = reverbar
                Colorbar.renderColorbar()
            End If
        End If

        ' Blending is on only for the text and the textured rotation button, so their transparent
        ' pixels let the scene show through.
        GL.Enable(EnableCap.Blend)
        If renderPost Then
            If renderBar Then

                ' Reached only when the bar was rebuilt in this same frame, so rendertext always
                ' uses the current object.
                Colorbar.rendertext()
            End If

            CountryLookup.Project3D.FeModel.RenderAdditionalInfoTopLeft(0, 0.69 * GraphicsView.Width, 0.248 * GraphicsView.Height)
        End If


        renderRotationButton(42, GraphicsView.Height - 45, 364)
        GL.Disable(EnableCap.Blend)
    End Sub
    ''' <summary>
    ''' Shared overlay for RenderFEM3D. It always asks for colour-bar values and draws no rotation
    ''' button or extra info. The colour bar is passed ByRef, so the caller receives the newly built
    ''' object.
    ''' </summary>
    Public Shared Sub render2Dcomponents(ByRef g As GLControl, ByRef MyN As Integer, ByRef colorbar As colorbarGraphics3D, ByRef Arial14 As font3D)

        GL.Disable(EnableCap.Lighting)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.Ortho(0.0#, g.Width, 0.0#, g.Height, -1.0#, 1.0#)

        Dim BarTitle As String = ""
        Dim colorfrom As Double, colorto As Double, reverbar As Boolean, renderBar As Boolean

        CountryLookup.Project3D.FeModel.getColorBarVars(MyN, BarTitle, colorfrom, colorto, reverbar, renderBar)

        If renderBar Then

            colorbar = New colorbarGraphics3D(Arial14, BarTitle, colorfrom, colorto, 0.69 * g.Width,
       0.69 * g.Width, 364, 373)
            colorbar.reversebarvalues = reverbar
            colorbar.renderColorbar()
        End If

        GL.Enable(EnableCap.Blend)
        If renderBar Then

            colorbar.rendertext()
        End If

        GL.Disable(EnableCap.Blend)
    End Sub

    Public Sub renderRotationButton(ByRef xo As Integer, ByRef yo As Integer, ByRef width As Integer)

        ' Slot 4 holds the hover image and slot 3 the plain one. White is set only in the first
        ' branch; the other keeps whatever colour is current.
        If rotatebttn Then
            GL.Color4(Color.White.R / 255.0#, Color.White.G / 255.0#, Color.White.B / 255.0#, 1.0#)
            GL.BindTexture(TextureTarget.Texture2D, 4)
        Else
            GL.BindTexture(TextureTarget.Texture2D, 3)
        End If
        GL.Begin(BeginMode.Quads)
        ' Maps the whole texture onto a square of side width, with its lower-left corner at (xo,
        ' yo) in pixel units.
        GL.TexCoord2(0, 0)
        GL.Vertex3(xo, yo, 0)

        GL.TexCoord2(1, 0)
        GL.Vertex3(xo + width, yo, 0)

        GL.TexCoord2(1, 1)
        GL.Vertex3(xo + width, yo + width, 1)

        GL.TexCoord2(0, 1)
        GL.Vertex3(xo, yo + width, 1)

        GL.End()


    End Sub

    Public Sub updateGraphics(ByRef MyN As Integer)
        ' A negative index means "use the selected tab", and because MyN is ByRef the caller sees
        ' the replaced value.
        If MyN < 0 Then
            MyN = StageTabs.SelectedIndex
        End If

        ' Rebuilds the geometry for the current view mode. The render methods only draw what this
        ' last built.
        If Not IsNothing(CountryLookup.Project3D.FeModel) Then
            If CountryLookup.Project3D.FeModel.CurrentStage = 0 Then
                CountryLookup.Project3D.FeModel.update3DFEMpreprocessing(MyN)

            ElseIf CountryLookup.Project3D.FeModel.CurrentStage = 1 Then

                CountryLookup.Project3D.FeModel.update3DFEMmesh(MyN)

            ElseIf CountryLookup.Project3D.FeModel.CurrentStage = 2 Then

                ' Analisi Estatic 3D.
                If CountryLookup.Project3D.FeModel.IsCalculated(MyN) Then
                    ' Results are read before update3DFEMpost, which builds the results view from
                    ' them.
                    CountryLookup.Project3D.FeModel.readResults(MyN)
                    CountryLookup.Project3D.FeModel.update3DFEMpost(MyN)
                Else
                    ' An uncalculated stage shows its mesh and tells the user, instead of leaving
                    ' the results view empty.
                    CountryLookup.Project3D.FeModel.update3DFEMmesh(MyN)
                    MsgBox("Stage " & StageTabs.SelectedIndex & " has not been calculated yet.")
                End If

            End If
        End If
    End Sub
    Private Sub glcontrol1_MouseDown(ByVal a As Object, ByVal b As MouseEventArgs) Handles GraphicsView.MouseDown
        ' A click inside the 45 by 45 pixel top-left corner (window coordinates, y downward) flips
        ' the rotation mode and starts no drag.
        If b.X < 45 And b.Y < 45 Then
            ' Assigns the result of comparing rotatebttn with 0: True becomes False and False
            ' becomes True.
            rotatebttn = rotatebttn = 0
            Return
        End If

        If rotatebttn Then
            If b.Button = MouseButtons.Left Then
                Handle2dZ = True
                MousepointBefore.x = b.X
                MousepointBefore.y = b.Y
                MousepointAfter.x = b.X
                MousepointAfter.y = b.Y
            End If


            If b.Button = MouseButtons.Right Then
                Handle2dLocalX = True
                MousepointBefore.x = b.X
                MousepointBefore.y = b.Y
                MousepointAfter.x = b.X
                MousepointAfter.y = b.Y
            End If
        Else
            Select Case b.Button
                Case MouseButtons.Right
                    RightClickMenu.Show(GraphicsView.PointToScreen(New Point(b.X, b.Y)))

            End Select
        End If

        ' The middle button pans in either mode. The pan vectors are taken from the current eye
        ' and target so the drag follows the view direction at press time.
        If b.Button = MouseButtons.Middle Then
            GraphicsHelpers2.calculateMovingVectors(Camera, target, MovingVectorNormal, MovingVectorUpperNormal)
            MoveBuilding = True
            MousepointBefore.x = b.X
            MousepointBefore.y = b.Y
            MousepointAfter.x = b.X
            MousepointAfter.y = b.Y
        End If

    End Sub

    Private Sub glcontrol1_Mouseup(ByVal a As Object, ByVal b As MouseEventArgs) Handles GraphicsView.MouseUp

        ' Only panning stops here. The rotation flags are cleared by Click and MouseLeave.
        MoveBuilding = False
    End Sub
    Private Sub glcontrol1_MouseMove(ByVal a As Object, ByVal b As MouseEventArgs) Handles GraphicsView.MouseMove

        If Handle2dLocalX = True Then
            ' If the pointer is no farther from the press point than on the last event, the slow
            ' factor 300 is used, otherwise 1653. For a 600 px view and a 22 px drag, 300 * 22 /
            ' 600 / 11 = 1.0 and 1653 * 22 / 600 / 11 = 5.51.
            If Math.Abs(MousepointAfter.y - MousepointBefore.y) >= Math.Abs(b.Y - MousepointBefore.y) Then
                GraphicsHelpers2.rotateGraphicsLocalX(target, Camera, 300.0# * (b.Y - MousepointBefore.y) / GraphicsView.Height / 11.0#, angleorbital, cornerDistance)
                MousepointAfter.y = b.Y
                MousepointAfter.x = b.X
            Else
                GraphicsHelpers2.rotateGraphicsLocalX(target, Camera, 1653.0# * (b.Y - MousepointBefore.y) / GraphicsView.Height / 11.0#, angleorbital, cornerDistance)
                MousepointAfter.y = b.Y
                MousepointAfter.x = b.X
            End If

        ElseIf Handle2dZ = True Then
            ' Same rule as above but horizontal, scaled by view width, and it rotates about the
            ' vertical axis.
            If Math.Abs(MousepointAfter.x - MousepointBefore.x) >= Math.Abs(b.X - MousepointBefore.x) Then
                GraphicsHelpers2.rotateGraphicsZ(target, Camera, 300.0# * (b.X - MousepointBefore.x) / GraphicsView.Width / 11.0#)
                MousepointAfter.x = b.X
                MousepointAfter.y = b.Y
            Else
                GraphicsHelpers2.rotateGraphicsZ(target, Camera, 1653.0# * (b.X - MousepointBefore.x) / GraphicsView.Width / 11.0#)
                MousepointAfter.x = b.X
                MousepointAfter.y = b.Y
            End If

        ElseIf MoveBuilding = True Then
            ' Drag offsets are scaled by view size, then any non-zero offset under 480 in
            ' magnitude is set to ±480. For example, 55 px on an 800 px view gives 0.1, which
            ' becomes 480.
            Dim dx As Double = 16 * (b.X - MousepointBefore.x) / GraphicsView.Width / 11.0#
            Dim dy As Double = 16 * (b.Y - MousepointBefore.y) / GraphicsView.Height / 11.0#
            If Math.Abs(dx) < 480 And Math.Abs(dx) > 0 Then
                dx = dx / Math.Abs(dx) * 480
            End If
            If Math.Abs(dy) < 480 And Math.Abs(dy) > 0 Then
                dy = dy / Math.Abs(dy) * 480
            End If


            ' Eye and target move by the same amount, so the view direction stays fixed while
            ' panning. z moves only along the upper normal.
            Camera.x = Camera.x + MovingVectorNormal.x * dx + MovingVectorUpperNormal.x * dy
            Camera.y = Camera.y + MovingVectorNormal.y * dx + MovingVectorUpperNormal.y * dy
            Camera.z = Camera.z + MovingVectorUpperNormal.z * dy

            target.x = target.x + MovingVectorNormal.x * dx + MovingVectorUpperNormal.x * dy
            target.y = target.y + MovingVectorNormal.y * dx + MovingVectorUpperNormal.y * dy
            target.z = target.z + MovingVectorUpperNormal.z * dy
            GraphicsHelpers2.moveXYZ(Camera, target, 300.0# * (b.X - MousepointBefore.x) / GraphicsView.Width / 11.0#, 0.0#)

            MousepointAfter.x = b.X
            MousepointAfter.y = b.Y
        End If
    End Sub

    Private Sub glcontrol1_MouseWheel(ByVal a As Object, ByVal b As MouseEventArgs) Handles GraphicsView.MouseWheel
        ' One wheel notch of +120 gives a factor of 1 - 120/510 ≈ 0.765 and -120 gives ≈ 1.235, so
        ' the two directions are not exact inverses.
        GraphicsHelpers2.zoomInandOut(target, Camera, 1.0# - b.Delta / 510.0#)
    End Sub
    Private Sub glcontrol1_Click(ByVal a As Object, ByVal b As EventArgs) Handles GraphicsView.Click
        ' Click follows mouse-up, so rotation drags end when the button is released over the view.
        Handle2dZ = False
        Handle2dLocalX = False
        MoveBuilding = False
    End Sub
    Private Sub glcontrol1_MouseLeave(ByVal a As Object, ByVal b As EventArgs) Handles GraphicsView.MouseLeave
        ' Leaving the view ends every drag, so a release outside the control cannot leave a drag
        ' running.
        Handle2dZ = False
        Handle2dLocalX = False
        MoveBuilding = False


    End Sub

    Private Sub cbx_stage_SelectedIndexChanged(ByVal a As Object, ByVal b As EventArgs) Handles StageTabs.TabIndexChanged, StageTabs.SelectedIndexChanged
        ' Guard against selection events fired while the constructor is still adding tabs.
        If updatefloor Then

            ' The chosen stage is stored on the project so the form reopens on it.
            CountryLookup.Project3D.ActiveStage = StageTabs.SelectedIndex
            Dim SelIndex As Integer = StageTabs.SelectedIndex
            updateGraphics(SelIndex)
            StageTabs.SelectedIndex = SelIndex
        End If

    End Sub

    Private Sub FRM_3DFEM_Invalidated(ByVal a As Object, ByVal b As InvalidateEventArgs) Handles Me.Invalidated
        ' Lets a request made through the shared flag take effect even between timer ticks.
        If UpdateStageTabs Then updateMyStageTabs()
    End Sub
    Public Sub updateMyStageTabs()


        ' Cleared first so this sync runs once per request, even though both the paint path and
        ' Invalidated check the flag.
        UpdateStageTabs = False
        Dim max As Integer = CountryLookup.Project3D.MaxNumberOfStages()
        ' min is the last tab index, and the loops below bring the tab count to max + 1.
        Dim min As Integer = StageTabs.TabPages.Count - 1

        If max > min Then
            ' Adds the missing indices with labels matching their numbers, e.g. 3 tabs and max = 4
            ' add "Stage 3" and "Stage 4".
            For ix As Integer = min + 1 To max
                StageTabs.TabPages.Add("Stage " & ix)
            Next

        Else
            ' Removes from the end, e.g. 6 tabs and max = 3 remove indices 5 and 4, leaving 4
            ' tabs.
            For ix As Integer = min To max + 1 Step -1
                StageTabs.TabPages.RemoveAt(ix)
            Next
        End If

    End Sub
    Private Sub BTN_addBeam_Click(ByVal a As Object, ByVal b As EventArgs) Handles AddBeamButton.Click
        ' Opened modally with this form as its argument, so the 3D view waits until the edit
        ' dialog closes.
        Dim EditCords As New BuildingEdit(Me)
        EditCords.ShowDialog()
    End Sub
    Public Sub GenerateAnimatedGIF(Optional ByVal LastClear As Boolean = False)
        Dim saveFileDialog As New SaveFileDialog()

        ' Configuración del diálogo de guardar archivo
        saveFileDialog.Filter = "Archivos GIF|*.gif"
        saveFileDialog.Title = "Guardar archivo GIF animado"
        saveFileDialog.OverwritePrompt = True

        ' ExportImages runs only when the user confirms a file name.
        If saveFileDialog.ShowDialog(Me) = DialogResult.OK Then
            Dim outputFilePath = saveFileDialog.FileName
            ExportImages(outputFilePath, LastClear)
        End If
    End Sub
    Public Sub ExportImages(ByRef outputFile As String, Optional LastClear As Boolean = False)

    End Sub
    Public Sub SaveOpenGLControlImage(ByVal glControl As GLControl, ByVal fileName As String)
        ' Obtener el tamaño del control OpenGL
        glControl.MakeCurrent()
        Dim width As Integer = glControl.Width
        Dim height As Integer = glControl.Height

        ' Crear un objeto Bitmap para capturar la imagen
        Dim bmp As New Bitmap(width, height)

        ' Bloquear el bitmap para obtener acceso directo a sus datos
        Dim bmpData As BitmapData = bmp.LockBits(New Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
        Dim ptr As IntPtr = bmpData.Scan0

        ' Leer los datos de píxeles desde el contexto OpenGL y almacenarlos en el bitmap
        OpenTK.Graphics.OpenGL.GL.ReadPixels(0, 0, width, height, OpenTK.Graphics.OpenGL.PixelFormat.Bgr, OpenTK.Graphics.OpenGL.PixelType.UnsignedByte, ptr)

        ' Desbloquear el bitmap
        bmp.UnlockBits(bmpData)

        ' Voltear la imagen verticalmente para que esté en la orientación correcta
        bmp.RotateFlip(RotateFlipType.RotateNoneFlipY)

        ' Guardar la imagen en el archivo especificado
        bmp.Save(fileName, System.Drawing.Imaging.ImageFormat.Png)

    End Sub
    Private Sub BTN_slabResults_Click(ByVal a As Object, ByVal b As EventArgs) Handles SlabResultsItem.Click
        ' Shown non-modally on the same project object, so both windows stay usable at the same
        ' time.
        Dim newSlabResultsWindow As New StressGraphForm(CountryLookup.Project3D)
        newSlabResultsWindow.Show()
    End Sub

End Class
