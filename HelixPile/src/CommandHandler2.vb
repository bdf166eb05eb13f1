Imports HelixPile.ObbeNia
Imports HelixPile.ObbeNia.commandParser
Imports HelixPile.ObbeNia.geometryKit

''' <summary>
''' Handles the viewport commands of a drawing project. initCommand picks a VertexCommand that
''' gathers points, and commit turns those points into the export viewport or a new viewport, then
''' ends the command.
''' </summary>
Friend Class CommandHandler2
    Inherits CommandHandler

    ' Command ids of the viewport commands (0 is no command in CommandHandler), numbered in the order initCommand takes them; ADD_VIEWPORT + 1 follows.
    Private Const sCMD_SELECT_CURRENT_VIEWPORT As Long = 1
    Private Const sCMD_SELECT_VIEWPORTS As Long = 2
    Private Const sCMD_ADD_VIEWPORT As Long = 3

    ''' <summary>
    ''' Stores the project and the view in the inherited fields, which initCommand,
    ''' doubleClickManager and commit read.
    ''' </summary>
    Public Sub New(project As DrawingProject, drawingUI As ProjectDrawingView)
        _project = project
        _drawingUI = drawingUI
    End Sub

    Public Function getDrState() As ProjectDrawingView
        Return _drawingUI
    End Function

    Public Function getProject() As DrawingProject
        Return _project
    End Function

    Public Overrides Function initCommand(_cmdString As Long) As Boolean

        Dim a = _cmdString

        ' Each known id records itself and starts a fresh VertexCommand, with 3 for selecting the
        ' current viewport and 2 for the others. An unknown id only records the id and keeps the
        ' previous _activeCommand.
        Select Case a
            Case sCMD_SELECT_CURRENT_VIEWPORT
                _currentCommandId = sCMD_SELECT_CURRENT_VIEWPORT
                _activeCommand = New VertexCommand(3)
            Case sCMD_SELECT_VIEWPORTS
                _currentCommandId = sCMD_SELECT_VIEWPORTS
                _activeCommand = New VertexCommand(2)
            Case sCMD_ADD_VIEWPORT
                _currentCommandId = sCMD_ADD_VIEWPORT
                _activeCommand = New VertexCommand(2)
            Case sCMD_ADD_VIEWPORT + 1
                _currentCommandId = sCMD_ADD_VIEWPORT + 1
                _activeCommand = New VertexCommand(2)
            Case Else
                _currentCommandId = _cmdString
        End Select
        ' The view is refreshed for every id, known or not, and True is returned in all cases.
        _drawingUI.updateView()

        Return True

    End Function

    Public Overrides Function doubleClickManager(a As Object, b As MouseEventArgs, clickingEntity As baseclassDrawingUI) As Boolean

        ' Only a middle-button double click acts here. It fits the view to the project's drawing
        ' bounds with 85 passed along, then redraws.
        If b.Button = Windows.Forms.MouseButtons.Middle Then
            clickingEntity.zoomToExtend(getProject.getDrawingBoundBox, 85)
            clickingEntity.updateView()
        End If

    End Function

    Public Overrides Function commit(Optional toolpaletteinside As Boolean = False) As Boolean

        ' The base commit runs first, and only then is the vertex list read.
        MyBase.commit(toolpaletteinside)

        Select Case _currentCommandId
            Case sCMD_SELECT_CURRENT_VIEWPORT
                ' Two points are needed here. With fewer, the export viewport keeps its old extent
                ' but the command still exits.
                If _activeCommand.getVertexList.Count > 1 Then
                    _project.exportViewport.setViewportByPoints(_activeCommand.getVertexList.Item(0), _activeCommand.getVertexList.Item(1))
                    _project.exportViewport.color = 42
                    _project.exportViewport.displayFilled = True
                End If
                exitCommand(False)
            Case sCMD_SELECT_VIEWPORTS
                ' The first point is the position, and the anchor's x and y are passed as the
                ' size.
                _project.exportViewport.setViewportByPointAndSize(_activeCommand.getVertexList.Item(0),
                                                               _activeCommand._anchor.x,
                                                               _activeCommand._anchor.y)
                _project.exportViewport.color = 42
                _project.exportViewport.displayFilled = True
                exitCommand(False)
            Case sCMD_ADD_VIEWPORT
                Dim v1 As New sViewport(_activeCommand.name)
                v1.setViewportByPointAndSize(_activeCommand.getVertexList.Item(0),
                                                               _activeCommand._anchor.x,
                                                               _activeCommand._anchor.y)
                ' Int(Rnd() * 12) gives a whole number from 0 to 11, which is stored as text.
                v1.color = CStr(Int(Rnd() * 12) + 0)
                v1.displayFilled = True
                v1.exportableAsLayout = True
                _project.Viewports.Add(v1.name, v1)
                exitCommand(False)
            ' The id after ADD_VIEWPORT exits without changing the project.
            Case sCMD_ADD_VIEWPORT + 1
                exitCommand(False)
        End Select

        Return True

    End Function

End Class
