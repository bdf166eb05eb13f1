' Replacement for ObbeNiaMark2, the program family's terrain-model library (not the real library):
' map reprojection of topographic points, handed on to the ProjNET package. Sources: WGS84
' geographic (EPSG 4326, x longitude, y latitude), WGS84 UTM zones (EPSG 32601-32660 north,
' 32701-32760 south) and web mercator (EPSG 3857). The target WGS84_GlobalMappingPlane gives
' WGS84 latitude in x and longitude in y, the order in which HelixPile hands them to its map.
' Other codes are refused with NotSupportedException.
Namespace Global.ObbeNiaMark2.Projections

    Public Enum eEpsgProjectionsCodes
        WGS84_GlobalMappingPlane = 4326
    End Enum

    Public Class Reprojection
        Public Shared Function ReprojectListFromCodes(points As List(Of Entities.sTopoPoint), fromEpsg As Integer, target As eEpsgProjectionsCodes) As List(Of Entities.sTopoPoint)
            Dim source As ProjNet.CoordinateSystems.CoordinateSystem = SystemFromCode(fromEpsg)
            Dim wgs84 = ProjNet.CoordinateSystems.GeographicCoordinateSystem.WGS84
            Dim transform = New ProjNet.CoordinateSystems.Transformations.CoordinateTransformationFactory().CreateFromCoordinateSystems(source, wgs84).MathTransform
            Dim result As New List(Of Entities.sTopoPoint)
            For Each p In points
                Dim lonLat = transform.Transform(New Double() {p.X, p.Y})
                result.Add(New Entities.sTopoPoint With {.Name = p.Name, .X = lonLat(1), .Y = lonLat(0), .Z = p.Z})
            Next
            Return result
        End Function

        Private Shared Function SystemFromCode(code As Integer) As ProjNet.CoordinateSystems.CoordinateSystem
            If code = 4326 Then Return ProjNet.CoordinateSystems.GeographicCoordinateSystem.WGS84
            If code = 3857 Then Return ProjNet.CoordinateSystems.ProjectedCoordinateSystem.WebMercator
            If code >= 32601 AndAlso code <= 32660 Then Return ProjNet.CoordinateSystems.ProjectedCoordinateSystem.WGS84_UTM(code - 32600, True)
            If code >= 32701 AndAlso code <= 32760 Then Return ProjNet.CoordinateSystems.ProjectedCoordinateSystem.WGS84_UTM(code - 32700, False)
            Throw New NotSupportedException("EPSG " & code & " is not supported.")
        End Function
    End Class

End Namespace
