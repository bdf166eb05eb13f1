' Stand-in for the GMap.NET Windows Forms map control (namespaces GMap.NET.WindowsForms and
' GMap.NET.WindowsForms.Markers). This is NOT the real library: the map tiles come from the
' internet, which no machine here has, so the control draws no map. It is a plain control that
' keeps the position, zoom, provider, overlays and markers the program sets, draws each marker
' as a dot on its background, pans with the drag button and zooms with the mouse wheel, and
' raises the Control events (Paint, MouseMove) that the program's handlers use.
' FromLatLngToLocal is a real spherical Web-Mercator projection (256-pixel tiles at zoom 0),
' centred on Position; Bearing is kept but does not rotate the projection. Zoom is held
' between MinZoom and MaxZoom (0 and 24 unless the program sets them).

Namespace GMap.NET.WindowsForms

    Public Enum HelperLineOptions
        DontShow
        ShowAlways
        ShowOnModifierKey
    End Enum

    Public Enum ScaleModes
        [Integer]
        Fractional
    End Enum

    ''' <summary>A point of interest drawn on the map.</summary>
    Public MustInherit Class GMapMarker
        Public Property Position As PointLatLng
        Public Property ToolTipText As String

        Protected Sub New(position As PointLatLng)
            Me.Position = position
        End Sub

        ''' <summary>Draws the marker centred on the given pixel.</summary>
        Protected Friend MustOverride Sub Render(g As Graphics, x As Single, y As Single)
    End Class

    ''' <summary>A named layer of markers.</summary>
    Public Class GMapOverlay
        Public ReadOnly Property Id As String
        Public ReadOnly Property Markers As New List(Of GMapMarker)

        Public Sub New(id As String)
            Me.Id = id
        End Sub
    End Class

    Public Class GMapControl
        Inherits UserControl

        Private _position As PointLatLng
        Private _zoom As Double
        Private _dragFrom As Point
        Private _dragging As Boolean

        Public Property Bearing As Single
        Public Property CanDragMap As Boolean = True
        Public Property DragButton As MouseButtons = MouseButtons.Right
        Public Property EmptyTileColor As Color = Color.Navy
        Public Property GrayScaleMode As Boolean
        Public Property HelperLineOption As HelperLineOptions
        Public Property LevelsKeepInMemory As Integer
        Public Property MarkersEnabled As Boolean = True
        Public Property MaxZoom As Integer = 24
        Public Property MinZoom As Integer = 0
        Public Property MouseWheelZoomEnabled As Boolean = True
        Public Property MouseWheelZoomType As MouseWheelZoomType
        Public Property NegativeMode As Boolean
        Public Property PolygonsEnabled As Boolean
        Public Property RetryLoadTile As Integer
        Public Property RoutesEnabled As Boolean
        Public Property ScaleMode As ScaleModes
        Public Property SelectedAreaFillColor As Color
        Public Property ShowTileGridLines As Boolean
        Public Property MapProvider As MapProviders.GMapProvider
        Public ReadOnly Property Overlays As New List(Of GMapOverlay)

        Public Sub New()
            DoubleBuffered = True
        End Sub

        ''' <summary>The geographic position at the centre of the control.</summary>
        Public Property Position As PointLatLng
            Get
                Return _position
            End Get
            Set(value As PointLatLng)
                _position = value
                Invalidate()
            End Set
        End Property

        ''' <summary>The zoom level, held between MinZoom and MaxZoom.</summary>
        Public Property Zoom As Double
            Get
                Return _zoom
            End Get
            Set(value As Double)
                _zoom = Math.Max(MinZoom, Math.Min(MaxZoom, value))
                Invalidate()
            End Set
        End Property

        ''' <summary>The control pixel where a geographic position falls.</summary>
        Public Function FromLatLngToLocal(point As PointLatLng) As GPoint
            Dim cx, cy, px, py As Double
            ToWorldPixel(_position, cx, cy)
            ToWorldPixel(point, px, py)
            Return New GPoint(CLng(Math.Round(px - cx + Width / 2.0)), CLng(Math.Round(py - cy + Height / 2.0)))
        End Function

        ''' <summary>Centres the map on the place the provider's geocoder finds for the words.</summary>
        Public Function SetPositionByKeywords(keys As String) As GeoCoderStatusCode
            Dim status As GeoCoderStatusCode = GeoCoderStatusCode.ServerUnreachable
            Dim geocoder = TryCast(MapProvider, GeocodingProvider)
            If geocoder Is Nothing Then Return status
            Dim found = geocoder.GetPoint(keys, status)
            If status = GeoCoderStatusCode.OK AndAlso found.HasValue Then Position = found.Value
            Return status
        End Function

        ''' <summary>A picture of the control as it is drawn now.</summary>
        Public Function ToImage() As Image
            If Width <= 0 OrElse Height <= 0 Then Return Nothing
            Dim bmp As New Bitmap(Width, Height)
            DrawToBitmap(bmp, New Rectangle(0, 0, Width, Height))
            Return bmp
        End Function

        ' Web-Mercator world pixel of a position at the current zoom.
        Private Sub ToWorldPixel(p As PointLatLng, ByRef x As Double, ByRef y As Double)
            Dim size = 256.0 * Math.Pow(2.0, _zoom)
            Dim lat = Math.Max(-85.05112878, Math.Min(85.05112878, p.Lat)) * Math.PI / 180.0
            Dim s = Math.Sin(lat)
            x = (p.Lng + 180.0) / 360.0 * size
            y = (0.5 - Math.Log((1.0 + s) / (1.0 - s)) / (4.0 * Math.PI)) * size
        End Sub

        ' Inverse of FromLatLngToLocal, for panning and zooming at the mouse.
        Private Function FromLocalToLatLng(x As Integer, y As Integer) As PointLatLng
            Dim size = 256.0 * Math.Pow(2.0, _zoom)
            Dim cx, cy As Double
            ToWorldPixel(_position, cx, cy)
            Dim wx = cx + x - Width / 2.0
            Dim wy = cy + y - Height / 2.0
            Dim lng = wx / size * 360.0 - 180.0
            Dim lat = 90.0 - 360.0 * Math.Atan(Math.Exp((wy / size - 0.5) * 2.0 * Math.PI)) / Math.PI
            Return New PointLatLng(lat, lng)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            e.Graphics.Clear(EmptyTileColor)
            If MarkersEnabled Then
                For Each overlay In Overlays
                    For Each marker In overlay.Markers
                        Dim p = FromLatLngToLocal(marker.Position)
                        marker.Render(e.Graphics, p.X, p.Y)
                    Next
                Next
            End If
            MyBase.OnPaint(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            _dragging = CanDragMap AndAlso e.Button = DragButton
            _dragFrom = e.Location
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If _dragging Then
                Position = FromLocalToLatLng(CInt(Width / 2.0) - (e.X - _dragFrom.X), CInt(Height / 2.0) - (e.Y - _dragFrom.Y))
                _dragFrom = e.Location
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            _dragging = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            If MouseWheelZoomEnabled AndAlso e.Delta <> 0 Then
                If MouseWheelZoomType = MouseWheelZoomType.MousePositionAndCenter Then Position = FromLocalToLatLng(e.X, e.Y)
                Zoom = Math.Round(_zoom) + Math.Sign(e.Delta)
            End If
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

End Namespace

Namespace GMap.NET.WindowsForms.Markers

    Public Enum GMarkerGoogleType
        blue_small
    End Enum

    ''' <summary>A pin marker; here a small dot in its colour.</summary>
    Public Class GMarkerGoogle
        Inherits GMapMarker

        Public ReadOnly Property Type As GMarkerGoogleType

        Public Sub New(p As PointLatLng, type As GMarkerGoogleType)
            MyBase.New(p)
            Me.Type = type
        End Sub

        Protected Friend Overrides Sub Render(g As Graphics, x As Single, y As Single)
            g.FillEllipse(Brushes.Blue, x - 4, y - 4, 8, 8)
        End Sub
    End Class

End Namespace
