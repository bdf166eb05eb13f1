' Stand-in for the GMap.NET map library (namespaces GMap.NET and GMap.NET.MapProviders).
' This is NOT the real library: no registry here serves it, and its map tiles and geocoders
' come from internet servers that no machine here can reach. It holds the coordinate types,
' the access-mode setting and the map providers the program names. The providers only carry
' their name; a provider's geocoder answers that its server cannot be reached (no position),
' so a search by address leaves the map where it is. Written from the program's callers, with
' only the members they use.

Namespace GMap.NET

    ''' <summary>A geographic position in degrees.</summary>
    Public Structure PointLatLng
        Public Property Lat As Double
        Public Property Lng As Double

        Public Sub New(lat As Double, lng As Double)
            Me.Lat = lat
            Me.Lng = lng
        End Sub
    End Structure

    ''' <summary>A pixel position on the map control.</summary>
    Public Structure GPoint
        Public Property X As Long
        Public Property Y As Long

        Public Sub New(x As Long, y As Long)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure

    Public Enum AccessMode
        ServerOnly
        ServerAndCache
        CacheOnly
    End Enum

    Public Enum MouseWheelZoomType
        MousePositionAndCenter
        MousePositionWithoutCenter
        ViewCenter
    End Enum

    ''' <summary>Outcome of a geocoder search; the callers test for OK (1).</summary>
    Public Enum GeoCoderStatusCode
        ServerUnreachable = 0
        OK = 1
    End Enum

    Public Interface GeocodingProvider
        Function GetPoint(keywords As String, ByRef status As GeoCoderStatusCode) As PointLatLng?
    End Interface

    ''' <summary>Library-wide settings.</summary>
    Public Class GMaps
        Public Shared ReadOnly Property Instance As New GMaps
        Public Property Mode As AccessMode = AccessMode.ServerAndCache
    End Class

End Namespace

Namespace GMap.NET.MapProviders

    ''' <summary>A named tile and geocoding source. Offline: no tiles, and searches fail.</summary>
    Public Class GMapProvider
        Implements GeocodingProvider

        Public ReadOnly Property Name As String

        Public Sub New(name As String)
            Me.Name = name
        End Sub

        Public Function GetPoint(keywords As String, ByRef status As GeoCoderStatusCode) As PointLatLng? Implements GeocodingProvider.GetPoint
            status = GeoCoderStatusCode.ServerUnreachable
            Return Nothing
        End Function
    End Class

    Public Class GMapProviders
        Public Shared ReadOnly GoogleMap As New GMapProvider("GoogleMap")
        Public Shared ReadOnly OpenStreet4UMap As New GMapProvider("OpenStreet4UMap")

        ''' <summary>The provider of that name, or Nothing when no provider has it.</summary>
        Public Shared Function TryGetProvider(name As String) As GMapProvider
            For Each p In {GoogleMap, OpenStreet4UMap}
                If String.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase) Then Return p
            Next
            Return Nothing
        End Function
    End Class

End Namespace
