' Hosts an OpenTK canvas that redraws one stage of the project's finite element model on every
' timer tick, and lets the user orbit, tilt, pan and zoom the view with the mouse. The camera
' lives in four shared point3d fields: every view helper receives the first two, and the last two
' are pan directions computed when the right button is pressed. Mouse handlers only change those
' points and the mode flags. The timer invalidates the canvas, and Paint then draws a gradient
' background followed by the model in whichever of three modes PostProcesstype names. The Run
' button meshes the model and the Analysis button solves it, each switching the mode, and stage or
' result changes rebuild the current mode's graphics.
Imports OpenTK.Graphics.OpenGL
Imports OpenTK.Graphics

Public Class FRM_femOn3D

  Dim v1(1) As Int32
    Dim views() As Int32 = New Integer(1) {}
    ''' <summary>
    ''' Render timer interval in milliseconds; CInt turns 19 into a 19 ms tick.
    ''' </summary>
    Dim p As Single = 19
    Dim firsTarget As New point3d(0, 2226, 0, 0)
    ''' <summary>
    ''' thirdTarget and fourthTarget are filled by calculateMovingVectors on a right-button press
    ''' and scale the pan offsets in MouseMove.
    ''' </summary>
    Dim secondTarget As New point3d(0, 0, 0, 0)
    Dim thirdTarget As New point3d(0, 0, 0, 0)
    Dim fourthTarget As New point3d(0, 0, 0, 0)
    Dim performZoom As Boolean = True
    Dim PerformRotation As Boolean = False
    Dim PerformHorizontalRotation As Boolean = False
    ''' <summary>
    ''' previousPoint is set only on a button press, so every drag delta is measured from the press
    ''' point, not from the last move event.
    ''' </summary>
    Dim previousPoint As New point2d(0, 0)
    Dim currentPoint As New point2d(0, 0)
    Dim performpan As Boolean


    Public DeformationScale As Double = 85
    Dim zoomstep As Integer
    Dim zoomval As Integer = 45
    Dim zoompercentage As Boolean = True
    ''' <summary>
    ''' Passed to graphSetup and rotateGraphicsLocalX together with the two camera points.
    ''' </summary>
    Dim centher As New point3d(0, 0, 1, 0)
    ''' <summary>
    ''' Passed unchanged to rotateGraphicsLocalX on middle-button drags.
    ''' </summary>
    Dim nb As Double = 9
    Dim currentFooting As FootingModule.Footing
    Dim select_range As Integer

    Dim col As colorbarGraphics3d
    Public Arial14 As New font3D(0)

    Public Const PostProcesstype_preprocess As Integer = 0
    Public Const PostProcesstype_Mesh As Integer = 1
    Public Const PostProcesstype_Results As Integer = 2
    ''' <summary>
    ''' Selects the branch in renderCube and updateGraphics; only the Run and Analysis buttons
    ''' change it.
    ''' </summary>
    Public PostProcesstype As Integer = 0

    Sub New(tarx As Double, tary As Double, tarz As Double)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


        StageCombo.Items.Clear()
        ' The loop is inclusive, so MaxNumberOfStages + 1 entries are added, numbered 0 upward; an
        ' entry's index equals its stage number.
        For i = 0 To CountryLookup.Project3D.MaxNumberOfStages()
            StageCombo.Items.Add(i)
        Next
        ' This raises SelectedIndexChanged before FeModel is replaced below, but PostProcesstype
        ' is still 0 here, so updateGraphics does nothing.
        StageCombo.SelectedIndex = 0

        ' The first camera point starts offset by +15, -15, +15 from the given coordinates, and
        ' the second sits exactly on them.
        firsTarget.x = tarx + 15
        firsTarget.y = tary - 15
        firsTarget.z = tarz + 15

        secondTarget.x = tarx
        secondTarget.y = tary
        secondTarget.z = tarz


        ' Each new form replaces the project's FeModel with a fresh importer, so all later calls
        ' in this form work on that instance.
        CountryLookup.Project3D.FeModel = New FeModelImporter(CountryLookup.Project3D, False, False)

    End Sub

    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        RenderTimer.Interval = CInt(p)
        RenderTimer.Start()
        ' The GL context must be current before the font and the texture are loaded into it.
        GraphicsCanvas.MakeCurrent()
        Arial14.load14Font()
        Dim folderpath As String = ""
        ' The glyph folder depends on the pad mode: either the project folder or a per-file folder
        ' under the documents folder.
        If AppState.IsPadEnabled = True Then
            folderpath = UnitConversions.ProjectFolder + "/GlyphicsIDB"
        Else
            folderpath = FileUtilities.GetDeepEXDocumentsFolder() + "\" + UnitConversions.FileNameZ + "\GlyphicsDB"
        End If
        GraphicsHelpers2.loadtexture(2, folderpath + "\Alphabet.jpg")
    End Sub

    Private Sub glcontrol1_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles GraphicsCanvas.Paint
        render3Dgraphics()
    End Sub


    Private Sub TimerRender_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RenderTimer.Tick
        performZoom = True
        ' Invalidate raises Paint, which draws the frame, so the scene redraws roughly every 19 ms
        ' whether or not anything changed.
        GraphicsCanvas.Invalidate()
    End Sub

    Sub render3Dgraphics()

        Dim designKey = UnitConversions.SelectedLoadCase

        GraphicsCanvas.MakeCurrent()
        GL.ClearColor(Color.White)

        ' The background is drawn first and clears depth when done, so the model always draws on
        ' top of it.
        drawbackground()

        renderPreprocessing(GraphicsCanvas)

        ' A negative swap interval asks the driver for adaptive vertical sync where it is
        ' supported.
        GraphicsContext.CurrentContext.SwapInterval = -1

        GraphicsCanvas.SwapBuffers()
    End Sub

    Sub renderPreprocessing(ByRef g As OpenTK.GLControl)
        GL.LineWidth(0)
        GL.PolygonOffset(0, 0)
        GraphicsHelpers2.graphSetup(g, firsTarget, secondTarget, centher, False, False)
        ' Lighting and the vertex and colour arrays are enabled only around renderCube and
        ' switched off afterwards, so the next frame's flat background is drawn unlit.
        GL.Enable(EnableCap.Lighting)
        GL.EnableClientState(ArrayCap.VertexArray)
        GL.EnableClientState(ArrayCap.ColorArray)
        renderCube()

        GL.Disable(EnableCap.Lighting)
        GL.DisableClientState(ArrayCap.VertexArray)
        GL.DisableClientState(ArrayCap.ColorArray)

    End Sub

    ' the FE model of the selected stage, as the form's view stands: its input, its mesh or its results
    Sub renderCube()
        Dim stg As Integer = StageCombo.SelectedIndex
        Select Case PostProcesstype
            Case PostProcesstype_preprocess
                ' In preprocessing mode the graphics are rebuilt on every frame, so input changes
                ' such as the hide-soil flag show on the next tick.
                CountryLookup.Project3D.FeModel.update3DFEMpreprocessing(stg)
                CountryLookup.Project3D.FeModel.render3DFEMpreprocessing(stg)
            Case PostProcesstype_Mesh
                CountryLookup.Project3D.FeModel.render3DFEMmesh(stg)
            Case PostProcesstype_Results
                CountryLookup.Project3D.FeModel.render3DFEMpost(stg)
        End Select
    End Sub

    Sub drawbackground()
        GL.Clear(ClearBufferMask.ColorBufferBit)
        GL.Clear(ClearBufferMask.DepthBufferBit)
        GL.Disable(EnableCap.DepthTest)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        ' A pixel-space orthographic projection with y increasing upward, so the first quad is a
        ' strip along the bottom of the canvas.
        GL.Ortho(0, GraphicsCanvas.Width, 0, GraphicsCanvas.Height, -0.5, 9)

        ' The strip height is a fraction of the canvas height, e.g. 600 px × 0.0175 = 10.5 px.
        Dim divisor As Double = 0.0175
        GL.Begin(BeginMode.Quads)
        ' VB's / is floating division, so 219 / 255 gives about 0.859 rather than 0.
        GL.Color3(219 / 255, 219 / 255, 219 / 255)
        GL.Vertex2(0, 0)
        GL.Vertex2(GraphicsCanvas.Width, 0)
        GL.Color3(219 / 255, 219 / 255, 219 / 255)
        GL.Vertex2(GraphicsCanvas.Width, GraphicsCanvas.Height * divisor)
        GL.Vertex2(0, GraphicsCanvas.Height * divisor)
        GL.End()

        GL.Begin(BeginMode.Quads)
        GL.Color3(219 / 255, 219 / 255, 219 / 255)
        GL.Vertex2(0, GraphicsCanvas.Height * divisor)
        GL.Vertex2(GraphicsCanvas.Width, GraphicsCanvas.Height * divisor)
        ' The colour changes between the lower and upper vertex pairs, so the second quad fades
        ' from light grey at the strip up to near-black at the top.
        GL.Color3(5 / 255, 5 / 255, 5 / 255)
        GL.Vertex2(GraphicsCanvas.Width, GraphicsCanvas.Height)
        GL.Vertex2(0, GraphicsCanvas.Height)
        GL.End()
        GL.Clear(ClearBufferMask.DepthBufferBit)
    End Sub

    Sub render2Dcomponents()
        GL.Disable(EnableCap.DepthTest)
        GL.MatrixMode(MatrixMode.Projection)
        GL.LoadIdentity()
        GL.MatrixMode(MatrixMode.Modelview)
        GL.LoadIdentity()
        GL.Ortho(0, GraphicsCanvas.Width, 0, GraphicsCanvas.Height, -0.5, 9)
        Dim cblabel As String = ""
        Dim cbmin, cbmax As Double
        Dim reversebar, showbar As Boolean
        ' The label, range, reverse flag and visibility are read after this call for the selected
        ' stage; with showbar false, neither the bar nor its text is drawn.
        CountryLookup.Project3D.FeModel.getColorBarVars(StageCombo.SelectedIndex, cblabel, cbmin, cbmax, reversebar, showbar)
        If showbar Then
            ' A new colour bar is built on each call; its first two placement values scale with
            ' the width, e.g. 0.069 × 800 = 55.2 px.
            col = New colorbarGraphics3d(Arial14, cblabel, cbmin, cbmax, 0.069 * GraphicsCanvas.Width, 0.069 * GraphicsCanvas.Width, 364, 373)
            col.reversebarvalues = reversebar
            col.renderColorbar()
        End If
        ' Texture2D is enabled only for the text pass, because the bar itself is drawn untextured.
        GL.Enable(EnableCap.Texture2D)
        If showbar Then
            col.rendertext()
        End If
        GL.Disable(EnableCap.Texture2D)

    End Sub

    Private Sub glcontrol1_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GraphicsCanvas.MouseDown

        If e.Button = MouseButtons.Left Then
            PerformRotation = True
            previousPoint.x = e.X
            previousPoint.y = e.Y
            currentPoint.x = e.X
            currentPoint.y = e.Y
        End If

        If e.Button = MouseButtons.Middle Then
            PerformHorizontalRotation = True
            previousPoint.x = e.X
            previousPoint.y = e.Y
            currentPoint.x = e.X
            currentPoint.y = e.Y
            ' The middle button leaves here, so it never sets up a pan.
            Exit Sub
        End If

        If e.Button = MouseButtons.Right Then
            ' The pan directions are computed once per press, so they stay fixed for the whole
            ' drag.
            GraphicsHelpers2.calculateMovingVectors(firsTarget, secondTarget, thirdTarget, fourthTarget)
            performpan = True
            previousPoint.x = e.X
            previousPoint.y = e.Y
            currentPoint.x = e.X
            currentPoint.y = e.Y
        End If
    End Sub

    Private Sub glcontrol1_Mouseup(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GraphicsCanvas.MouseUp
        performpan = False
    End Sub

    Private Sub glcontrol1_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GraphicsCanvas.MouseMove
        If PerformHorizontalRotation Then
            ' The angle comes from the total offset since the press. If the pointer is no farther
            ' from the press point than on the last event, the large factor is used: with height
            ' 600 and dy 60, 85×60/600/11 ≈ 0.77. Otherwise the small factor gives 1.7×60/600/11 ≈
            ' 0.015.
            If Math.Abs(currentPoint.y - previousPoint.y) >= Math.Abs(e.Y - previousPoint.y) Then
                GraphicsHelpers2.rotateGraphicsLocalX(secondTarget, firsTarget, 85 * (e.Y - previousPoint.y) / GraphicsCanvas.Height / 11, nb, centher)
            Else
                GraphicsHelpers2.rotateGraphicsLocalX(secondTarget, firsTarget, 0.1 * 17 * (e.Y - previousPoint.y) / GraphicsCanvas.Height / 11, nb, centher)
            End If
            currentPoint.x = e.X
            currentPoint.y = e.Y
        ElseIf PerformRotation Then
            ' Same rule as the tilt above, using horizontal offset over canvas width.
            If Math.Abs(currentPoint.x - previousPoint.x) >= Math.Abs(e.X - previousPoint.x) Then
                GraphicsHelpers2.rotateGraphicsZ(secondTarget, firsTarget, 85 * (e.X - previousPoint.x) / GraphicsCanvas.Width / 11)
            Else
                GraphicsHelpers2.rotateGraphicsZ(secondTarget, firsTarget, 0.1 * 17 * (e.X - previousPoint.x) / GraphicsCanvas.Width / 11)
            End If
            currentPoint.x = e.X
            currentPoint.y = e.Y
        ElseIf performpan Then
            Dim g1 As Double = 16 * (e.X - previousPoint.x) / GraphicsCanvas.Width / 11
            Dim g2 As Double = 16 * (e.Y - previousPoint.y) / GraphicsCanvas.Height / 11
            ' Any non-zero step smaller than 480 in magnitude becomes exactly ±480 with its sign
            ' kept. For example, width 800 and dx 55 give 16×55/800/11 = 0.1, which becomes 480.
            If Math.Abs(g1) < 480 And Math.Abs(g1) > 0 Then
                g1 = g1 / (Math.Abs(g1)) * 480
            End If
            If Math.Abs(g2) < 480 And Math.Abs(g2) > 0 Then
                g2 = g2 / (Math.Abs(g2)) * 480
            End If
            ' Both camera points move by the same offset so the view direction is kept; z moves
            ' only with the vertical pan direction.
            firsTarget.x = firsTarget.x + thirdTarget.x * g1 + fourthTarget.x * g2
            firsTarget.y = firsTarget.y + thirdTarget.y * g1 + fourthTarget.y * g2
            firsTarget.z = firsTarget.z + fourthTarget.z * g2
            secondTarget.x = secondTarget.x + thirdTarget.x * g1 + fourthTarget.x * g2
            secondTarget.y = secondTarget.y + thirdTarget.y * g1 + fourthTarget.y * g2
            secondTarget.z = secondTarget.z + fourthTarget.z * g2
            GraphicsHelpers2.moveXYZ(firsTarget, secondTarget, 85 * (e.X - previousPoint.x) / GraphicsCanvas.Width / 11, 0)
            currentPoint.x = e.X
            currentPoint.y = e.Y
        End If

        ' The cursor readout shifts x left by a tenth-and-a-bit of the width and flips y so it
        ' grows upward, e.g. width 880 and e.X 100 give 20.
        Me.CursorLabel.Text = e.X - GraphicsCanvas.Width / 11 & ", " & 0 - e.Y + GraphicsCanvas.Height / 11
        ' views holds the same readout with y in slot 0 and x in slot 1.
        Me.views(1) = CInt(e.X - Me.GraphicsCanvas.Width / 11)
        Me.views(0) = CInt(0 - e.Y + Me.GraphicsCanvas.Height / 11)
    End Sub

    Private Sub glcontrol1_MouseWheel(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles GraphicsCanvas.MouseWheel
        ' One wheel notch of +120 passes 9 − 120/510 ≈ 8.76, and −120 passes about 9.24.
        GraphicsHelpers2.zoomInandOut(secondTarget, firsTarget, 9 - e.Delta / 510)
    End Sub

    ''' <summary>
    ''' A click ends every drag mode. MouseUp only ends panning, so rotation and tilt stay active
    ''' until a click or the pointer leaves.
    ''' </summary>
    Private Sub glcontrol1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicsCanvas.Click
        PerformRotation = False
        PerformHorizontalRotation = False
        performpan = False
    End Sub

    Private Sub glcontrol1_MouseLeave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GraphicsCanvas.MouseLeave
        PerformRotation = False
        PerformHorizontalRotation = False
        performpan = False
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RunButton.Click

        ' Meshing, then model construction, then the mesh graphics for the selected stage must run
        ' in this order before mesh mode is switched on.
        CountryLookup.Project3D.FeModel.GenerateMesh()
        CountryLookup.Project3D.FeModel.ConstructModel()
        CountryLookup.Project3D.FeModel.update3DFEMmesh(StageCombo.SelectedIndex)
        PostProcesstype = PostProcesstype_Mesh

    End Sub

    Private Sub Buttana_Click(sender As Object, e As EventArgs) Handles AnalysisButton.Click
        ' The model is recorded, solved, and its results read for the selected stage before the
        ' post-processing graphics are built from them.
        CountryLookup.Project3D.FeModel.RecordModel_OS()
        CountryLookup.Project3D.FeModel.RecordModel()
        CountryLookup.Project3D.FeModel.RunAnalysis(False, False, False)
        CountryLookup.Project3D.FeModel.readResults(StageCombo.SelectedIndex)
        CountryLookup.Project3D.FeModel.update3DFEMpost(StageCombo.SelectedIndex)
        PostProcesstype = PostProcesstype_Results
    End Sub

    Sub updateGraphics()
        ' Preprocessing needs nothing here because renderCube rebuilds it on every frame.
        If PostProcesstype = PostProcesstype_preprocess Then
        ElseIf PostProcesstype = PostProcesstype_Mesh Then
            CountryLookup.Project3D.FeModel.update3DFEMmesh(StageCombo.SelectedIndex)
        ElseIf PostProcesstype = PostProcesstype_Results Then
            ' In result mode results are read again for the newly selected stage before the
            ' graphics are rebuilt.
            CountryLookup.Project3D.FeModel.readResults(StageCombo.SelectedIndex)
            CountryLookup.Project3D.FeModel.update3DFEMpost(StageCombo.SelectedIndex)
        End If
    End Sub

    Private Sub cbx_stage_SelectedIndexChanged(sender As Object, e As EventArgs) Handles StageCombo.SelectedIndexChanged
        updateGraphics()
    End Sub

    Private Sub chk_hideSoil_CheckedChanged(sender As Object, e As EventArgs) Handles HideSoilCheck.CheckedChanged
        CountryLookup.Project3D.ModelProperties.HideSoil = HideSoilCheck.Checked
    End Sub

    Private Sub cbx_resultType_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ResultTypeCombo.SelectedIndexChanged
        ' Each result type replaces the list with its own quantities: 9 for index 0, 14 for index
        ' 1 and 12 for index 2. Any other index leaves the list unchanged.
        If ResultTypeCombo.SelectedIndex = 0 Then
            ResultsCombo.Items.Clear()
            ResultsCombo.Items.Add("φm")
            ResultsCombo.Items.Add("Δx")
            ResultsCombo.Items.Add("εx")
            ResultsCombo.Items.Add("σx")
            ResultsCombo.Items.Add("τxy")
            ResultsCombo.Items.Add("Δy")
            ResultsCombo.Items.Add("εx")
            ResultsCombo.Items.Add("εy")
            ResultsCombo.Items.Add("εz")
        ElseIf ResultTypeCombo.SelectedIndex = 1 Then
            ResultsCombo.Items.Clear()
            ResultsCombo.Items.Add("Ns1")
            ResultsCombo.Items.Add("Mb")
            ResultsCombo.Items.Add("Δn")
            ResultsCombo.Items.Add("Δm")
            ResultsCombo.Items.Add("εn")
            ResultsCombo.Items.Add("εm")
            ResultsCombo.Items.Add("σn")
            ResultsCombo.Items.Add("σm")
            ResultsCombo.Items.Add("εx")
            ResultsCombo.Items.Add("εy")
            ResultsCombo.Items.Add("εz")
            ResultsCombo.Items.Add("εxy")
            ResultsCombo.Items.Add("εzy")
            ResultsCombo.Items.Add("εzx")

        ElseIf ResultTypeCombo.SelectedIndex = 2 Then
            ResultsCombo.Items.Clear()
            ResultsCombo.Items.Add("Δx")
            ResultsCombo.Items.Add("Δy")
            ResultsCombo.Items.Add("Δz")
            ResultsCombo.Items.Add("Δxy")
            ResultsCombo.Items.Add("Δzy")
            ResultsCombo.Items.Add("Δzx")
            ResultsCombo.Items.Add("εx")
            ResultsCombo.Items.Add("εy")
            ResultsCombo.Items.Add("εz")
            ResultsCombo.Items.Add("εxy")
            ResultsCombo.Items.Add("εzy")
            ResultsCombo.Items.Add("εzx")

        End If
    End Sub

    Private Sub cbx_results_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ResultsCombo.SelectedIndexChanged
        ' Choosing a result rebuilds the graphics of the current mode for the selected stage.
        updateGraphics()
    End Sub
End Class
