' Holds the view's zoom level and limits, zoom step, frame interval and interaction flags as plain
' fields for other code to read and update.
Namespace ObbeNia
    Public Class classDisplayState
        Friend ZoomMax As Double
        Friend ZoomMin As Double
        Friend Zoom As Double = BinaryResources.GetDouble(9)
        Friend IsDragging As Boolean = True
        Friend IsSelecting As Boolean = True
        ''' <summary>
        ''' Nothing gives the default Date value, earlier than any real update.
        ''' </summary>
        Friend LastUpdate As Date = Nothing
        Friend ZoomStep As Double = BinaryResources.GetDouble(8)
        Friend IsDirty As Boolean = True
        Friend FrameInterval As Double = BinaryResources.GetDouble(60)

        Friend PrimaryTag As Object = BinaryResources.GetInt(3)
        Friend SecondaryTag As Object = BinaryResources.GetInt(3)
        Friend ShowGrid As Boolean = False
        Public Sub New()
            setZoomBounds(BinaryResources.GetDouble(16), BinaryResources.GetDouble(359))
        End Sub
        ''' <summary>
        ''' Stores the limits as given, without ordering them or clamping Zoom.
        ''' </summary>
        Friend Sub setZoomBounds(ByVal minZoom As Double, ByVal maxZoom As Double)
            ZoomMin = minZoom
            ZoomMax = maxZoom
        End Sub
    End Class
End Namespace
