' Drives interactive drawing commands for a drawing view. A non-zero number in activeCommand marks
' a command as running, and mouse clicks are turned into world vertices and fed to the active
' accessory. A completed accessory triggers nextstep, which by default commits and raises
' commandExited through broadcastResult. exitCommand ends or restarts a command and resets the
' pointer it shares with the drawing UI, while drawAuxObjects refreshes the snap point and paints
' the accessory preview and the pointer on each redraw. The accessory class keeps the vertices
' collected so far, decides when a command has enough of them, and draws the rubber-band preview
' from them and the cursor.
Imports HelixPile
Namespace Global.SolleNia.ObbeNia
Friend Class baseClassCLI
    Friend parentProject As baseClassProject
    Friend drState As baseclassDrawingUI
    Friend command_stack As New List(Of String)
    'True if right click commits function if false rightclick exits function
    Friend flag_RightClickCommits As Boolean = False
    'If true represents vertex added by mouse moves cursor in viewstate
    '(e.g. linedraws new vertex with every cursor move)
    'If false, only end vertex is visualized on mouse move
    Friend flag_AddVertexAdvances As Boolean = True
    ''' <summary>
    ''' Command number saved by exitCommand just before activeCommand is cleared, so
    ''' repeatLastCommand can restart it.
    ''' </summary>
    Friend LastCommand As Integer = 0
    ''' <summary>
    ''' Zero means no command is running; inCommand and clickManager rely on that value.
    ''' </summary>
    Friend activeCommand As Integer = 0
    ''' <summary>
    ''' Collects the vertices of the running command; clickManager passes it every left click that
    ''' arrives during a command.
    ''' </summary>
    Friend activeAccessory As accessory
    ''' <summary>
    ''' Passed as the sender of commandExited in place of this object, so handlers see whatever
    ''' receiver was assigned here.
    ''' </summary>
    Friend eventReceiver As Object
#Region "CONSTR"
    Public Sub New()

    End Sub
    Public Sub New(_pr As classProject, _drUI As baseclassDrawingUI)
        parentProject = _pr
        drState = _drUI
    End Sub
#End Region
#Region "EVENTMANAGEMENT"
    Public Class EventArgsCLI
        Inherits EventArgs
        Public Property commandID As Integer
        Public Property message As String
        Public Property commandCompleted As Boolean
    End Class
    Public Event commandExited As EventHandler
    Private Sub OnReceive(ByVal e As EventArgs)
        RaiseEvent commandExited(Me, e)
    End Sub

    ''' <summary>
    ''' Packs the command number, message and completion flag into EventArgsCLI and raises
    ''' commandExited; the result is always False.
    ''' </summary>
    Public Overridable Function broadcastResult(commandID As Integer, msg As String, commandCompleted As Boolean) As Boolean
        Dim e As EventArgsCLI = New EventArgsCLI() With {
            .commandID = commandID,
            .message = msg,
            .commandCompleted = commandCompleted
        }
        RaiseEvent commandExited(eventReceiver, e)
        Return False
    End Function

#End Region
#Region "INPUT MANAGEMENT"
    Public Overridable Function getPointer() As sPointerType
        Return drState.pointer
    End Function
    Friend Function getLastCommand() As Long
        Return LastCommand
    End Function
    Public Function tokenize(command_line As String) As String()
        Return command_line.Split(New Char() {" "c, ","c}, StringSplitOptions.RemoveEmptyEntries)
    End Function
    Public Sub repeatLastCommand()
        initCommand(LastCommand)
    End Sub
    ''' <summary>
    ''' LastCommand is saved before anything is cleared. The accessory's vertices are always
    ''' discarded. With repeat True, the command, accessory and flags stay, so the same command
    ''' starts again from scratch. Otherwise the command, accessory, click flags, pointer widget and
    ''' snap mode return to their idle values. The snap marker is cleared in both cases.
    ''' </summary>
    Public Sub exitCommand(Optional repeat As Boolean = False)
        LastCommand = activeCommand
        If Not IsNothing(activeAccessory) Then
            activeAccessory.reset()
        End If
        If Not repeat Then
            activeCommand = 0
            activeAccessory = Nothing
            flag_RightClickCommits = False
            flag_AddVertexAdvances = True
            getPointer().pointerType = sPointerType.sPointerWidget.NORMAL
            getPointer().snapType = sPointerType.sSnapType.OFF
        End If
        getPointer().snapped = False
    End Sub

    ''' <summary>
    ''' Returns True when the click was consumed. A handled double click stops processing. Otherwise
    ''' left clicks add vertices or go to the no-command hook, and right clicks commit or cancel a
    ''' command or open the context menu.
    ''' </summary>
    Public Function clickManager(sender As Object, e As MouseEventArgs, drstate As baseclassDrawingUI, doubleClick As Boolean) As Boolean
        Dim flag As Boolean = False
        Dim p As PointF = drstate.translateScreenCoord(e.X, e.Y)
        Dim pp As sVertexType
        ' A snapped pointer wins over the raw mouse position, so the vertex lands exactly on the
        ' snap target; z is always 0.
        If getPointer.snapped Then
            pp = New sVertexType(getPointer().snapX, getPointer().snapY, 0)
        Else
            pp = New sVertexType(p.X, p.Y, 0)
        End If
        If doubleClick Then
            If doubleClickManager(sender, e, drstate) Then
                Return True
            End If
        End If
        If e.Button = MouseButtons.Left Then
            If inCommand() Then
                ' addVertex returns True once the accessory has enough steps for its type. Only
                ' then does nextstep run, so intermediate clicks just collect vertices.
                If (activeAccessory.addVertex(pp, flag_AddVertexAdvances)) Then
                    nextstep(True)
                    Return True
                End If
            Else
                If noCommandClickManager(sender, e, drstate) Then
                    Return True
                End If
            End If
        ElseIf e.Button = MouseButtons.Right Then
            If inCommand() Then
                ' Right click commits or abandons depending on the flag the current command set;
                ' exitCommand restores that flag to False.
                If flag_RightClickCommits Then
                    commit()
                Else
                    exitCommand()
                End If
                flag = True
            Else
                ' Outside a command a right click only opens the menu and flag stays False, so the
                ' click is reported as not consumed.
                contextMenuShow()
            End If
        End If
        Return flag
    End Function

    Friend Function inCommand() As Boolean
        If activeCommand = 0 Then
            Return False
        Else
            Return True
        End If
    End Function

    Friend Sub contextMenuShow()
        drState.contextMenuShow()
    End Sub
#End Region
#Region "DRAWING"
    ''' <summary>
    ''' Runs on each redraw. The snap point is refreshed first so the pointer reflects the current
    ''' snap state, and the pointer is painted after the preview so it sits on top.
    ''' </summary>
    Public Overridable Sub drawAuxObjects(surf As Graphics)
        getPointer().setSnapPoint(getSnapPoint(getPointer().snapType))
        If Not IsNothing(activeAccessory) Then
            activeAccessory.draw(surf, drState)
        End If
        getPointer().draw(surf)
    End Sub
    Public Overridable Function dispatcher(command_line As String) As Boolean

        If command_line <> "" Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Stores the command number, which makes inCommand true for any non-zero value, then asks the
    ''' view to repaint.
    ''' </summary>
    Public Overridable Function initCommand(com As Long) As Boolean
        activeCommand = com

        drState.updateView()
        Return vbNull
    End Function

    Public Overridable Function doubleClickManager(sender As Object, e As MouseEventArgs, drstate As baseclassDrawingUI) As Boolean
        Return False
    End Function

    Public Overridable Function noCommandClickManager(sender As Object, e As MouseEventArgs, drstate As baseclassDrawingUI) As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Default step after a completed accessory; it passes repeat straight to commit.
    ''' </summary>
    Public Overridable Function nextstep(Optional repeat As Boolean = False) As Boolean
        Return commit(repeat)
    End Function

    Public Overridable Function commit(Optional repeat As Boolean = False) As Boolean
        broadcastResult(activeCommand, "Callback test", True) 'TEST
        Return True
    End Function

    ''' <summary>
    ''' The base lookup returns Nothing, so setSnapPoint clears snapped on each redraw unless a
    ''' subclass overrides this.
    ''' </summary>
    Friend Overridable Function getSnapPoint(type As Long) As sVertexType
        Return Nothing
    End Function
#End Region
End Class
''' <summary>
''' Holds the vertices clicked so far for one command type, with cmdStep counting only the clicks
''' that advanced the command. size is read by the DRAWPOLY preview as a width and height.
''' </summary>
Friend Class accessory
    Friend type As Long
    Friend tempVertexList As New List(Of sVertexType)
    Friend size As New sVertexType()
    Friend offset As New sVertexType()
    Friend cmdStep As Integer = 0
    Friend name As String

    Public Sub New(_type As Long)
        type = _type
    End Sub

    ''' <summary>
    ''' With advanceOnAdd False the vertex is stored but cmdStep stays the same, so that click
    ''' cannot by itself complete the command.
    ''' </summary>
    Friend Function addVertex(vert As sVertexType, Optional advanceOnAdd As Boolean = True) As Boolean
        tempVertexList.Add(vert)
        If advanceOnAdd Then
            cmdStep += 1
        End If
        Return isCompleted()
    End Function
    Public Sub addVertex(pt As PointF)
        addVertex(New sVertexType(pt.X, pt.Y, 0), True)
    End Sub
    Public Sub addVertex(_x As Double, _y As Double)
        addVertex(New sVertexType(_x, _y, 0), True)
    End Sub
    Friend Function getAccessoryType() As Long
        Return type
    End Function

    ''' <summary>
    ''' Negates y for the drawing surface, so (3, 4) becomes (3, -4). An empty list gives an empty
    ''' array.
    ''' </summary>
    Public Function getVertexListAsPointF() As PointF()
        Dim plist(tempVertexList.Count - 1) As PointF
        For i As Integer = 0 To tempVertexList.Count - 1
            Dim p As New PointF(tempVertexList(i).x, -tempVertexList(i).y)
            plist(i) = p
        Next
        Return plist
    End Function
    Friend Function getVertexList() As List(Of sVertexType)
        Return tempVertexList
    End Function

    ''' <summary>
    ''' pos -1 means the last vertex. Nothing is removed while cmdStep is 0. If RemoveAt throws,
    ''' both the vertex and the count stay as they were. Returns the remaining cmdStep.
    ''' </summary>
    Friend Function removeVertex(Optional pos As Long = -1) As Long
        Dim position As Long
        If pos = -1 Then
            position = tempVertexList.Count - 1
        Else
            position = pos
        End If
        If (cmdStep > 0) Then
            Try
                tempVertexList.RemoveAt(position)
                cmdStep -= 1
            Catch ex As Exception

            End Try
        End If
        Return cmdStep
    End Function
    ''' <summary>
    ''' Keeps only the newest vertex and sets cmdStep to 1 so the next command continues from it. On
    ''' an empty list RemoveRange gets a count of -1 and throws, which leaves everything unchanged.
    ''' </summary>
    Friend Function repeatWithLast() As Long
        Try
            tempVertexList.RemoveRange(0, tempVertexList.Count - 1)
            cmdStep = 1
        Catch ex As Exception

        End Try

    End Function

    Friend Sub reset()
        tempVertexList.Clear()
        cmdStep = 0
    End Sub

    ''' <summary>
    ''' Line, rectangle, measure line, circle and leveler need two advancing clicks. Polygon,
    ''' circumscribed polygon and arc need one. Any other type never reports completion.
    ''' </summary>
    Friend Overridable Function isCompleted() As Boolean
        Dim completed As Boolean = False
        Select Case type
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWLINE
                If (cmdStep < 2) Then
                    Exit Select
                End If
                completed = True
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWRECT
                If (cmdStep < 2) Then
                    Exit Select
                End If
                completed = True
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWPOLY
                If (cmdStep < 1) Then
                    Exit Select
                End If
                completed = True
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWPOLY_CIRCUMSCRIBED
                If (cmdStep < 1) Then
                    Exit Select
                End If
                completed = True
            Case baseClass.cliCommandTypes.NOCOMMAND_MEASURELINE
                If (cmdStep < 2) Then
                    Exit Select
                End If
                completed = True
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWARC
                If (cmdStep < 1) Then
                    Exit Select
                End If
                completed = True
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWCIRCLE
                If (cmdStep < 2) Then
                    Exit Select
                End If
                completed = True
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWLEVELERL
                If (cmdStep < 2) Then
                    Exit Select
                End If
                completed = True
        End Select
        Return completed
    End Function
    ''' <summary>
    ''' Draws a rubber-band preview from the stored vertices to the current pointer position, with y
    ''' negated for the surface. A missing first vertex raises an index error that the Try blocks
    ''' swallow, so nothing is drawn in that case.
    ''' </summary>
    Friend Sub draw(surf As Graphics, state As baseclassDrawingUI)
        Dim curr_pos As sVertexType = New sVertexType(state.pointer.X, state.pointer.Y, 0)
        Dim redpen As New Pen(Brushes.DarkCyan, 0)
        redpen.DashStyle = Drawing2D.DashStyle.Custom
        ' Dash lengths are divided by the view scale, so in drawing units they shrink as the scale
        ' grows.
        redpen.DashPattern = New Single() {CSng(5 / state.draw_transform.scale), CSng(5 / state.draw_transform.scale)}
        Select Case type
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWLINE
                Try
                    surf.DrawLines(redpen, {tempVertexList(0).convert2screenPointF(), curr_pos.convert2screenPointF})
                Catch ex As Exception
                    'No vertex in vertexList
                End Try
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWRECT
                If cmdStep = 1 Then
                    ' Corner and size come from the first vertex and the cursor. For example,
                    ' vertex (0, 0) and cursor (4, 3) give x_start 0, y_start 0, w 4 and h 3,
                    ' drawn at (0, -3), so the rectangle spans world y 0 to 3.
                    Dim x_start As Double = Math.Min(tempVertexList(0).x, curr_pos.x)
                    Dim y_start As Double = Math.Min(tempVertexList(0).y, curr_pos.y)
                    Dim w As Double = Math.Abs(curr_pos.x - tempVertexList(0).x)
                    Dim h As Double = Math.Abs(tempVertexList(0).y - curr_pos.y)
                    Try
                        surf.DrawRectangles(redpen, {New RectangleF(x_start, -y_start - h, w, h)})
                    Catch ex As Exception
                        'No vertex in vertexList
                    End Try
                Else
                    'Do Nothing
                End If
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWPOLY
                ' The polygon preview is a box of size.x by size.y whose lower-left corner in
                ' world terms sits at the cursor.
                Dim x_start As Double = curr_pos.x
                Dim y_start As Double = curr_pos.y
                Dim w As Double = size.x
                Dim h As Double = size.y
                Try
                    surf.DrawRectangles(redpen, {New RectangleF(x_start, -y_start - h, w, h)})
                Catch ex As Exception
                    'No vertex in vertexList
                End Try
            ' The arc case has no body, so no preview is drawn for arcs.
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWARC
            Case baseClass.cliCommandTypes.NOCOMMAND_MEASURELINE
                ' Draws a polyline through all measured points, plus a segment from the last point
                ' to the cursor.
                Dim plist As PointF() = getVertexListAsPointF()
                If plist.Length > 1 Then
                    surf.DrawLines(redpen, plist)
                End If
                Try
                    surf.DrawLine(redpen, tempVertexList(tempVertexList.Count - 1).convert2screenPointF, curr_pos.convert2screenPointF)
                Catch ex As Exception
                    'No vertex in vertexList
                End Try
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWCIRCLE
                Try
                    ' Radius is the distance from the first vertex, the centre, to the cursor.
                    Dim r As Double = tempVertexList(0).distanceToVertex(curr_pos)
                    surf.DrawEllipse(redpen, New RectangleF(tempVertexList(0).x - r, -tempVertexList(0).y - r, 2 * r, 2 * r))
                Catch ex As Exception
                    'No vertex in vertexList
                End Try
            Case baseClass.cliCommandTypes.ACCESSORY_DRAWLEVELERL
                Try
                    surf.DrawLines(redpen, {tempVertexList(0).convert2screenPointF(), curr_pos.convert2screenPointF()})
                    ' A circle 5 drawing units across around the cursor marks the free end of the
                    ' line.
                    surf.DrawEllipse(redpen, New RectangleF(curr_pos.x - 2.5, -curr_pos.y - 2.5, 5, 5))
                Catch ex As Exception
                    'No vertex in vertexList
                End Try
        End Select
        redpen.Dispose()
    End Sub
End Class
End Namespace
