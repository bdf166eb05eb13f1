' Turns rows of a pile cyclic-load table into typed test records, and converts British National
' Grid eastings and northings to WGS84 latitude and longitude. In the importer,
' ExtractCyclicLoadTests reads each row's string cells by column key and passes numeric cells to
' the two nullable parse helpers, keeping only rows with a pile ID. The converter runs a fixed
' four-step chain from ConvertOSGBToWGS84: grid to Airy 1830 latitude and longitude, then
' Earth-centred Cartesian coordinates, then a seven-parameter Helmert shift, then latitude and
' longitude on the WGS84 ellipsoid. The converter holds only constants, so calls share no mutable
' state.
Imports DeepExCloud.Source.XML.Deep_XML_Serialization_Module
Imports DeepExCloud.Source.Loaders
Imports DeepExLinkCsharp.MO
Imports HelixPile.GeoserverRestClient
Imports DeepExCloud.Source.IO.Deep_CSV


Partial Module MOD_ImportDingo

    ' ===========================================
    ' ENHANCED DINGO EXCEL IMPORTER (MAIN CLASS)
    ' ===========================================
    Partial Public Class DingoExcelImporter

        ' MAPPING DINGO PILE DATA AND GEOMETRY TOOLS
        ' ----------------------------------------------------------

        Private Function ExtractCyclicLoadTests(cyclTable As DingoDataTable) As List(Of DingoCyclicLoadTestResult)
            ' Always returns a list, never Nothing; a missing or empty table yields an empty list,
            ' so callers can iterate without a null check.
            Dim results As New List(Of DingoCyclicLoadTestResult)

            If cyclTable Is Nothing OrElse cyclTable.Rows.Count = 0 Then
                Return results
            End If

            ' Each row maps column names to raw cell text; a column absent from a row leaves the
            ' matching property at its default, so rows from tables with fewer columns still load.
            For Each row As Dictionary(Of String, String) In cyclTable.Rows
                Dim cyclicTest As New DingoCyclicLoadTestResult()

                ' Use the same column names as in CYCL_SCHEMA
                If row.ContainsKey("PILE_ID") Then cyclicTest.PileId = row("PILE_ID")
                If row.ContainsKey("PTST_ID") Then cyclicTest.TestId = row("PTST_ID")
                ' Unparseable numbers come back from the helpers as Nothing rather than throwing,
                ' so a row whose CYCL_LOAD is "abc" is still kept if it has a pile ID.
                If row.ContainsKey("CYCL_CYCL") Then cyclicTest.CycleNumber = SafeParseInteger(row("CYCL_CYCL"))
                If row.ContainsKey("CYCL_LOAD") Then cyclicTest.Load = SafeParseDouble(row("CYCL_LOAD"))
                If row.ContainsKey("CYCL_SET") Then cyclicTest.Settlement = SafeParseDouble(row("CYCL_SET"))
                If row.ContainsKey("CYCL_TIME") Then cyclicTest.Time = SafeParseDouble(row("CYCL_TIME"))
                If row.ContainsKey("CYCL_REM") Then cyclicTest.Remarks = row("CYCL_REM")

                ' Only add if we have essential data
                If cyclicTest.PileId IsNot Nothing AndAlso cyclicTest.PileId <> "" Then
                    ' Only Nothing or an empty string is rejected, so a pile ID of spaces still
                    ' passes, while rows without a PILE_ID column are dropped.
                    results.Add(cyclicTest)
                End If
            Next

            Return results
        End Function

        ''' <summary>
        ''' Returns Nothing for null, empty or whitespace-only text and for anything TryParse
        ''' rejects, so a bad cell never throws; parsing follows the current culture, so the
        ''' accepted decimal and thousands separators depend on it.
        ''' </summary>
        Private Function SafeParseDouble(value As String) As Double?
            If String.IsNullOrWhiteSpace(value) Then Return Nothing

            ' TryParse handles scientific notation automatically
            Dim result As Double
            If Double.TryParse(value, result) Then
                Return result
            Else
                Return Nothing
            End If
        End Function

        ''' <summary>
        ''' Same contract as SafeParseDouble; text such as "3.0", or a value outside the Integer
        ''' range, fails TryParse and yields Nothing instead of being rounded or truncated.
        ''' </summary>
        Private Function SafeParseInteger(value As String) As Integer?
            If String.IsNullOrWhiteSpace(value) Then Return Nothing

            Dim result As Integer
            If Integer.TryParse(value, result) Then
                Return result
            Else
                Return Nothing
            End If
        End Function


    End Class

    ' ===========================================
    ' SIMPLIFIED OSGB TO WGS84 CONVERTER
    ' Using Helmert transformation
    ' ===========================================

    Public Class OSGBToWGS84PreciseConverter
        ' OSGB36 (Airy 1830) ellipsoid parameters
        Private Const a_OSGB As Double = 6377563.396  ' semi-major axis
        ''' <summary>
        ''' Eccentricity squared is recomputed from these semi-axes inside each method, rather than
        ''' stored.
        ''' </summary>
        Private Const b_OSGB As Double = 6356256.909  ' semi-minor axis

        ' WGS84 ellipsoid parameters  
        Private Const a_WGS84 As Double = 6378137.0
        Private Const b_WGS84 As Double = 6356752.314245

        ' National Grid parameters
        Private Const F0 As Double = 0.9996012717
        ''' <summary>
        ''' True origin in degrees, converted to radians where used; E0 and N0 are subtracted from
        ''' the input so that grid coordinates are measured from this origin.
        ''' </summary>
        Private Const lat0 As Double = 49.0
        Private Const lon0 As Double = -2.0
        Private Const E0 As Double = 400000
        Private Const N0 As Double = -100000

        ' Helmert transformation parameters
        Private Const tx As Double = 446.448
        ''' <summary>
        ''' s is a scale change added to 1 in HelmertTransform; rx, ry and rz enter a linearised
        ''' rotation matrix as small angles multiplying the coordinates directly.
        ''' </summary>
        Private Const ty As Double = -125.157
        Private Const tz As Double = 542.06
        Private Const s As Double = -0.0000204894
        Private ReadOnly rx As Double = 7.281901490265231E-07
        Private ReadOnly ry As Double = 1.1974897923405538E-06
        Private ReadOnly rz As Double = 4.082616008623402E-06

        ' Structure to hold lat/lon coordinates
        Public Structure Coordinate
            ''' <summary>
            ''' Both fields hold degrees, since every method that builds a Coordinate converts from
            ''' radians first.
            ''' </summary>
            Public Latitude As Double
            Public Longitude As Double

            Public Sub New(lat As Double, lon As Double)
                Latitude = lat
                Longitude = lon
            End Sub
        End Structure

        ''' <summary>
        ''' Inverts the Transverse Mercator projection on the Airy ellipsoid. It iterates latitude
        ''' until the meridional arc M matches the northing offset, then corrects latitude and
        ''' longitude with power series in E. Example: easting 400000 and northing -100000 give E =
        ''' 0 and N = 0; the loop stops after one pass with M = 0, every E term vanishes, and the
        ''' result is the origin 49, -2.
        ''' </summary>
        Private Function ConvertGridToOSGB36LatLon(easting As Double, northing As Double) As Coordinate
            ' First convert National Grid to OSGB36 lat/lon
            Dim E As Double = easting - E0
            Dim N As Double = northing - N0

            ' Ellipsoid eccentricity squared
            Dim e2 As Double = 1 - (b_OSGB * b_OSGB) / (a_OSGB * a_OSGB)

            ' Meridional arc constants
            Dim n1 As Double = (a_OSGB - b_OSGB) / (a_OSGB + b_OSGB)
            Dim n2 As Double = n1 * n1
            Dim n3 As Double = n1 * n1 * n1

            ' Iterative solution for latitude
            Dim lat0Rad As Double = lat0 * Math.PI / 180.0
            Dim lat As Double = lat0Rad
            ' M starts at zero, so the first pass moves latitude by N divided by a times F0 before
            ' any arc length is known.
            Dim M As Double

            ' Repeats until the arc length is within 0.00001 of N in grid units, with each pass
            ' adding the remaining difference scaled by a times F0.
            Do
                lat = (N - M) / (a_OSGB * F0) + lat
                Dim MA = (1 + n1 + 5.0 / 4.0 * n2 + 5.0 / 4.0 * n3)
                Dim MB = (3 * n1 + 3 * n2 + 21.0 / 8.0 * n3)
                Dim MC = (15.0 / 8.0 * n2 + 15.0 / 8.0 * n3)
                Dim MD = (35.0 / 24.0 * n3)
                M = b_OSGB * F0 * (MA * (lat - lat0Rad) - MB * Math.Sin(lat - lat0Rad) * Math.Cos(lat + lat0Rad) + MC * Math.Sin(2 * (lat - lat0Rad)) * Math.Cos(2 * (lat + lat0Rad)) - MD * Math.Sin(3 * (lat - lat0Rad)) * Math.Cos(3 * (lat + lat0Rad)))
            Loop While Math.Abs(N - M) >= 0.00001

            Dim cosLat As Double = Math.Cos(lat)
            Dim sinLat As Double = Math.Sin(lat)
            Dim tanLat As Double = Math.Tan(lat)
            Dim tanLat2 As Double = tanLat * tanLat
            Dim tanLat4 As Double = tanLat2 * tanLat2
            Dim tanLat6 As Double = tanLat4 * tanLat2

            ' nu and rho are the prime-vertical and meridional radii of curvature, scaled by F0,
            ' at the converged latitude; eta2 measures how much they differ, and every series
            ' coefficient below depends on them.
            Dim secLat As Double = 1.0 / cosLat
            Dim nu As Double = a_OSGB * F0 / Math.Sqrt(1 - e2 * sinLat * sinLat)
            Dim rho As Double = a_OSGB * F0 * (1 - e2) / Math.Pow(1 - e2 * sinLat * sinLat, 1.5)
            Dim eta2 As Double = nu / rho - 1

            ' VII to IX correct latitude with even powers of E, while X to XIIA give longitude
            ' with odd powers, so points equally east and west of the central meridian get the
            ' same latitude and mirrored longitude offsets.
            Dim VII As Double = tanLat / (2 * rho * nu)
            Dim VIII As Double = tanLat / (24 * rho * nu * nu * nu) * (5 + 3 * tanLat2 + eta2 - 9 * tanLat2 * eta2)
            Dim IX As Double = tanLat / (720 * rho * nu * nu * nu * nu * nu) * (61 + 90 * tanLat2 + 45 * tanLat4)

            Dim X As Double = secLat / nu
            Dim XI As Double = secLat / (6 * nu * nu * nu) * (nu / rho + 2 * tanLat2)
            Dim XII As Double = secLat / (120 * nu * nu * nu * nu * nu) * (5 + 28 * tanLat2 + 24 * tanLat4)
            Dim XIIA As Double = secLat / (5040 * nu * nu * nu * nu * nu * nu * nu) * (61 + 662 * tanLat2 + 1320 * tanLat4 + 720 * tanLat6)

            Dim lat_final As Double = lat - VII * E * E + VIII * E * E * E * E - IX * E * E * E * E * E * E
            Dim lon_final As Double = lon0 * Math.PI / 180.0 + X * E - XI * E * E * E + XII * E * E * E * E * E - XIIA * E * E * E * E * E * E * E

            ' Convert to degrees
            Return New Coordinate(lat_final * 180.0 / Math.PI, lon_final * 180.0 / Math.PI)
        End Function

        ''' <summary>
        ''' Takes and returns geocentric coordinates in metres, in x, y, z order; the input is
        ''' scaled and rotated, and then tx, ty and tz are added.
        ''' </summary>
        Private Function HelmertTransform(x As Double, y As Double, z As Double) As Double()
            ' Apply Helmert transformation from OSGB36 to WGS84
            Dim xNew As Double = tx + (1 + s) * x - rz * y + ry * z
            Dim yNew As Double = ty + rz * x + (1 + s) * y - rx * z
            Dim zNew As Double = tz - ry * x + rx * y + (1 + s) * z

            Return {xNew, yNew, zNew}
        End Function

        ''' <summary>
        ''' Places the point on the ellipsoid surface, since no height term is added; callers pass
        ''' the axes of the ellipsoid the latitude belongs to. Example: latitude 0 and longitude 0
        ''' give nu = a, so x = a, y = 0, z = 0.
        ''' </summary>
        Private Function ConvertLatLonToCartesian(lat As Double, lon As Double, a As Double, b As Double) As Double()
            ' Convert lat/lon to Cartesian coordinates
            Dim latRad As Double = lat * Math.PI / 180.0
            Dim lonRad As Double = lon * Math.PI / 180.0

            ' Eccentricity squared
            Dim e2 As Double = (a * a - b * b) / (a * a)

            ' Radius of curvature in the prime vertical
            Dim nu As Double = a / Math.Sqrt(1 - e2 * Math.Sin(latRad) * Math.Sin(latRad))

            ' Cartesian coordinates
            Dim x As Double = nu * Math.Cos(latRad) * Math.Cos(lonRad)
            Dim y As Double = nu * Math.Cos(latRad) * Math.Sin(lonRad)
            Dim z As Double = (1 - e2) * nu * Math.Sin(latRad)

            Return {x, y, z}
        End Function

        ''' <summary>
        ''' Longitude comes straight from Atan2, and latitude is refined by fixed-point iteration;
        ''' no height is returned, so only the horizontal position survives the datum shift.
        ''' </summary>
        Private Function ConvertCartesianToLatLon(x As Double, y As Double, z As Double, a As Double, b As Double) As Coordinate
            ' Convert Cartesian coordinates to lat/lon
            ' Eccentricity squared
            Dim e2 As Double = (a * a - b * b) / (a * a)

            ' Longitude
            Dim lon As Double = Math.Atan2(y, x)

            ' Initial latitude estimate
            Dim p As Double = Math.Sqrt(x * x + y * y)
            ' The starting estimate assumes the point lies near the surface; on the equator z = 0
            ' gives 0 here, the first refinement also gives 0, and the loop exits at once.
            Dim lat As Double = Math.Atan2(z, p * (1 - e2))

            ' Iterate for more accurate latitude
            Dim iterations As Integer = 0
            ' Stops when latitude changes by less than 1e-10 radians or after 10 updates,
            ' whichever comes first, and then returns the last value assigned.
            Do
                Dim nu As Double = a / Math.Sqrt(1 - e2 * Math.Sin(lat) * Math.Sin(lat))
                Dim latNew As Double = Math.Atan2(z + e2 * nu * Math.Sin(lat), p)

                If Math.Abs(latNew - lat) < 0.0000000001 Then
                    Exit Do
                End If

                lat = latNew
                iterations += 1
            Loop While iterations < 10

            ' Convert to degrees
            Return New Coordinate(lat * 180.0 / Math.PI, lon * 180.0 / Math.PI)
        End Function

        ''' <summary>
        ''' Public entry point; the steps must run in this order, and each uses the ellipsoid that
        ''' matches its datum: Airy for steps 1 and 2, WGS84 for step 4.
        ''' </summary>
        Public Function ConvertOSGBToWGS84(easting As Double, northing As Double) As Coordinate
            ' Step 1: Convert Grid Reference to OSGB36 lat/lon
            Dim osgb36LatLon = ConvertGridToOSGB36LatLon(easting, northing)

            ' Step 2: Convert to Cartesian coordinates on Airy 1830 ellipsoid
            Dim osgb36Cartesian = ConvertLatLonToCartesian(osgb36LatLon.Latitude, osgb36LatLon.Longitude, a_OSGB, b_OSGB)

            ' Step 3: Apply Helmert transformation
            Dim wgs84Cartesian = HelmertTransform(osgb36Cartesian(0), osgb36Cartesian(1), osgb36Cartesian(2))

            ' Step 4: Convert to lat/lon on WGS84 ellipsoid
            Dim wgs84LatLon = ConvertCartesianToLatLon(wgs84Cartesian(0), wgs84Cartesian(1), wgs84Cartesian(2), a_WGS84, b_WGS84)

            ' Heights are zero going in and dropped coming out, so the result carries only
            ' latitude and longitude in degrees.
            Return wgs84LatLon
        End Function

    End Class

End Module
