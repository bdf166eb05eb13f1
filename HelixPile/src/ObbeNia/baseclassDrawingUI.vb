Namespace ObbeNia
Public MustInherit Class baseclassDrawingUI
    ''' <summary>
    ''' Serves as the double-click window in milliseconds: drawing_MouseUp treats a release within
    ''' 400 ms of the previous release as a double click.
    ''' </summary>
    Friend Const MaxDrawingSize As Long = 400
    ' Drawing units an arrow key pans the view by (times the zoom); no file gives it: the step the plan
    ' drawing's arrow keys pan by (FRM_DrawPlanNew, 5).
    Friend Const conFontsize As Double = 5.0

    Friend name As String
    Friend Project As baseClassProject
    ''' <summary>
    ''' Current view transform: Precision is the scale, dx and dy are pixel offsets, and Spacing is
    ''' used by drawing_Paint as a rotation angle.
    ''' </summary>
    Friend ViewState As New DrawingLimits
    ''' <summary>
    ''' Copy of the view offsets taken at mouse-down, so drag panning adds the mouse delta to the
    ''' offset the drag started from.
    ''' </summary>
    Friend DragStartState As New DrawingLimits
    Friend LastClickTime As DateTime

    'For Drag and Move
    Friend MouseDownX As Integer
    Friend MouseDownY As Integer
    ''' <summary>
    ''' Button state is kept in _widgetFlags: index 0 for right, 1 for left and 3 for middle, set on
    ''' press and cleared on release.
    ''' </summary>
    Friend Pointer As New sPointerType

    'CurrentDimensions
    Friend ViewWidth As Integer
    Friend ViewHeight As Integer

    Friend Canvas As PictureBox

    Friend ContextMenu As ContextMenuBuilder

    Friend LayerPanel As Global.HelixPile.LayerPanel

    ''' <summary>
    ''' drawing_MouseEnter sets this to True and drawing_MouseLeave sets it to False, and the form
    ''' key handlers act only while it is True.
    ''' </summary>
    Friend IsMouseOutside As Object = False
    Friend CtrlDown As Boolean = False
    Friend DragEnabled As Boolean = True
    Friend WheelZoomEnabled As Boolean = True
    Friend ReactorsEnabled As Boolean = True

    Friend CommandManager As CommandHandler

    Public Sub New()

    End Sub

    Public Sub New(pr As baseClassProject, _name As String)
        Project = pr
        name = _name
        ' The parameterless constructor leaves Project and CommandManager unset, and the event
        ' handlers below use both.
        CommandManager = New CommandHandler(pr, Me)
    End Sub

    Friend Sub drawing_Paint(a As Object, b As PaintEventArgs)
        Dim m As New Drawing2D.Matrix
        ' With Append order the rotation about the pointer applies first, then the scale, then the
        ' offset, so a world point lands at world × Precision + (dx, dy) on screen.
        m.RotateAt(ViewState.Spacing, New Point(Pointer._screenX, Pointer._screenY), Drawing2D.MatrixOrder.Append)
        m.Scale(ViewState.Precision, ViewState.Precision, Drawing2D.MatrixOrder.Append)
        m.Translate(ViewState.dx, ViewState.dy, Drawing2D.MatrixOrder.Append)
        b.Graphics.Transform = m

        Project.draw(b.Graphics)
        drawing_ExtraPaint(b.Graphics)
    End Sub

    Private Sub drawing_Resize(a As Object, b As EventArgs)
        ViewHeight = Canvas.Height
        ViewWidth = Canvas.Width
    End Sub

    ''' <summary>
    ''' Records the press position and the current offsets as the drag baseline that
    ''' drawing_MouseMove reads.
    ''' </summary>
    Friend Sub drawing_MouseDown(a As Object, b As MouseEventArgs)
        MouseDownX = b.X
        MouseDownY = b.Y
        DragStartState.dx = ViewState.dx
        DragStartState.dy = ViewState.dy
        Select Case b.Button
            Case MouseButtons.Right
                Pointer._widgetFlags(0) = True
            Case MouseButtons.Left
                Pointer._widgetFlags(1) = True
            Case MouseButtons.Middle
                Pointer._widgetFlags(3) = True
        End Select

        ' ShowGrid doubles as the pan flag: a middle press or Ctrl+right press turns it on,
        ' drawing_MouseMove pans while it holds, and drawing_MouseUp clears it.
        If b.Button = MouseButtons.Middle Or (b.Button = MouseButtons.Right And CtrlDown) Then
            Project.DisplayState.ShowGrid = True
        End If

        If ReactorsEnabled Then
            If Project.Entities.checkReactors(Pointer) Then
                updateView()
            End If
        End If
    End Sub

    Friend Sub drawing_MouseUp(a As Object, b As MouseEventArgs)
        If Project.DisplayState.ShowGrid Then
            Project.DisplayState.ShowGrid = False
            updateView()
        End If
        Select Case b.Button
            Case MouseButtons.Right
                Pointer._widgetFlags(0) = False
            Case MouseButtons.Left
                Pointer._widgetFlags(1) = False
            Case MouseButtons.Middle
                Pointer._widgetFlags(3) = False
        End Select

        Dim doubleClick As Boolean = False

        ' LastClickTime starts at DateTime's default value, so the first release never counts as a
        ' double click. It is updated after clickManager, so each release is compared with the one
        ' before it.
        Dim t As TimeSpan = Now.Subtract(LastClickTime)
        If t.TotalMilliseconds < MaxDrawingSize Then
            doubleClick = True
        End If

        'Give a chance to Cmdmanager to trigger brand new Command
        If CommandManager.clickManager(a, b, Me, doubleClick) Then
            updateView()
        End If

        LastClickTime = Now

    End Sub

    ''' <summary>
    ''' Each check below can request a repaint, and they are merged so the canvas is invalidated at
    ''' most once per move.
    ''' </summary>
    Friend Sub drawing_MouseMove(a As Object, b As MouseEventArgs)
        Canvas.Focus()
        Pointer.setCoordsByMouse(b, ViewState)
        Dim needRefresh As Boolean = False

        If CommandManager.inCommand Then
            needRefresh = True
        End If

        If Project.DisplayState.ShowGrid And DragEnabled Then
            ' Offset equals the start offset plus the mouse travel. For example, start dx 100,
            ' pressed at x 50 and now at x 80 gives dx 130.
            ViewState.dx = DragStartState.dx + b.X - MouseDownX
            ViewState.dy = DragStartState.dy + b.Y - MouseDownY
            needRefresh = True
        End If

        If ReactorsEnabled Then
            ' Or does not short-circuit, so checkReactors runs on every move even when a refresh
            ' is already needed.
            needRefresh = needRefresh Or Project.Entities.checkReactors(Pointer)
        End If

        needRefresh = needRefresh Or drawing_ExtraActions_MouseMove(a, b)

        updateStatusBar(a, b)

        If needRefresh Then updateView()

    End Sub

    Friend Sub drawing_MouseEnter(a As Object, b As EventArgs)
        Canvas.Focus()
        IsMouseOutside = True
    End Sub

    ''' <summary>
    ''' Zooms about the cursor. The new offset is d × f − (x × f − x), which keeps the world point
    ''' under the cursor fixed. For example, with dx 100, x 300 and f 1.1, dx becomes 110 − 30 = 80,
    ''' and the point at screen 300 stays at 300.
    ''' </summary>
    Friend Sub drawing_MouseWheel(a As Object, b As MouseEventArgs)
        If WheelZoomEnabled Then
            If b.Delta > 0 Then
                ViewState.Precision *= 1.1
                ViewState.dx = ViewState.dx * 1.1 - (b.X * 1.1 - b.X)
                ViewState.dy = ViewState.dy * 1.1 - (b.Y * 1.1 - b.Y)
            ElseIf b.Delta < 0 Then
                ViewState.Precision *= 1 / 1.1
                ViewState.dx = ViewState.dx * (1 / 1.1) - (b.X * (1 / 1.1) - b.X)
                ViewState.dy = ViewState.dy * (1 / 1.1) - (b.Y * (1 / 1.1) - b.Y)
            End If
            Project.DisplayState.Zoom = ViewState.Precision
            ' The pointer's coordinates are recomputed against the changed ViewState.
            Pointer.setCoordsByMouse(b, ViewState)
            updateView()
        End If

    End Sub

    Private Sub drawingForm_KeyPress(a As Object, b As KeyPressEventArgs)

        If Not CBool(Not IsMouseOutside) Then

            If Char.IsControl(b.KeyChar) Then
                'Do nothing
            End If
        End If

    End Sub

    ''' <summary>
    ''' CtrlDown is refreshed here as well as in drawing_PreviewKeyDown, because these handlers are
    ''' attached to the form rather than to the canvas.
    ''' </summary>
    Private Sub drawingForm_KeyUp(a As Object, b As KeyEventArgs)
        If Not CBool(Not IsMouseOutside) Then
            CtrlDown = b.Control
            Dim step_ As Double = conFontsize
            Select Case b.KeyCode
                Case System.Windows.Forms.Keys.Space
                    updateView()
                ' 189 and 187 are the key codes of the main keyboard's minus and plus keys, so
                ' both keyboards zoom. Scaling the offsets by the same factor zooms about the
                ' canvas's top-left corner.
                Case Keys.Subtract, 189
                    ViewState.Precision *= 1 / 1.1
                    ViewState.dx *= 1 / 1.1
                    ViewState.dy *= 1 / 1.1
                    Project.DisplayState.Zoom = ViewState.Precision
                    updateView()
                Case Keys.Add, 187
                    ViewState.Precision *= 1.1
                    ViewState.dx *= 1.1
                    ViewState.dy *= 1.1
                    Project.DisplayState.Zoom = ViewState.Precision
                    updateView()
                Case Keys.Left
                    ' A pan of 5 drawing units becomes 5 × Precision pixels. For example, at
                    ' Precision 2 the view moves 10 pixels.
                    ViewState.dx += step_ * ViewState.Precision
                    updateView()
                Case Keys.Right
                    ViewState.dx -= step_ * ViewState.Precision
                    updateView()
                Case Keys.Up
                    ViewState.dy += step_ * ViewState.Precision
                    updateView()
                Case Keys.Down
                    ViewState.dy -= step_ * ViewState.Precision
                    updateView()
            End Select
        End If
    End Sub

    Private Sub drawing_MouseLeave(a As Object, b As EventArgs)
        IsMouseOutside = False
    End Sub

    Private Sub drawing_PreviewKeyDown(a As Object, b As PreviewKeyDownEventArgs)
        If b.Control Then
            CtrlDown = True
        Else
            CtrlDown = False
        End If
    End Sub

    ''' <summary>
    ''' Inverts the scale and offset, with Y flipped so world Y grows upward. For example, with dx
    ''' 100, dy 400 and Precision 2, screen (300, 200) gives (100, 100).
    ''' </summary>
    Public Function translateScreenCoord(x As Integer, y As Integer) As PointF
        Return New PointF With {
            .X = (x - ViewState.dx) / ViewState.Precision,
            .Y = (-y + ViewState.dy) / ViewState.Precision
        }
    End Function

    ''' <summary>
    ''' Creates a 255-wide layer panel at the canvas's top-left spanning its full client height, or
    ''' disposes the existing one.
    ''' </summary>
    Friend Sub toggleLayerPanel()
        If IsNothing(LayerPanel) Then
            LayerPanel = New Global.HelixPile.LayerPanel(Canvas, Project.Entities.layers, 0, 0, 255, Canvas.ClientSize.Height)
        Else
            LayerPanel.Dispose()
            LayerPanel = Nothing
        End If
    End Sub

    Friend Sub updateView()
        Canvas.Invalidate()
    End Sub

    Friend Sub initCommand(a As Long)
        CommandManager.initCommand(a)
    End Sub

    Friend Sub initCommandVerbose(a As String)
        CommandManager.dispatcher(a)
    End Sub

    ''' <summary>
    ''' If the bounding box or the zoom throws, the exception is discarded and no repaint is
    ''' requested.
    ''' </summary>
    Friend Sub zoomToDrawingExtends(Optional a As Double = 0)
        Try
            zoomToExtend(Project.getDrawingBoundBox(), a)
            updateView()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' b is a margin added to both rectangle dimensions before fitting.
    ''' </summary>
    Friend Sub zoomToExtend(a As RectangleF, Optional b As Double = 0)
        'Automatice scale to the rectangle a

        If IsNothing(a) Or a.Width = 0 Or a.Height = 0 Then
            Exit Sub
        End If

        'Caclulate ratio between object and screen dimensions
        Dim dw As Double = a.Width
        Dim dh As Double = a.Height

        Dim rw As Double
        Dim rh As Double


        rw = ViewWidth / (dw + b)
        rh = ViewHeight / (dh + b)

        Dim movex As Double = 0.0R
        Dim movey As Double = 0.0R

        ' The smaller ratio wins so the whole rectangle fits. For example, a 800×600 view with a
        ' 200×100 rectangle and b 0 gives rw 4 and rh 6, so Precision is 4.
        If rw < rh Then
            ViewState.Precision = rw
        Else
            ViewState.Precision = rh
        End If

        ' Continuing the example, movex = (800/4 − 200)/11 = 0 and movey = (150 − 100)/11 ≈ 4.55.
        movex = ((ViewWidth + b) / ViewState.Precision - dw) / 11
        movey = ((ViewHeight + b) / ViewState.Precision - dh) / 11

        ' These offsets put world X a.X − movex at screen x 0 and world Y a.Y − movey at screen y
        ' ViewHeight, which is the bottom edge under the flipped Y of translateScreenCoord.
        ViewState.dx = -(a.X - movex) * ViewState.Precision
        ViewState.dy = (a.Y - movey) * ViewState.Precision + ViewHeight

        Project.DisplayState.Zoom = ViewState.Precision

    End Sub

    Friend Overridable Function drawing_ExtraActions_MouseMove(a As Object, b As MouseEventArgs) As Object
        Return False
    End Function

    ''' <summary>
    ''' Must run before any event fires, because updateView and the resize logic read Canvas. The
    ''' starting scale is 1.5.
    ''' </summary>
    Friend Overridable Sub Initialize(a As PictureBox)
        Me.Canvas = a
        AddHandler a.MouseDown, AddressOf drawing_MouseDown
        AddHandler a.MouseMove, AddressOf drawing_MouseMove
        AddHandler a.MouseWheel, AddressOf drawing_MouseWheel
        AddHandler a.MouseUp, AddressOf drawing_MouseUp
        AddHandler a.Resize, AddressOf drawing_Resize
        AddHandler a.MouseEnter, AddressOf drawing_MouseEnter
        AddHandler a.Paint, AddressOf drawing_Paint
        AddHandler a.MouseEnter, AddressOf drawing_MouseEnter
        AddHandler a.MouseLeave, AddressOf drawing_MouseLeave
        AddHandler a.PreviewKeyDown, AddressOf drawing_PreviewKeyDown
        ViewHeight = Canvas.Height
        ViewWidth = Canvas.Width
        ViewState.Precision = 1.5
    End Sub

    Friend Overridable Sub initKeyHandlers(a As Form)
        AddHandler a.KeyUp, AddressOf drawingForm_KeyUp
        AddHandler a.KeyPress, AddressOf drawingForm_KeyPress
    End Sub

    Friend Overridable Sub contextMenuShow()
        If Not IsNothing(ContextMenu) Then
            ContextMenu.showContextMenu(Control.MousePosition, True)
        End If
    End Sub

    ''' <summary>
    ''' The base handler beeps for any non-empty menu command, and derived classes override it to
    ''' act on commands.
    ''' </summary>
    Friend Overridable Sub contextMenuHandler()
        Dim a As String = ContextMenu.getMenuCommand
        Select Case a
            Case ""
            Case Else
                Beep()
        End Select
    End Sub

    ''' <summary>
    ''' Runs after Project.draw under the same transform, so command preview objects are painted on
    ''' top of the drawing.
    ''' </summary>
    Friend Overridable Sub drawing_ExtraPaint(surf As Graphics)
        CommandManager.drawAuxObjects(surf)
    End Sub

    Friend Overridable Sub updateStatusBar(a As Object, b As MouseEventArgs)
        'TO BE INHERITED
    End Sub

End Class

End Namespace
