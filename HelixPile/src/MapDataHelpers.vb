''' <summary>
''' Holds the geographic reference of a project map and converts between latitude/longitude, Web
''' Mercator world coordinates, screen pixels and ground distances. MapData keeps an address, a
''' reference latitude, longitude, zoom and rotation, and the matching drawing coordinates
''' RefX/RefY. URL building, image drawing and pixel conversion all read these fields, so ReadXML,
''' ResolveGoogleMapURL or SetCenterOfScreenLatLong must set them first. Files live under the shared
''' BasePath: a settings XML, a temporary map image and a one-line key file. Several shared methods
''' switch between a metric scale and a feet-based scale on gu.UnitSystem = 1. MapAddress is a
''' separate address record with its own XML round trip.
''' </summary>
Friend Module MapDataHelpers

    ''' <summary>
    ''' Georeference of the project map. Any modification should be done carefully.
    ''' </summary>
    ''' <remarks>
    ''' Map Center .. the map exists for that specific scheme</remarks>
    Public Class MapData

        ''' <summary>
        ''' Folder prefix for every file this class touches. It is joined by plain concatenation, so
        ''' it must end with a path separator.
        ''' </summary>
        Public Shared BasePath As String

        ''' <summary>
        ''' Address parts used by the two query-string builders and stored in XML. They start empty
        ''' so the builders can compare them with String.Empty without a null check.
        ''' </summary>
        Public Address As String = String.Empty
        Public Street As String = String.Empty
        Public City As String = String.Empty
        Public State As String = String.Empty
        Public zipCode As String = String.Empty
        Public Country As String = String.Empty
        Public QueryAddress As String = String.Empty

        ''' <summary>
        ''' RefTheta is a rotation in degrees: it is rounded to whole degrees in URLs and passed to
        ''' Matrix.RotateAt. RefLatitude and RefLongitude are the geographic point that matches
        ''' RefX/RefY. RefZoomLevel is the zoom used for pixel scales and in GetLatLongFromPixel.
        ''' RefZm is the value written before "m" in the URLs.
        ''' </summary>
        Public RefTheta, RefLongitude, RefLatitude, RefZoomLevel, RefZm As Double

        ''' <summary>
        ''' Set to "road" by the constructor and round-tripped through XML, but CopyTo does not copy
        ''' it.
        ''' </summary>
        Public MapType As String
        ''' <summary>
        ''' Holds one of the Source constants below. In this class it is only copied and serialized.
        ''' </summary>
        Public MapSourceType As Integer

        Public Const SourceNone As Integer = 0
        Public Const SourceLocal As Integer = 1
        Public Const SourceRemote As Integer = 2

        ''' <summary>
        ''' THIS is the only thing that goes to the User Control for a GMAP or 2D View </summary>
        Public MapProvider As String = "Microsoft Bing"
        ''' <summary>
        ''' Serialized under the element name GeoMapUsesERM, not under its own name.
        ''' </summary>
        Public IsEnabled As Boolean

        ''' <summary>
        ''' WriteImage saves MapImage only when this is True. CopyTo does not copy it.
        ''' </summary>
        Public MapExists As Boolean

        Public HasRefCoord As Boolean

        ''' <summary>
        ''' Drawing coordinates of the reference point, in the same units as GraphSettings
        ''' Xmin/Ymax. DrawImageWithGeoref centres the image here, and SetCenterOfScreenLatLong
        ''' measures offsets from it.
        ''' </summary>
        Public RefX, RefY As Double

        ''' <summary>
        ''' Source for the shorter DrawImageWithGeoref overload, which draws a clone of it. It is
        ''' not serialized.
        ''' </summary>
        Public MapImage As System.Drawing.Bitmap

        Public UsePaidGoogleKey As Boolean

        ''' <summary>
        ''' Stored as WidthMap and HeightMap in XML. In this class these sizes are only copied and
        ''' serialized.
        ''' </summary>
        Public MapGetWidth As Integer = 65


        Public MapGetHeight As Integer = 65


        ''' <summary>
        ''' Side length of the Mercator world square used by LatLngToXY and by the final XYToLngLat
        ''' call in GetLatLongFromPixel. With 256, longitude 0 maps to world X 128.
        ''' </summary>
        Public WorldSize As Double = 256

        Public EPSGCODE As String = ""
        Public Remarks As String = ""

        ' Internal temporary map file name
        Public Shared MapFileName As String = "tmpGoogleMap.bmp"


        ''' <summary>
        ''' Only MapType is set here; every other field keeps its declared default.
        ''' </summary>
        Public Sub New()

            MapType = "road"

        End Sub

        ''' <summary>
        ''' Copies the address, reference point, source, provider and size fields into M. MapType,
        ''' RefZoomLevel, MapExists, MapImage, WorldSize and Remarks are left as they already are in
        ''' M.
        ''' </summary>
        Public Sub CopyTo(ByRef M As MapData)

            M.Address = Me.Address
            M.Street = Me.Street
            M.City = Me.City
            M.State = Me.State
            M.zipCode = Me.zipCode
            M.Country = Me.Country

            M.QueryAddress = Me.QueryAddress
            M.RefTheta = Me.RefTheta
            M.RefLatitude = Me.RefLatitude
            M.RefLongitude = Me.RefLongitude
            M.RefTheta = Me.RefTheta
            M.HasRefCoord = Me.HasRefCoord
            M.RefX = Me.RefX
            M.RefY = Me.RefY
            M.RefZm = Me.RefZm
            M.MapSourceType = Me.MapSourceType
            M.IsEnabled = Me.IsEnabled

            M.MapGetHeight = Me.MapGetHeight
            M.MapGetWidth = Me.MapGetWidth

            M.UsePaidGoogleKey = Me.UsePaidGoogleKey

            M.MapProvider = Me.MapProvider

            M.EPSGCODE = Me.EPSGCODE


        End Sub


        ''' <summary>
        ''' Joins the non-empty address parts with '+' in street, city, state, zip, country order
        ''' and turns spaces inside each part into '+'. Street "1 Main St" with City "Town" gives
        ''' "1+Main+St+Town+" before the trailing trim.
        ''' </summary>
        Public Function SetGoogleMapQueryString() As String

            Dim s As String = ""

            If Street <> String.Empty Then
                Dim st = Street.Replace(" ", "+")
                s = s + st + "+"
            End If
            If City <> String.Empty Then
                Dim sc = City.Replace(" ", "+")
                s = s + sc + "+"
            End If
            If State <> String.Empty Then
                Dim ss = State.Replace(" ", "+")
                s = s + ss + "+"
            End If
            If zipCode <> String.Empty Then
                Dim sz = zipCode.Replace(" ", "+")
                s = s + sz + "+"
            End If
            If Country <> String.Empty Then
                Dim sg = Country.Replace(" ", "+")
                s = s + sg + "+"
            End If

            If s.EndsWith("+") Then
                s = s.Substring(0, s.Length - 2)
            End If

            Return s

        End Function


        ''' <summary>
        ''' Same order and '+' separators as SetGoogleMapQueryString, but spaces inside each part
        ''' are kept.
        ''' </summary>
        Public Function SetGMAPkeywordSearch() As String

            Dim s As String = ""

            If Street <> String.Empty Then
                Dim ss = Street
                s = s + Street + "+"
            End If

            If City <> String.Empty Then
                Dim sc = City
                s = s + sc + "+"
            End If

            If State <> String.Empty Then
                Dim ss = State
                s = s + ss + "+"
            End If

            If zipCode <> String.Empty Then
                Dim sz = zipCode
                s = s + sz + "+"
            End If


            If Country <> String.Empty Then
                Dim sg = Country
                s = s + sg + "+"
            End If

            If s.EndsWith("+") Then

                s = s.Substring(0, s.Length - 2)

            End If


            Return s


        End Function

        Public Sub DrawOnWebForm(ByRef Web As System.Windows.Forms.WebBrowserBase)

            Dim g As Graphics = Web.CreateGraphics


        End Sub

        ''' <summary>
        ''' This is only used  by some internal procedure
        ''' </summary>
        ''' <returns></returns>
        Function GoTo3DgoogleMapCoord() As String

            ' Starts from a fixed template and appends the current reference values. Latitude and
            ' longitude are rounded to 7 decimals.
            GoTo3DgoogleMapCoord = "https://www.google.com/maps/place/CENTER/@ZeLatitude,ZeLongitude,ZeZoomm,202a,15.1y/data=!4m5!3m4!1s0x0:0x0!8m2!3dZeLatitude!4dZeLongitude"

            ' A rotation that rounds to 0 degrees gives the flat form: RefZm to one decimal
            ' followed by "m". Any other rotation gives the tilted form, with a derived altitude,
            ' a fixed 90 and the rounded rotation.
            If Math.Round(RefTheta, 0) = 0 Then

                GoTo3DgoogleMapCoord = GoTo3DgoogleMapCoord & Math.Round(RefLatitude, 7) & "," & Math.Round(RefLongitude, 7) & "," & Math.Round(RefZm, 1) & "m/data=%213m1%214b1"

            Else

                ' Linear map from RefZm to the altitude value. RefZm 10 gives 1500·10 − 5000 =
                ' 10000, written as "10000a".
                Dim ZoomFactor As Double = 1500 * RefZm - 5000

                GoTo3DgoogleMapCoord = GoTo3DgoogleMapCoord & Math.Round(RefLatitude, 7) & "," & Math.Round(RefLongitude, 7) & "," & Math.Round(ZoomFactor, 0) & "a,90y," & Math.Round(RefTheta, 0) & "t/data=%213m1%214b1"

            End If


        End Function


        Function Query2Dbase() As String

            ' Appends latitude and longitude to 7 decimals and RefZm rounded to an integer with an
            ' "m" suffix. RefTheta plays no part here.
            Query2Dbase = "https://www.google.com/maps/@ZeLatitude,ZeLongitude,ZeZoomm"

            Query2Dbase = Query2Dbase & Math.Round(RefLatitude, 7) & "," & Math.Round(RefLongitude, 7) & "," & Math.Round(RefZm, 0) & "m"

            Return Query2Dbase

        End Function


        ''' <summary>
        ''' Returns the distance to bottom of the screen in meters
        ''' </summary>
        ''' <param name="PixelScale"></param>
        ''' <param name="gu"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Shared Function ReturnElevationMeters(ByRef PixelScale As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double

            Dim ElevationScreen As Double

            ' The constant is divided by the pixel scale and tripled. When UnitSystem is not 1,
            ' the scale is first multiplied by 0.3048. PixelScale 2 gives 232/2·3 = 348 with
            ' UnitSystem 1 and 232/(2·0.3048)·3 ≈ 1141.7 otherwise. A zero PixelScale gives
            ' infinity, not an exception.
            If gu.UnitSystem = 1 Then

                ElevationScreen = 232 / PixelScale

                ElevationScreen *= 3

            Else

                ElevationScreen = 232 / (PixelScale * 0.3048)

                ElevationScreen *= 3

            End If

            Return ElevationScreen

        End Function

        Shared Function EarthRadius(ByRef LatitudeDegrees As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double

            ' Computes the geocentric radius of the WGS 84 ellipsoid at the given latitude from
            ' the equatorial radius a and the polar radius b. The result equals a at the equator
            ' and b at the poles.
            Dim LatitudeRadians As Double = GeometryHelpers.ToRadians(LatitudeDegrees)  'to radians

            Dim a As Double = 6378137 'WGS 84
            Dim b As Double = 6356752.3142 'WGS 84
            Dim r As Double = Math.Sqrt((Math.Pow(Math.Pow(a, 2) * Math.Cos(LatitudeRadians), 2) + Math.Pow(Math.Pow(b, 2) * Math.Sin(LatitudeRadians), 2)) / (Math.Pow(a * Math.Cos(LatitudeRadians), 2) + Math.Pow(b * Math.Sin(LatitudeRadians), 2)))

            ' With UnitSystem 1, the meter result is multiplied by 3.2808, so callers get the
            ' radius in feet.
            If gu.UnitSystem = 1 Then
                r *= 3.2808
            End If

            Return r

        End Function


        Shared Function MapAngleDiffDegLong(ByRef LatitudeCenter As Double, ByRef Deltax As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double

            ' Radius of the parallel at this latitude: the ellipsoid radius times cos(latitude).
            ' It shrinks toward zero at the poles.
            Dim r As Double = EarthRadius(LatitudeCenter, gu) * Math.Cos(GeometryHelpers.ToRadians(LatitudeCenter))

            ' Deltax is treated as an arc along that parallel, so degrees = Deltax·360/(2πr). At
            ' the equator in meters, 1000 gives about 0.008983 degrees.
            Return Deltax * 360 / (2 * Math.PI * r)

        End Function


        Shared Function MapAngleDiffDegLat(ByRef LatitudeCenter As Double, ByRef Deltay As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double

            Dim r As Double = EarthRadius(LatitudeCenter, gu)

            ' Same arc-to-degree conversion, but along a meridian with the full radius, so a
            ' north–south offset needs no cosine factor.
            Return Deltay * 360 / (2 * Math.PI * r)

        End Function


        ''' <summary>
        ''' Finds the geographic point under screen pixel (xi, yi) and stores it in this object's
        ''' RefLatitude and RefLongitude. Geomap's reference point serves as the anchor.
        ''' </summary>
        Public Sub SetCenterOfScreenLatLong(ByRef xi As Integer, ByRef yi As Integer, ByRef SRw As GraphDrawing2.GraphSettings, ByRef w As Integer, ByRef h As Integer, ByRef pixFact As Double, ByRef Geomap As MapData, ByRef gu As ProjectInfoHelper.ProjectInfo2)

            ' X is Xmin plus the pixel distance from xi to the screen's horizontal centre, divided
            ' by pixFact pixels per unit. With w = 800, xi = 0 and pixFact = 2, X is Xmin + 200.
            Dim WndXmin As Double = SRw.Xmin + (w / 2 - xi) / pixFact
            Dim WndYmax As Double = SRw.Ymax - (h / 2 - yi) / pixFact

            'distance in angles to the center of the map ..

            Dim DiffLongfromRef As Double = WndXmin - Geomap.RefX
            ' Offsets from the reference point in drawing units. The next two calls turn them into
            ' degree differences at the reference latitude.
            Dim DiffLatfromRef As Double = WndYmax - Geomap.RefY

            'difference in angles between the centers
            Dim DeltaAngY As Double = MapAngleDiffDegLat(Geomap.RefLatitude, DiffLatfromRef, gu)
            Dim DeltaAngX As Double = MapAngleDiffDegLong(Geomap.RefLatitude, DiffLongfromRef, gu)

            ' Rounded to 7 decimals, the same precision the URL builders write.
            Me.RefLatitude = Math.Round(Geomap.RefLatitude + DeltaAngY, 7)
            Me.RefLongitude = Math.Round(Geomap.RefLongitude + DeltaAngX, 7)

        End Sub


        ''' <summary>
        ''' Creates a WebBrowser of MapW × MapH that is not placed on any form and navigates it to
        ''' the address from GoTo3DgoogleMapCoord. It then copies the screen pixels at the control's
        ''' screen position into a new bitmap of the same size. The caller owns the returned bitmap.
        ''' </summary>
        Function GetImage(ByRef MapW As Integer, ByRef MapH As Integer) As System.Drawing.Bitmap

            Dim Web As New System.Windows.Forms.WebBrowser
            Web.Height = MapH
            Web.Width = MapW
            Web.ScrollBarsEnabled = True
            Dim AddressGetImage As String = GoTo3DgoogleMapCoord()
            Web.Navigate(AddressGetImage)

            'This is the variable we return

            Dim myBitMap As New System.Drawing.Bitmap(MapW, MapH)

            Dim bounds As New System.Drawing.Rectangle(1, 1, MapW, MapH)
            Dim graph As Graphics = System.Drawing.Graphics.FromImage(myBitMap)

            graph.CopyFromScreen(Web.PointToScreen(New System.Drawing.Point(1, 1)), New System.Drawing.Point(1, 1), New System.Drawing.Size(Web.Width, Web.Height))
            graph.Dispose()

            Return myBitMap

        End Function

        ''' <summary>
        ''' Draws only when the temporary map file exists under BasePath. The image drawn is a clone
        ''' of MapImage, not the file's contents.
        ''' </summary>
        Public Sub DrawImageWithGeoref(ByRef g As System.Drawing.Graphics, ByRef OrigX As Integer, ByRef OrigY As Integer, ByRef SRW As GraphDrawing2.GraphSettings, ByRef w As Integer, ByRef h As Integer, ByRef gu As ProjectInfoHelper.ProjectInfo2)

            Dim AddressMapImage As String = BasePath & MapFileName

            If My.Computer.FileSystem.FileExists(AddressMapImage) Then

                DrawImageWithGeoref(g, OrigX, OrigY, SRW, w, h, gu, Me.MapImage.Clone)

            End If

        End Sub

        ''' <summary>
        ''' DRAW THE GMAP ON ANOTHER GRAPHICS</summary>
        ''' <param name="g">Drawing surface - for example in a Form Press Event</param>
        ''' <param name="OrigX">Origin where we want the GMAP to start (Usually 0)</param>
        ''' <param name="OrigY">Origin where we want the GMAP to start (Usually 0)</param>
        ''' <param name="SRW">Rectangle of the Screen</param>
        ''' <param name="w">Width of the screen in pixels</param>
        ''' <param name="h">Height of the screen in pixels</param>
        ''' <param name="gu">Units System</param>
        ''' <remarks></remarks>
        Public Sub DrawImageWithGeoref(ByRef g As System.Drawing.Graphics, ByRef OrigX As Integer, ByRef OrigY As Integer, ByRef SRW As GraphDrawing2.GraphSettings, ByRef w As Integer, ByRef h As Integer, ByRef gu As ProjectInfoHelper.ProjectInfo2, ByRef GeoMapImage As System.Drawing.Bitmap)

            ' A null bitmap draws nothing.
            Dim img As System.Drawing.Bitmap = GeoMapImage

            If Not IsNothing(img) Then

                Dim compensateAngle As Double = RefTheta * Math.PI / 180
                Dim ScaleProduce As Double = 1

                ' ScaleProduce is ground length per image pixel at RefZoomLevel and RefLatitude.
                ' The feet or meters function is chosen by UnitSystem.
                If gu.UnitSystem = 1 Then
                    ScaleProduce = HelixPile.APIGoogle.GetPixelFeetPerPixel(RefZoomLevel, RefLatitude)
                Else
                    ScaleProduce = HelixPile.APIGoogle.GetPixelMetersPerPixel(RefZoomLevel, RefLatitude)
                End If

                If ScaleProduce = 0 Then
                    ScaleProduce = ScaleProduce
                End If

                ' ScaleProduce is the "Google factor of pixel Scale" 

                Dim FactorRelativeScaleW As Double = SRW.XScale / (1 / ScaleProduce)
                ' Screen pixels per image pixel: XScale divided by 1/ScaleProduce, which equals
                ' XScale·ScaleProduce. XScale 2 and ScaleProduce 0.5 give 1, so the image is drawn
                ' at its own size.
                Dim FactorRelativeScaleH As Double = SRW.YScale / (1 / ScaleProduce)

                'Here is the beauty of it
                'It draws better with the half image at the very origin

                Dim tm As New System.Drawing.Drawing2D.Matrix

                ' the center of image in screen pixels ...

                Dim WidthImageCenter As Double = img.Width / 2
                Dim HeightImageCenter As Double = img.Height / 2

                ' Top-left screen position that puts the image centre on the reference point: the
                ' screen position of RefX/RefY minus half the scaled image size. With OrigX 0,
                ' RefX − Xmin = 100, XScale 2, factor 1 and a 640-pixel-wide image, this gives 200
                ' − 320 = −120.
                Dim OrigXImg As Integer = OrigX + (RefX - SRW.Xmin) * SRW.XScale - FactorRelativeScaleW * img.Width / 2
                Dim OrigYImg As Integer = OrigY + (SRW.Ymax - RefY) * SRW.YScale - FactorRelativeScaleH * img.Height / 2

                ' The caller's transform is saved here and restored after drawing, so later
                ' drawing on g is not affected.
                Dim mTemp As System.Drawing.Drawing2D.Matrix = g.Transform

                ' The order matters. The image is rotated about its centre in image pixels
                ' (RotateAt takes degrees), then scaled, then translated. Each step is appended,
                ' so it applies after the one before. Swapping rotation and scaling gives a
                ' different result when the two factors differ.
                tm.RotateAt(-RefTheta, New System.Drawing.Point(WidthImageCenter, HeightImageCenter), System.Drawing.Drawing2D.MatrixOrder.Append)
                tm.Scale(FactorRelativeScaleW, FactorRelativeScaleH, System.Drawing.Drawing2D.MatrixOrder.Append)
                tm.Translate(OrigXImg, OrigYImg, System.Drawing.Drawing2D.MatrixOrder.Append)

                g.Transform = tm
                g.DrawImage(img, 0, 0)

                g.Transform = mTemp

            End If


        End Sub


        ''' <summary>
        ''' Picks the feet or meters per-pixel function by UnitSystem, the same way
        ''' DrawImageWithGeoref does, but for any zoom level.
        ''' </summary>
        Shared Function GetPixelScale(ByVal zoomlevel2Double As Double, ByRef RefLatitude As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double

            If gu.UnitSystem = 1 Then
                GetPixelScale = HelixPile.APIGoogle.GetPixelFeetPerPixel(zoomlevel2Double, RefLatitude)
            Else
                GetPixelScale = HelixPile.APIGoogle.GetPixelMetersPerPixel(zoomlevel2Double, RefLatitude)
            End If

        End Function

        ''' <summary>
        ''' Errors are swallowed, so a missing or locked file is not reported.
        ''' </summary>
        Public Sub DeleteTemporaryMapFile()

            Try
                My.Computer.FileSystem.DeleteFile(BasePath & MapFileName)
            Catch ex As Exception

            End Try
        End Sub

        Shared Function StartMapFileLocation() As String

            ' Fixed file name under BasePath for the start-map settings.
            Return BasePath & "StartMap.xml"

        End Function

        Shared Function StartMapLocationExists() As Boolean

            If My.Computer.FileSystem.FileExists(StartMapFileLocation()) Then
                Return True
            Else
                Return False
            End If


        End Function

        ''' <summary>
        ''' Any existing file is deleted first, with errors ignored. The new file is UTF-8 with a
        ''' standalone declaration and a single root element written by WriteToXML.
        ''' </summary>
        Public Sub SaveXMLFile(ByVal AddressFile As String)

            Dim xw As System.Xml.XmlTextWriter

            Try
                My.Computer.FileSystem.DeleteFile(AddressFile)
            Catch ex As Exception

            End Try

            xw = New System.Xml.XmlTextWriter(AddressFile, System.Text.Encoding.UTF8)
            xw.WriteStartDocument(True)

            WriteToXML(xw, "MapData")

            xw.WriteEndDocument()
            xw.Close()

        End Sub

        ''' <summary>
        ''' Sets the shared UnitConversions.IsCalculated flag, then applies each MapData node from
        ''' the file through ReadXML. When there are several nodes, later ones overwrite fields set
        ''' by earlier ones.
        ''' </summary>
        Sub GetFromXML(ByRef AddressStartMapFile As String)

            UnitConversions.IsCalculated = True

            Dim mn As System.Xml.XmlNodeList = XmlStore.ReturnXmlNodeList(AddressStartMapFile, "MapData")

            For Each xn As System.Xml.XmlNode In mn
                ReadXML(xn)
            Next

        End Sub

        ''' <summary>
        ''' Wraps the MapData element in a pacName root with a version attribute and returns the
        ''' indented text. Any exception while writing returns an empty string.
        ''' </summary>
        Shared Function writeToXMLString(ByRef m As MapData) As String

            ' create the output string builder
            Dim sb As New System.Text.StringBuilder()
            ' create the writer
            Try
                ' set the formatting 
                Dim settings As New System.Xml.XmlWriterSettings()
                settings.Indent = True
                settings.IndentChars = (" ")
                settings.Encoding = New System.Text.UTF8Encoding()
                ' create the XmlWriter object and write some content
                Dim xmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(sb, settings)
                xmlWriter.WriteStartElement("pacName")
                xmlWriter.WriteAttributeString("version", "2.0.0.0")

                m.WriteToXML(xmlWriter, "MapData")

                xmlWriter.WriteEndElement()
                xmlWriter.Flush()
                xmlWriter.Close()
            Catch ex As Exception
                Return ""
            End Try

            Return sb.ToString()

            'XmlWriter still has some contents in its buffer, 
            'call Flush to ensure all contents are written to 
            'StringBuilder before processing it.


        End Function


        ''' <summary>
        ''' Parses s as XML and returns False if loading or reading throws, True otherwise. GM is
        ''' replaced with a new MapData only when a nested MapData node matches both Select Case
        ''' checks.
        ''' </summary>
        Shared Function readTrainsXMLString(ByRef s As String, ByRef GM As MapData) As Boolean

            Try

                'create a reader from a string containining the xml
                Dim xmlReader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New System.IO.StringReader(s))

                ' load your xml into the xml document ..

                Dim xmlDoc As New System.Xml.XmlDocument
                xmlDoc.Load(xmlReader)

                Dim nodes As System.Xml.XmlNodeList = xmlDoc.SelectNodes("//pacName")

                'loop through the nodes in the node list ...

                For Each xn As System.Xml.XmlNode In nodes
                    Select Case xn.LocalName
                        Case "MapData"

                            For Each xnn As System.Xml.XmlNode In xn.ChildNodes

                                Select Case xnn.LocalName
                                    Case "MapData"

                                        GM = New MapData
                                        GM.ReadXML(xnn)

                                End Select

                            Next

                    End Select

                Next

                xmlReader.Close()

            Catch ex As Exception

                Return False

            End Try

            Return True

        End Function

        ''' <summary>
        ''' Element names must match the cases in ReadXML. IsEnabled is stored as GeoMapUsesERM, and
        ''' MapGetHeight/MapGetWidth as HeightMap/WidthMap. Numbers and Booleans go through VB's
        ''' implicit string conversion, which follows the current culture, and ReadXML converts them
        ''' back the same way.
        ''' </summary>
        Sub WriteToXML(ByRef w As System.Xml.XmlWriter, Optional ByVal GENNAME As String = "MapData")

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("SpecializeGMAP", "ERM")
            w.WriteElementString("Address", Address)
            w.WriteElementString("Street", Street)
            w.WriteElementString("City", City)
            w.WriteElementString("State", State)
            w.WriteElementString("ZipCode", zipCode)
            w.WriteElementString("Country", Country)
            w.WriteElementString("QueryAddress", QueryAddress)
            w.WriteElementString("RefTheta", RefTheta)
            w.WriteElementString("RefLongitude", RefLongitude)
            w.WriteElementString("RefLatitude", RefLatitude)
            w.WriteElementString("RefZoomLevel", RefZoomLevel)
            w.WriteElementString("RefZm", RefZm)
            w.WriteElementString("MapType", MapType)
            w.WriteElementString("MapSourceType", MapSourceType)
            w.WriteElementString("MapProvider", MapProvider)
            w.WriteElementString("GeoMapUsesERM", IsEnabled)
            w.WriteElementString("MapExists", MapExists)
            w.WriteElementString("HasRefCoord", HasRefCoord)
            w.WriteElementString("RefX", RefX)
            w.WriteElementString("RefY", RefY)
            w.WriteElementString("HeightMap", MapGetHeight)
            w.WriteElementString("WidthMap", MapGetWidth)
            w.WriteElementString("UsePaidGoogleKey", UsePaidGoogleKey)
            w.WriteElementString("EPSGCODE", EPSGCODE)


            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Nothing is written unless MapExists is True and MapImage is set.
        ''' </summary>
        Sub WriteImage(ByRef AddressFileIWant As String)

            If MapExists And Not (MapImage Is Nothing) Then

                MapImage.Save(AddressFileIWant)

            End If

        End Sub

        ''' <summary>
        ''' Unknown elements are ignored, and absent ones keep their current values. Text that does
        ''' not convert to a numeric or Boolean field throws.
        ''' </summary>
        Sub ReadXML(ByRef x As System.Xml.XmlNode)

            For Each xn As System.Xml.XmlNode In x.ChildNodes
                Select Case xn.LocalName

                    Case "Address"
                        Address = xn.InnerText
                    Case "Street"
                        Street = xn.InnerText
                    Case "City"
                        City = xn.InnerText
                    Case "State"
                        State = xn.InnerText
                    Case "ZipCode"
                        zipCode = xn.InnerText

                    Case "Country"
                        Country = xn.InnerText
                    Case "QueryAddress"
                        QueryAddress = xn.InnerText
                    Case "RefTheta"
                        RefTheta = xn.InnerText
                    Case "RefLongitude"
                        RefLongitude = xn.InnerText
                    Case "RefLatitude"
                        RefLatitude = xn.InnerText
                    Case "RefZoomLevel"
                        RefZoomLevel = xn.InnerText

                    Case "RefZm"
                        RefZm = xn.InnerText

                    Case "MapType"
                        MapType = xn.InnerText
                    Case "MapSourceType"
                        MapSourceType = xn.InnerText
                    Case "MapProvider"
                        MapProvider = xn.InnerText
                    Case "GeoMapUsesERM"
                        IsEnabled = xn.InnerText
                    Case "MapExists"
                        MapExists = xn.InnerText

                    Case "HasRefCoord"
                        HasRefCoord = xn.InnerText

                    Case "RefX"
                        RefX = xn.InnerText
                    Case "RefY"
                        RefY = xn.InnerText

                    Case "HeightMap"
                        MapGetHeight = xn.InnerText

                    Case "WidthMap"
                        MapGetWidth = xn.InnerText

                    Case "UsePaidGoogleKey"
                        UsePaidGoogleKey = xn.InnerText

                    Case "EPSGCODE"
                        EPSGCODE = xn.InnerText

                End Select
            Next

        End Sub


        ''' <summary>
        ''' Returns the first line of the key file under BasePath. It returns an empty string when
        ''' the file is absent or reading fails.
        ''' </summary>
        Shared Function GetGoogleAPIfromFile() As String
            Dim Ssss As String = ""
            Dim Filey As String
            Filey = BasePath & "GOOGLEAPI.txt"

            If My.Computer.FileSystem.FileExists(Filey) Then

                Try
                    Dim FileNumber As Integer = FreeFile()
                    FileClose(FileNumber)
                    FileOpen(FileNumber, Filey, OpenMode.Input, OpenAccess.Default, OpenShare.Default)
                    Ssss = LineInput(FileNumber)
                    FileClose(FileNumber)
                Catch ex As Exception

                End Try


            End If
            GetGoogleAPIfromFile = Ssss


        End Function

        Shared Sub SaveGoogleAPItoFile(ByRef APIGOOGLE As String)


            Dim Filey As String
            Filey = BasePath & "GOOGLEAPI.txt"
            ' First delete the file ..

            If My.Computer.FileSystem.FileExists(BasePath & "GOOGLEAPI.txt") Then
                Try
                    My.Computer.FileSystem.DeleteFile(BasePath & "GOOGLEAPI.txt")
                Catch ex As Exception

                End Try

            End If

            ' The old file is removed first when present, so an empty string leaves no key file
            ' behind. Write failures are ignored.
            If APIGOOGLE <> "" Then

                Try

                    Dim FileNumber As Integer = FreeFile()
                    FileClose(FileNumber)
                    FileOpen(FileNumber, Filey, OpenMode.Output, OpenAccess.Default, OpenShare.Default)
                    PrintLine(FileNumber, APIGOOGLE)
                    FileClose(FileNumber)

                Catch ex As Exception

                End Try

            End If

        End Sub

        Public Function ResolveGoogleMapURL(ByRef SMaps As String) As Boolean


            Dim sMap As String = SMaps

            'A typical string for a maps URL is 

            'https://www.google.com/maps/@Latitude,Longitude,Zoomz,Tiltt/data=!3m1!1e3

            Dim iStartLatLong As Integer = sMap.IndexOf("@")

            If iStartLatLong >= 0 Then
                ' The search starts at the '@', so a "data" that appears earlier in the address is
                ' not used.
                Dim iEndLatLong As Integer = sMap.IndexOf("data", iStartLatLong)

                If iStartLatLong < 0 Or iEndLatLong < 0 Then
                    Return False
                End If


                iStartLatLong = iStartLatLong + 1
                Dim sSplit As String = sMap.Substring(iStartLatLong, iEndLatLong - iStartLatLong + 1)
                iStartLatLong = 0

                Dim opx As String = ""
                Dim opy As String = ""
                Dim opz As String = ""

                opx = UnitConversions.GetTextToCharNew(sSplit, iStartLatLong, ","c)
                opy = UnitConversions.GetTextToCharNew(sSplit, iStartLatLong, ","c)
                opz = UnitConversions.GetTextToCharNew(sSplit, iStartLatLong, "z"c)

                Dim bOK As Boolean

                ' Values are stored one at a time. If a later conversion fails, the earlier fields
                ' keep their new values and False is returned.
                Try
                    RefLatitude = CDbl(opx)
                    RefLongitude = CDbl(opy)
                    RefZoomLevel = CDbl(opz)
                    bOK = True
                Catch ex As Exception
                    bOK = False
                End Try

                Return bOK

            End If
            Return False
        End Function

        ''' <summary>
        ''' Calculate a lat/long value that results in a given pixel inside this view.
        ''' </summary>
        ''' <returns>A point in Lat, Lng</returns>
        Public Function GetLatLongFromPixel(ByRef xCenter As Integer, ByRef yCenter As Integer, ByRef xpCenterAngleDegrees As Integer, ByRef ypCenterAngleDegrees As Integer, ByRef xo As Integer, ByRef yo As Integer, ByRef x As Integer, ByRef y As Integer, ByRef RealScale As Double) As GraphDrawing2.DataPoint


            ' Pixel position of the view centre: the given centre offset plus half of xo/yo scaled
            ' by RealScale.
            Dim centerPixelX As Double = xpCenterAngleDegrees + xo * RealScale / 2
            Dim centerPixelY As Double = ypCenterAngleDegrees + yo * RealScale / 2

            Dim deltax As Double = (xCenter - centerPixelX)

            Dim deltaY As Double = (yCenter - centerPixelY)

            ' Dividing by RealScale turns the offsets into map pixels at the reference zoom.
            deltax *= 1 / RealScale
            deltaY *= 1 / RealScale

            ' Pixel size of the world at the reference zoom: 2 raised to the rounded zoom. Zoom 15
            ' gives 32768. World coordinates are multiplied by this and later divided by it again.
            Dim Width As Double = 1 << CInt(RefZoomLevel)
            Dim compensateAngle As Double = -RefTheta

            Dim ElLocalvar As GraphDrawing2.DataPoint
            ' DataPoint carries latitude in X and longitude in Y, the order LatLngToXY expects and
            ' XYToLngLat returns.
            ElLocalvar.X = RefLatitude
            ElLocalvar.Y = RefLongitude

            'converts/Projects the position 0Lng and 0Lat to pixels which results in pixel (0,0) 

            Dim mctr As GraphDrawing2.DataPoint = LatLngToXY(ElLocalvar)
            Dim centerPoint As GraphDrawing2.DataPoint = XYtoPixel(mctr, Width)

            Dim pixelPoint As GraphDrawing2.DataPoint
            pixelPoint.X = centerPoint.X + deltax
            pixelPoint.Y = centerPoint.Y + deltaY

            ' The offset is rotated by −RefTheta before it is added to the centre pixel.
            pixelPoint.X = centerPoint.X + (deltax * Math.Cos(compensateAngle) + deltaY * Math.Sin(compensateAngle))
            pixelPoint.Y = centerPoint.Y + (deltaY * Math.Cos(compensateAngle) - deltax * Math.Sin(compensateAngle))

            Dim mVector As GraphDrawing2.DataPoint = PixelToXY(pixelPoint, Width)

            ' Pixel coordinates are scaled back to world units, then the projection is inverted
            ' with WorldSize.
            Return XYToLngLat(mVector, WorldSize)

        End Function

        ''' <summary>
        ''' Web Mercator forward projection onto a WorldSize square: X grows with longitude and Y
        ''' grows southward. With WorldSize 256, latitude 0 and longitude 0 give (128, 128), and
        ''' longitude 180 gives X 256.
        ''' </summary>
        Private Function LatLngToXY(ByVal mElLocalvar As GraphDrawing2.DataPoint) As GraphDrawing2.DataPoint

            Dim SinLatitude As Double = Math.Sin(mElLocalvar.X * Math.PI / 180)
            ' Clamping sin(latitude) to ±0.9999 keeps the logarithm finite, since at ±1 the ratio
            ' becomes zero or divides by zero. Points near the poles are pinned to about ±89.2
            ' degrees.
            SinLatitude = Math.Min(Math.Max(SinLatitude, -0.9999), 0.9999)

            Dim worldPoint As GraphDrawing2.DataPoint
            worldPoint.X = WorldSize * (0.5 + mElLocalvar.Y / 360)
            worldPoint.Y = WorldSize * (0.5 - Math.Log((1 + SinLatitude) / (1 - SinLatitude)) / (4 * Math.PI))

            Return worldPoint

        End Function


        ''' <summary>
        ''' Inverse of LatLngToXY for a square of side Ku: sin(latitude) is recovered as (e^t −
        ''' 1)/(e^t + 1). World point (128, 128) with Ku 256 gives t = 0, so latitude 0 and
        ''' longitude 0. X of the result is latitude and Y is longitude.
        ''' </summary>
        Function XYToLngLat(ByVal mElLocalvar As GraphDrawing2.DataPoint, ByRef Ku As Double) As GraphDrawing2.DataPoint

            Dim longitudeDeg As Double = (360 * ((mElLocalvar.X / Ku) - 0.5))
            Dim expTerm As Double = Math.Exp(4 * Math.PI * (0.5 - mElLocalvar.Y / Ku))
            Dim sinLatitude As Double = (expTerm - 1) / (expTerm + 1)
            Dim latitudeDeg As Double = 180 * Math.Asin(sinLatitude) / Math.PI

            Dim Op As GraphDrawing2.DataPoint
            Op.X = latitudeDeg
            Op.Y = longitudeDeg

            Return Op

        End Function


        ''' <summary>
        ''' Scales world coordinates by size and floors them, so the fractional pixel is dropped.
        ''' PixelToXY divides without restoring it.
        ''' </summary>
        Private Function XYtoPixel(ByVal mElLocalv As GraphDrawing2.DataPoint, ByVal size As Double) As GraphDrawing2.DataPoint

            Dim mouttiVector As GraphDrawing2.DataPoint
            mouttiVector.X = Math.Floor(mElLocalv.X * size)
            mouttiVector.Y = Math.Floor(mElLocalv.Y * size)
            Return mouttiVector

        End Function


        ''' <summary>
        ''' size is a Long, so a Double width is rounded when passed in.
        ''' </summary>
        Private Function PixelToXY(ByVal mElLocalvar As GraphDrawing2.DataPoint, ByVal size As Long) As GraphDrawing2.DataPoint
            Dim mouttiVector As GraphDrawing2.DataPoint
            mouttiVector.X = mElLocalvar.X / size
            mouttiVector.Y = mElLocalvar.Y / size
            Return mouttiVector
        End Function


        ''' <summary>
        ''' Sends FullAddress to the public geocoding service as given, with UsePaidGoogleKey
        ''' appended as text, and loads the XML reply into a DataSet. Only the first result is used:
        ''' its geometry row selects a location row, whose first two columns become Lat and Lng, and
        ''' True is returned. With no result rows it returns False. Network and parsing errors are
        ''' not caught here.
        ''' </summary>
        Shared Function GoogleAddressToLatLong(ByRef FullAddress As String, ByRef Lng As Double, ByRef Lat As Double, ByRef UsePaidGoogleKey As Object) As Boolean

            Dim strUrl As String = "http://maps.google.com/maps/api/geocode/xml?address=" & FullAddress & "&sensor=false" & UsePaidGoogleKey
            Dim dsResult As New System.Data.DataSet
            Dim request As System.Net.WebRequest = System.Net.WebRequest.Create(strUrl)

            Using resp As System.Net.WebResponse = CType(request.GetResponse(), System.Net.HttpWebResponse)
                Using sReader As New System.IO.StreamReader(resp.GetResponseStream(), System.Text.Encoding.UTF8)

                    dsResult.ReadXml(sReader)
                    Dim item1 As String
                    For Each row As System.Data.DataRow In dsResult.Tables("result").Rows
                        item1 = dsResult.Tables("geometry").Select("result_id=" & row("result_id").ToString())(0)("location_type").ToString()
                        Dim rowLoc As DataRow = dsResult.Tables("location").Select("Location_Id=" & item1)(0)
                        Lat = CDbl(rowLoc(0))
                        Lng = CDbl(rowLoc(1))
                        'Only first row
                        Return True
                    Next

                    Return False

                End Using

            End Using

        End Function

        ''' <summary>
        ''' Ground length per pixel at a zoom level: the equator circumference times cos(latitude),
        ''' divided by 256·2^zoom. The divisor 78.0288 equals 256 × 0.3048, so the UnitSystem 1
        ''' result is the meter value divided by 0.3048. At the equator, zoom 0 gives about 156543
        ''' meters per pixel.
        ''' </summary>
        Shared Function PixelScaleGMAP(ByRef Latitude As Double, ByRef zoomlevelRef As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double

            If gu.UnitSystem = 1 Then
                PixelScaleGMAP = Math.Cos(Latitude * Math.PI / 180) * 2 * Math.PI * 6378137 / (78.0288 * 2 ^ zoomlevelRef)
            Else
                PixelScaleGMAP = Math.Cos(Latitude * Math.PI / 180) * 2 * Math.PI * 6378137 / (256 * 2 ^ zoomlevelRef)
            End If

        End Function

        ''' <summary>
        ''' Arc length of LatDegrees along a meridian of radius 6371.315. One degree gives about
        ''' 111.2, multiplied by 1000 when UnitSystem is 1.
        ''' </summary>
        Shared Function LatitudeToLength(ByRef LatDegrees As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double
            'Given A latitude in arc degree, return the N/S length on earth
            LatitudeToLength = (6371.315 * LatDegrees * Math.PI / 180.0)

            If gu.UnitSystem = 1 Then     '1000 M / KM
                LatitudeToLength = LatitudeToLength * 1000

            End If

        End Function

        ''' <summary>
        ''' Goes the other way with radius 6372800. Feet are first turned into meters when
        ''' UnitSystem is 1. A distance of 1000 gives about 0.008991 degrees.
        ''' </summary>
        Shared Function DistanceToLatitude(ByRef q As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double
            'Given a N -S Distance Q and distance unit return the change in latitude on earth

            Dim AuxQ As Double = q

            If gu.UnitSystem = 1 Then
                AuxQ = AuxQ * 0.3048
            End If

            Return 180 * AuxQ / (Math.PI * 6372800)

        End Function

        ''' <summary>
        ''' Length along a parallel for a longitude difference DeltaLat at latitude Lat, from a
        ''' cubic polynomial in |Lat| in radians. One set of coefficients applies up to π/4 (45
        ''' degrees) and another above it. At latitude 0 the polynomial gives 6378137, so one degree
        ''' is about 111319.5 meters, multiplied by 3.28084 when UnitSystem is 1.
        ''' </summary>
        Shared Function LongitudeToLength(ByRef DeltaLat As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2, ByRef Lat As Double) As Double

            Dim latRad As Double
            Dim Long2Nm As Double
            Dim ANS As Double

            ' taking the absolute value of latitude - since I do not know which direction I am going in longitude
            Dim latr As Double = Math.Abs(Lat)
            latRad = GeometryHelpers.ToRadians(latr)

            Long2Nm = 315560 * latRad ^ 3 - 3268200 * latRad ^ 2 - 6378 * latRad + 6378137

            If latRad > Math.PI / 4 Then
                Long2Nm = 559540 * latRad ^ 3 - 3459830 * latRad ^ 2 - 6400 * latRad + 6378137
            End If

            ANS = Long2Nm * DeltaLat * Math.PI / 180

            If gu.UnitSystem = 1 Then
                ANS = ANS * 3.28084
            End If

            Return ANS

        End Function

        ''' <summary>
        ''' Divides q by π·a/(180·sqrt(1 − e²·sin²φ)), where e² is the WGS 84 value 0.00669437999
        ''' and φ is DeltaLat in degrees. At φ = 0 one degree is about 111319.5 meters, so q = 1000
        ''' gives about 0.008983. The per-degree length is multiplied by 3.2808 for UnitSystem 1.
        ''' </summary>
        Shared Function DistanceToLongitudeDifferenceDegrees(ByRef DeltaLat As Double, ByRef q As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2) As Double
            'How many degrees of Longitude is it 

            Dim LatRad As Double = GeometryHelpers.ToRadians(DeltaLat)
            Dim EarthR As Double = 6378137
            Dim RadiusOnTheLatitude As Double = Math.PI * EarthR / (180 * Math.Sqrt(1 - 0.00669437999 * (Math.Sin(LatRad) ^ 2)))

            If gu.UnitSystem = 1 Then
                RadiusOnTheLatitude *= 3.2808
            End If

            Return q / RadiusOnTheLatitude

        End Function

        ''' <summary>
        ''' Returns the difference of two LatLngToXY projections in WorldSize world units, not
        ''' ground length. Z is passed through unchanged.
        ''' </summary>
        Function ToNode3D(ByRef PointLongDegrees As Double, ByRef PointLatDegrees As Double, ByRef gu As ProjectInfoHelper.ProjectInfo2, ByVal Z As Double) As SlabReinforcement.SlabPoint

            ' Point 0 at Latitude and Longitude of the MAP origin exactly 
            Dim v0 As GraphDrawing2.DataPoint = LatLngToXY(New GraphDrawing2.DataPoint With {.X = Me.RefLongitude, .Y = Me.RefLongitude})

            'This returns the differences in Screen Pixels:
            Dim vP As GraphDrawing2.DataPoint = LatLngToXY(New GraphDrawing2.DataPoint With {.X = PointLongDegrees, .Y = PointLatDegrees})

            Dim dx As Double = vP.X - v0.X
            Dim dy As Double = vP.Y - v0.Y

            Return New SlabReinforcement.SlabPoint With {.X = dx, .Y = dy, .Z = Z}

        End Function

    End Class

    ''' <summary>
    ''' Standalone address record written and read as an element named Address. It has no links to
    ''' MapData in this module.
    ''' </summary>
    Public Class MapAddress


        Public Street As String
        Public City As String
        Public State As String
        Public Country As String
        Public ZipCode As String
        Public Latitude As Double
        Public Longitude As Double

        Public Notes As String

        Public Code As String

        Public [Alias] As String

        Public Type As Integer

        Public Priority As Integer = 0

        Public Category As Integer = 1

        Public Status As Integer = 2

        Public Sub New()

        End Sub


        ''' <summary>
        ''' a is ByRef and first reassigned to a new object, so the caller's variable ends up
        ''' pointing at a fresh MapAddress. Its Code, Alias, Priority, Category and Status keep
        ''' their defaults, not this object's values.
        ''' </summary>
        Public Sub copyTo(ByRef a As MapAddress)

            a = New MapAddress
            a.Street = Me.Street
            a.City = Me.City
            a.State = Me.State
            a.Country = Me.Country
            a.ZipCode = Me.ZipCode
            a.Latitude = Me.Latitude
            a.Longitude = Me.Longitude
            a.Type = Me.Type
            a.Notes = Me.Notes

        End Sub


        ''' <summary>
        ''' Element names must match the cases in ReadXML. Numbers go through VB's implicit string
        ''' conversion, which follows the current culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef x As System.Xml.XmlWriter, ByRef ID As String)

            x.WriteStartElement("Address")
            x.WriteStartAttribute("ID", ID)
            x.WriteElementString("Street", Me.Street)
            x.WriteElementString("State", Me.State)
            x.WriteElementString("City", Me.City)
            x.WriteElementString("Country", Me.Country)
            x.WriteElementString("ZipCode", Me.ZipCode)
            x.WriteElementString("LatitudeDeg", Me.Latitude)
            x.WriteElementString("LongitudeDeg", Me.Longitude)
            x.WriteElementString("Type", Me.Type)
            x.WriteElementString("Notes", Me.Notes)

            x.WriteEndElement()


        End Sub


        ''' <summary>
        ''' The ID is not read back. Unknown elements are ignored and missing ones keep their
        ''' values. Nonnumeric text in LatitudeDeg, LongitudeDeg or Type throws.
        ''' </summary>
        Public Sub ReadXML(ByRef X As System.Xml.XmlNode)

            For Each xn As System.Xml.XmlNode In X.ChildNodes
                Select Case xn.LocalName
                    Case "Street"
                        Me.Street = xn.InnerText
                    Case "State"
                        Me.State = xn.InnerText
                    Case "City"
                        Me.City = xn.InnerText
                    Case "Country"
                        Me.Country = xn.InnerText
                    Case "ZipCode"
                        Me.ZipCode = xn.InnerText
                    Case "LatitudeDeg"
                        Me.Latitude = xn.InnerText
                    Case "LongitudeDeg"
                        Me.Longitude = xn.InnerText
                    Case "Type"
                        Me.Type = xn.InnerText
                    Case "Notes"
                        Me.Notes = xn.InnerText

                End Select
            Next

        End Sub


    End Class

End Module
