' Routes mouse clicks on a drawing view into a command state machine: a nonzero _currentCommandId
' means a command is active, and clicks then feed vertices to _activeCommand until it reports
' completion and nextstep commits. initCommand starts a command, exitCommand ends it and remembers
' it for repeatLastCommand, and commit reports the outcome through the ResultBroadcast event as
' ResultEventArgs. The overridable hooks here do little on their own, so subclasses supply the
' command, snap and double-click behaviour. Pointer snap state is shared with the drawing UI
' through getPointer.
Imports HelixPile.ObbeNia

Class CommandHandler
    Friend _argumentHistory As New List(Of String)
    Friend _project As baseClassProject
    Friend _drawingUI As baseclassDrawingUI
    Friend _commitOnRightClick As Boolean = BinaryResources.GetInt(1) <> 0
    Friend _advanceVertexCount As Boolean = BinaryResources.GetInt(0) <> 0
    ''' <summary>
    ''' Set from _currentCommandId by exitCommand, so repeatLastCommand restarts whichever command
    ''' was active when the last one ended.
    ''' </summary>
    Friend _lastCommandId As Integer = BinaryResources.GetInt(1)
    Friend _currentCommandId As Integer = BinaryResources.GetInt(1)
    Friend _activeCommand As VertexCommand
    Friend _eventSender As Object
    Public Event ResultBroadcast As EventHandler


    Sub New()
    End Sub

    Sub New(project As DrawingProject, drawing As baseclassDrawingUI)
        _project = project
        _drawingUI = drawing

    End Sub


    ''' <summary>
    ''' All pointer state (widget, snap kind, snap flag and coordinates) is read and written through
    ''' this, so an override redirects every use in this class.
    ''' </summary>
    Overridable Function getPointer() As sPointerType
        Return _drawingUI.Pointer
    End Function

    Friend Function getLastCommand() As Long
        Return _lastCommandId
    End Function
    Function tokenize(ByVal res As String) As String()
        Dim separators(BinaryResources.GetInt(3) - 1) As Char
        separators(BinaryResources.GetInt(1)) = ChrW(BinaryResources.GetInt(77))
        separators(BinaryResources.GetInt(0)) = ChrW(BinaryResources.GetInt(259))
        Return res.Split(separators, CType(BinaryResources.GetInt(0), StringSplitOptions))

    End Function
    ''' <summary>
    ''' Restarts by id only, through initCommand.
    ''' </summary>
    Sub repeatLastCommand()
        initCommand(_lastCommandId)
    End Sub

    ''' <summary>
    ''' Always stores the current id as the last command and resets the active command;
    ''' keepAccessory skips restoring the id, command, click flags and pointer widget to the values
    ''' the field initializers use, but the snap flag is reset either way.
    ''' </summary>
    Sub exitCommand(Optional keepAccessory As Boolean = False)
        _lastCommandId = _currentCommandId
        If Not IsNothing(_activeCommand) Then
            _activeCommand.reset()

        End If
        If Not keepAccessory Then
            _currentCommandId = BinaryResources.GetInt(1)
            _activeCommand = Nothing
            _commitOnRightClick = BinaryResources.GetInt(1) <> 0
            _advanceVertexCount = BinaryResources.GetInt(0) <> 0
            getPointer()._widget = BinaryResources.GetInt(0)
            getPointer()._snapKind = BinaryResources.GetInt(1)
        End If

        getPointer()._hasSnap = BinaryResources.GetInt(1) <> 0

    End Sub

    ''' <summary>
    ''' Uses the snap point in place of the raw mouse position when the pointer has one. The return
    ''' value starts at one value and is switched to the other whenever the click is consumed.
    ''' </summary>
    Function clickManager(sender As Object, e As System.Windows.Forms.MouseEventArgs, drawing As baseclassDrawingUI, doubleclick As Boolean) As Boolean
        clickManager = BinaryResources.GetInt(1) <> 0

        Dim mousePos As PointF = drawing.translateScreenCoord(e.X, e.Y)
        Dim p As sVertexType
        If getPointer()._hasSnap Then
            p = New sVertexType(getPointer()._snapX, getPointer()._snapY, BinaryResources.GetDouble(8))
        Else
            p = New sVertexType(mousePos.X, mousePos.Y, BinaryResources.GetDouble(8))
        End If

        If doubleclick = True Then
            ' A double-click that the hook handles skips all single-click handling through the
            ' jump to eee.
            If doubleClickManager(sender, e, drawing) = True Then
                clickManager = BinaryResources.GetInt(0) <> 0
                GoTo eee
            End If
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If inCommand() Then
                ' Each left click adds one vertex; only when addVertex reports the command has
                ' enough input does nextstep run.
                If _activeCommand.addVertex(p, _advanceVertexCount) = True Then
                    nextstep(BinaryResources.GetInt(0) <> 0)
                    clickManager = BinaryResources.GetInt(0) <> 0
                End If

            Else
                If noCommandClickManager(sender, e, drawing) = True Then clickManager = BinaryResources.GetInt(0) <> 0
            End If

        End If

        If e.Button = Windows.Forms.MouseButtons.Right Then
            If Not inCommand() Then
                contextMenuShow()

            Else
                ' While a command is active, a right click either commits it or exits it while
                ' keeping accessory state, depending on _commitOnRightClick.
                If _commitOnRightClick = True Then
                    commit(BinaryResources.GetInt(1) <> 0)
                Else
                    exitCommand(BinaryResources.GetInt(1) <> 0)

                End If
                clickManager = BinaryResources.GetInt(0) <> 0
            End If
        End If

eee:
    End Function

    Friend Function inCommand() As Boolean

        ' The Integer id converts to Boolean, so any nonzero id counts as an active command.
        If _currentCommandId Then

            inCommand = BinaryResources.GetInt(0) <> 0
        Else
            inCommand = BinaryResources.GetInt(1) <> 0

        End If

    End Function
    Friend Sub contextMenuShow()

        _drawingUI.contextMenuShow()
    End Sub
    Overridable Sub drawAuxObjects(ByVal g As Graphics)

        ' Refreshes the snap point before anything is drawn, so the pointer drawn last reflects
        ' the current snap kind and sits on top of the command's preview.
        getPointer.setSnapPoint(getSnapPoint(getPointer()._snapKind))
        If Not IsNothing(_activeCommand) Then
            _activeCommand.draw(g, _drawingUI)

        End If
        getPointer.draw(g)

    End Sub

    ''' <summary>
    ''' An empty string falls through without a Return, so the function yields the Boolean default
    ''' False.
    ''' </summary>
    Overridable Function dispatcher(ByVal s As String) As Boolean


        If s <> "" Then

            Return BinaryResources.GetInt(0) <> 0
        End If

    End Function


    ''' <summary>
    ''' Only records the id and refreshes the view; no _activeCommand is created here.
    ''' </summary>
    Overridable Function initCommand(ByVal command As Long) As Boolean

        _currentCommandId = command

        _drawingUI.updateView()
        Return BinaryResources.GetInt(0) <> 0
    End Function

    Overridable Function doubleClickManager(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, drawing As baseclassDrawingUI) As Boolean
        doubleClickManager = BinaryResources.GetInt(1) <> 0
    End Function

    Overridable Function noCommandClickManager(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs, drawing As baseclassDrawingUI) As Boolean

        Return BinaryResources.GetInt(1) <> 0
    End Function

    ''' <summary>
    ''' By default one step finishes the command, so advancing is the same as committing.
    ''' </summary>
    Overridable Function nextstep(Optional force As Boolean = False) As Boolean

        Return commit(force)
    End Function

    ''' <summary>
    ''' Reports the current command id as the result code through ResultBroadcast.
    ''' </summary>
    Overridable Function commit(Optional force As Boolean = False) As Boolean

        broadcastResult(_currentCommandId, TextDecoder.Decode("", 59507), BinaryResources.GetInt(0) <> 0)
        Return BinaryResources.GetInt(0) <> 0
    End Function

    ''' <summary>
    ''' The base class offers no snap point for any snap kind; overrides supply one per kind.
    ''' </summary>
    Friend Overridable Function getSnapPoint(command As Long) As sVertexType

        Return Nothing
    End Function

    Private Sub OnReceive(e As EventArgs)
        RaiseEvent ResultBroadcast(Me, e)
    End Sub

    Overridable Function broadcastResult(code As Integer, text As String, flag As Boolean) As Boolean
        Dim args As New ResultEventArgs() With {.ResultCode = code, .ResultText = text, .ResultFlag = flag}
        RaiseEvent ResultBroadcast(_eventSender, args)
    End Function

    ''' <summary>
    ''' Carries the code, text and flag passed to broadcastResult to ResultBroadcast handlers.
    ''' </summary>
    Public Class ResultEventArgs
        Inherits EventArgs

        Public Property ResultCode As Integer
        Public Property ResultText As String
        Public Property ResultFlag As Boolean
    End Class

End Class
