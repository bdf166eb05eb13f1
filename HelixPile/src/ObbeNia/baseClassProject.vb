Namespace ObbeNia
''' <summary>
''' An abstract drawing project that holds the entity collection, viewports and block definitions
''' keyed by name, extra layer collections, a display state and flags. Both constructors register a
''' viewport named "". draw paints the entities, then the block references resolved through their
''' definitions, then overlays, but overlays appear only while Flags.IsRendering is True.
''' getViewportBitmap turns that flag off while it draws into a bitmap, which keeps layer
''' collections and viewport frames out of the image, and then restores it.
''' </summary>
Public MustInherit Class baseClassProject
    Friend name As String = "" 'Nom du projet
    Friend Entities As New classEntitiesCollection
    Friend Viewports As New Dictionary(Of String, sViewport)
    Friend BlockDefinitions As New Dictionary(Of String, classEntitiesCollection)
    Friend LayerCollections As New List(Of classEntitiesCollection)

    Friend DisplayState As New classDisplayState
    Friend Flags As New ProjectFlags

    Public Sub New()
        addViewport(New sViewport(""))
    End Sub

    Public Sub New(_name As String)
        name = _name
        addViewport(New sViewport(""))
    End Sub

    ''' <summary>
    ''' When the name already exists, the first definition stays and b is ignored. Otherwise b's
    ''' layers are merged into the project and b is then given the project's layer list.
    ''' </summary>
    Friend Sub addBlockDefinition(a As String, ByRef b As classEntitiesCollection)
        If BlockDefinitions.ContainsKey(a) Then Exit Sub
        BlockDefinitions.Add(a, b)
        mergeLayersFromBlock(b)
        b.layers = Entities.layers
    End Sub

    ''' <summary>
    ''' Removing the old entry first lets addBlockDefinition's duplicate check pass, so the new
    ''' collection replaces the old one.
    ''' </summary>
    Friend Sub updateBlockDefinition(a As String, ByRef b As classEntitiesCollection)
        If BlockDefinitions.ContainsKey(a) Then BlockDefinitions.Remove(a)
        addBlockDefinition(a, b)
    End Sub

    Friend Sub mergeLayersFromBlock(a As classEntitiesCollection)
        For Each layer As sLayerClass In a.layers
            Entities.addLayer(layer)
        Next
    End Sub

    ''' <summary>
    ''' Dictionary.Add throws on a repeated name; the exception is swallowed, so the first viewport
    ''' registered under a name is kept.
    ''' </summary>
    Friend Sub addViewport(a As sViewport)
        Try
            Viewports.Add(a.name, a)
        Catch ex As Exception

        End Try
    End Sub

    Public Function getDrawingBoundBox() As RectangleF
        Return Entities.getBoundBox
    End Function

    ''' <summary>
    ''' BlockDefinitions.Item throws KeyNotFoundException when a reference names a block that has no
    ''' definition, and nothing here catches it.
    ''' </summary>
    Public Sub drawBlocks(ByRef surf As Graphics)
        For Each bl In Entities._blockReferences
            If Entities.shouldDraw(bl) Then
                bl.Draw(surf, DisplayState, BlockDefinitions.Item(bl.BlockName))
            End If
        Next
    End Sub

    Public Sub drawOverlays(ByRef surf As Graphics)
        If Flags.IsRendering Then
            For Each lay In LayerCollections
                lay.drawGDI(surf, DisplayState)
            Next
            For Each v In Viewports
                v.Value.Draw(surf, Entities, DisplayState.Zoom)
            Next
        End If
    End Sub

    ''' <summary>
    ''' A missing "" entry makes Item throw; the catch creates and registers one, so later calls
    ''' return that same viewport.
    ''' </summary>
    Friend Function exportViewport() As sViewport
        Dim currentVp As sViewport
        Try
            'Comparison only base on name!
            currentVp = Viewports.Item("")
        Catch ex As Exception
            currentVp = New sViewport("")
            addViewport(currentVp)
        End Try
        Return currentVp
    End Function

    ''' <summary>
    ''' After a reset only "TotalView" exists, so the next exportViewport call adds a fresh ""
    ''' viewport.
    ''' </summary>
    Friend Sub resetViewports()
        Viewports.Clear()
        Dim v2 As New sViewport("TotalView")
        addViewport(v2)
    End Sub

    ''' <summary>
    ''' Returns Nothing for an unknown name instead of throwing.
    ''' </summary>
    Friend Function getViewportByName(a As String) As sViewport
        Dim view As sViewport
        Try
            view = Viewports.Item(a)
        Catch ex As Exception
            view = Nothing
        End Try
        Return view
    End Function

    ''' <summary>
    ''' Maps the screen corners (0,0) and (ViewWidth, ViewHeight) into drawing coordinates. Origin X
    ''' comes from the first corner and origin Y from the second. The viewport is built fresh and
    ''' not registered.
    ''' </summary>
    Friend Function getCurrentViewport(drs As ProjectDrawingView) As sViewport

        Dim vp As New sViewport("")
        Dim a1 As PointF = drs.translateScreenCoord(0, 0)
        Dim a2 As PointF = drs.translateScreenCoord(drs.ViewWidth, drs.ViewHeight)

        vp.origin.x = a1.X
        vp.width = Math.Abs(a2.X - a1.X)
        vp.height = Math.Abs(a2.Y - a1.Y)
        vp.origin.y = a2.Y

        Return vp

    End Function

    ''' <summary>
    ''' Produces a bitmap b pixels wide and c high. With a Nothing viewport the bitmap is returned
    ''' undrawn. Errors raised while drawing are swallowed, and the flag is restored either way.
    ''' </summary>
    Friend Function getViewportBitmap(a As sViewport, b As Integer, c As Integer) As Bitmap

        Dim outputBmp As New Bitmap(b, c)
        Dim g As Graphics = Graphics.FromImage(outputBmp)

        Dim oldOptions = Flags.IsRendering
        Flags.IsRendering = False

        If Not IsNothing(a) Then

            Try
                Dim k As Double = a.getScale(b, c)
                g.ScaleTransform(k, k)
                Dim dx As Double = -a.origin.x - (a.width - b / k) / 11
                Dim dy As Double = a.origin.y + c / k + (a.height - c / k) / 11
                g.TranslateTransform(dx, dy, Drawing2D.MatrixOrder.Prepend)
                g.Clear(Color.White)
                Me.draw(g)
            Catch ex As Exception

            End Try


        End If

        Flags.IsRendering = oldOptions

        Return outputBmp

    End Function

    Friend Function exportViewportAsBitmap(_path As String, a As sViewport, _width As Integer, _height As Integer) As Boolean

        Dim bmp As Bitmap = getViewportBitmap(a, _width, _height)

        Dim extension As String = Microsoft.VisualBasic.Strings.Right(_path, 15).ToLower

        Select Case extension
            Case ".jpeg"
                bmp.Save(_path, System.Drawing.Imaging.ImageFormat.Jpeg)
            Case ".jpg"
                bmp.Save(_path, System.Drawing.Imaging.ImageFormat.Png)
        End Select

        Return True

    End Function


    ''' <summary>
    ''' The order sets stacking: blocks paint over entities, and overlays paint over both.
    ''' </summary>
    Public Overridable Sub draw(ByRef surf As Graphics)
        Entities.drawGDI(surf, DisplayState)
        drawBlocks(surf)
        drawOverlays(surf)
    End Sub

    ''' <summary>
    ''' Imports nothing when the file reader returns Nothing.
    ''' </summary>
    Friend Sub initLayersFromFile(oz As classEntitiesCollection, _path As String)
        Dim l As Collection = oz.importLayersFromFileToCollection(_path)
        If l IsNot Nothing Then
            oz.importLayerCollection(l, True, True)
        End If

    End Sub

    Friend Class ProjectFlags
        Friend IsReady As Boolean = True
        Friend ShowGrid As Boolean = True
        Friend ShowBlocks As Boolean = True
        Friend ShowLayers As Boolean = True
        Friend ShowOverlays As Boolean = True
        Friend ShowText As Boolean = True
        Friend ShowEntities As Boolean = False
        Friend ShowHatches As Boolean = True
        Friend ShowDimensions As Boolean = True
        Friend ShowViewports As Boolean = True
        Friend ShowAuxiliary As Boolean = True
        Friend ShowSelection As Boolean = True
        Friend IsRendering As Boolean = True
    End Class

End Class

End Namespace
