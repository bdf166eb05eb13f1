' Runs a modal dialog in which the user picks a map location and an image for the project's shared
' MapData record. The constructors fill the controls from CountryLookup.Project3D.MapRef and show
' the form. After the user confirms with GetVals, they copy the controls back with GetFRM and
' write the Google key and the rendered picture-box image to disk. The picture box is drawn
' rotated and scaled from the theta, zoom-factor and offset boxes, and pointer positions over it
' become coordinates through MapData.GetLatLongFromPixel. A GMap.NET control supplies an
' interactive map with excavation markers, address search and a hand-off of its position back into
' the text boxes. The static image comes either from APIGoogle or from a snapshot of that control.
Imports System.IO
Imports GMap.NET
Imports SoilParametersGeneration
Imports MapDataHelpers


Public Class FRM_MapLocateNew
    ''' <summary>
    ''' The GDI objects declared here are never read in the shown code; painting works directly on
    ''' the PaintEventArgs graphics.
    ''' </summary>
    Private sceneGraphics As Graphics
    Private mat As New System.Drawing.Drawing2D.Matrix()
    Private lastImage As Image
    ''' <summary>
    ''' Holds the last rotated and scaled render of the map image for the Generate button to save.
    ''' It keeps this placeholder size until the first Paint of the picture box replaces it.
    ''' </summary>
    Private transformedBitmap As New Bitmap(874, 22)
    ''' <summary>
    ''' Holds the Text of the chosen map-type radio button; GetFRM stores it as MapType and
    ''' GetGoogleMapImg passes it to the static map request.
    ''' </summary>
    Private selectedMapType As String
    ''' <summary>
    ''' Set to True only by the Set button or by the pass-to-coordinates button when passActsAsSet
    ''' is on; the constructors read it after ShowDialog returns to decide whether to write anything
    ''' back.
    ''' </summary>
    Public GetVals As Boolean
    ''' <summary>
    ''' The key as it was loaded from file, kept so the constructors save the key only when the user
    ''' has edited it.
    ''' </summary>
    Public InitGmapsKey As String
    Private bufferContext As BufferedGraphicsContext
    Dim useGoogleMaps As Boolean = True

    Dim drawLineEnabled As Boolean
    ''' <summary>
    ''' Fixed endpoints of the red line drawn over the GMap control while drawLineEnabled is on;
    ''' nothing in the shown code changes them.
    ''' </summary>
    Dim lineStartLat As Double = 52.230189035652669
    Dim lineStartLng As Double = 21.012207980949347
    Dim lineEndLat As Double = 52.23841355481631
    Dim lineEndLng As Double = 21.03427628833985

    ''' <summary>
    ''' When True, the pass-to-coordinates button also confirms and closes the dialog, like the Set
    ''' button.
    ''' </summary>
    Dim passActsAsSet As Boolean

    Public ExcavationPins As String = "" 'format of this string is different than a pin String, it is needed to paste it to URL directly
    ''' <summary>
    ''' Points drawn as markers by InitGMAP; the second constructor also concatenates them into
    ''' ExcavationPins.
    ''' </summary>
    Public ExcavationMarkers As New List(Of SoilParametersGeneration.MapExcavationPoints)

    ''' <summary>
    ''' Only initializes the form and hands it to FormLocalizer together with the XML document and
    ''' node; it loads no map data and shows no dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        MyBase.New()
        InitializeComponent()
        Call FormLocalizer.InitFormLocale(Me)
        Call FormLocalizer.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Blocking entry point: everything after ShowDialog runs only after the form is hidden or
    ''' closed, and results are written into the shared MapRef object rather than returned.
    ''' </summary>
    Public Sub New(ByVal OptWriteDefaultStart As Boolean)
        MyBase.New()
        InitializeComponent()
        Call FormLocalizer.InitFormLocale(Me)
        HybridRadioButton.Checked = True 'change current map type
        selectedMapType = HybridRadioButton.Text
        updateGMpproviders(MapProviderComboBox)
        ' The new MapData is immediately replaced by the project's MapRef, so all later edits land
        ' on that shared instance.
        Dim mapfrm As New MapData
        mapfrm = CountryLookup.Project3D.MapRef
        With mapfrm
            ' Math.Max guards against a negative source type, which would be an invalid
            ' SelectedIndex.
            MapSourceComboBox.SelectedIndex = Math.Max(.MapSourceType, 0)
            MapProviderComboBox.SelectedItem = .MapProvider
            Dim GetGoogleAPI As String = MapData.GetGoogleAPIfromFile()
            If GetGoogleAPI <> "" Then ApiKeyTextBox.Text = GetGoogleAPI
            InitGmapsKey = GetGoogleAPI
            UpdateEPSGcodesBox(EpsgComboBox)
            ' With Option Strict off, (x = 0) = 0 compares a Boolean with 0 and is True only when
            ' x is nonzero, so Updatefrm runs when both reference coordinates are nonzero.
            ' Otherwise only the marker map is initialized.
            If .RefLatitude = 0 = 0 And .RefLongitude = 0 = 0 Then Call Updatefrm(mapfrm) Else InitGMAP(ExcavationMarkers)
            ' A missing location or a source type of 0 opens the second tab instead of the
            ' map-image tab.
            If .RefLatitude = 0 And .RefLongitude = 0 Then MainTabControl.SelectTab(1)
            If .MapSourceType = 0 Then MainTabControl.SelectTab(1)
        End With

        ' Hiding the form from the Set button ends this modal call with GetVals True; closing it
        ' any other way leaves GetVals False.
        ShowDialog()

        If GetVals Then
            Call GetFRM(mapfrm)
            ' The key is written only when it differs from the key loaded at start and the
            ' paid-API box is checked. Failures while saving it are ignored.
            If ApiKeyTextBox.Text <> InitGmapsKey And UsePaidApiCheckBox.Checked Then 'Key Changed, save it
                Try
                    Call MapData.SaveGoogleAPItoFile((ApiKeyTextBox.Text))
                Catch ex As Exception

                End Try
            End If
            Try
                ' Resetting theta and refreshing repaints the picture box without rotation before
                ' its image is saved.
                ThetaTextBox.Text = 0
                MapPictureBox.Refresh()
                Call mapfrm.DeleteTemporaryMapFile()
                ' The picture box image is saved under the map file name and then reloaded from
                ' that file, so MapImage matches what is on disk. Any failure in this block is
                ' shown to the user, and MapImage then keeps its previous value.
                MapPictureBox.Image.Save(MapData.BasePath & MapData.MapFileName)
                Dim oImageFileReader As StreamReader
                oImageFileReader = New StreamReader(MapData.BasePath & MapData.MapFileName)
                Dim imgBitmap As Bitmap = Image.FromStream(oImageFileReader.BaseStream)
                oImageFileReader.Close()
                mapfrm.MapImage = imgBitmap
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Try
                ' Only when requested is the whole record also written as the default start map;
                ' failures here are ignored.
                If OptWriteDefaultStart Then
                    mapfrm.SaveXMLFile(MapData.StartMapFileLocation())
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the other dialog constructor, plus the excavation points. They are stored for
    ''' the markers, and each one's marker text is appended to ExcavationPins after a "|||"
    ''' separator before the controls exist. For two points A and B the result is "|||A|||B".
    ''' </summary>
    Public Sub New(ByVal OptWriteDefaultStart As Boolean,
                   ByVal mapexcavationpoints As List(Of SoilParametersGeneration.MapExcavationPoints))
        MyBase.New()
        'save to object
        Me.ExcavationMarkers = mapexcavationpoints
        For Each item As SoilParametersGeneration.MapExcavationPoints In mapexcavationpoints
            Me.ExcavationPins &= "|||" & item.GetMarker
        Next
        InitializeComponent()
        Dim pinstringlength As Integer = ExcavationPins.Length
        Call FormLocalizer.InitFormLocale(Me)
        HybridRadioButton.Checked = True 'change current map type
        selectedMapType = HybridRadioButton.Text
        updateGMpproviders(MapProviderComboBox)
        Dim mapfrm As New MapData
        mapfrm.Remarks = ExcavationPins
        ' This replaces the object whose Remarks were just set, so the shared MapRef is what gets
        ' edited.
        mapfrm = CountryLookup.Project3D.MapRef
        With mapfrm
            MapSourceComboBox.SelectedIndex = Math.Max(.MapSourceType, 0)
            MapProviderComboBox.SelectedItem = .MapProvider
            Dim GetGoogleAPI As String = MapData.GetGoogleAPIfromFile()
            If GetGoogleAPI <> "" Then ApiKeyTextBox.Text = GetGoogleAPI
            InitGmapsKey = GetGoogleAPI
            UpdateEPSGcodesBox(EpsgComboBox)
            If .RefLatitude = 0 = 0 And .RefLongitude = 0 = 0 Then Call Updatefrm(mapfrm) Else InitGMAP(ExcavationMarkers)
            If .RefLatitude = 0 And .RefLongitude = 0 Then MainTabControl.SelectTab(1)
            If .MapSourceType = 0 Then MainTabControl.SelectTab(1)
        End With

        ShowDialog()

        If GetVals Then
            Call GetFRM(mapfrm)
            If ApiKeyTextBox.Text <> InitGmapsKey And UsePaidApiCheckBox.Checked Then 'Key Changed, save it
                Try
                    Call MapData.SaveGoogleAPItoFile((ApiKeyTextBox.Text))
                Catch ex As Exception

                End Try
            End If
            Try
                ThetaTextBox.Text = 0
                MapPictureBox.Refresh()
                Call mapfrm.DeleteTemporaryMapFile()
                MapPictureBox.Image.Save(MapData.BasePath & MapData.MapFileName)
                Dim oImageFileReader As StreamReader
                oImageFileReader = New StreamReader(MapData.BasePath & MapData.MapFileName)
                Dim imgBitmap As Bitmap = Image.FromStream(oImageFileReader.BaseStream)
                oImageFileReader.Close()
                mapfrm.MapImage = imgBitmap
            Catch ex As Exception
                MsgBox(ex.ToString)
            End Try
            Try
                If OptWriteDefaultStart Then
                    mapfrm.SaveXMLFile(MapData.StartMapFileLocation())
                End If
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Copies every control into mapInfo with implicit conversions. Non-numeric text in the
    ''' coordinate, theta, zoom or size boxes throws, so callers depend on those boxes holding
    ''' numbers. It also marks the map as existing, whatever the caller does next.
    ''' </summary>
    Private Sub GetFRM(ByRef mapInfo As MapData)
        With mapInfo
            .RefLatitude = LatitudeTextBox.Text
            .RefLongitude = LongitudeTextBox.Text
            .RefTheta = ThetaTextBox.Text
            .RefZoomLevel = ZoomTextBox.Text
            .MapType = selectedMapType
            .RefX = XCoordinateTextBox.Text
            .RefY = YCoordinateTextBox.Text
            .MapSourceType = MapSourceComboBox.SelectedIndex
            .MapExists = True
            .Street = StreetTextBox.Text
            .City = CityTextBox.Text
            .State = StateTextBox.Text
            .zipCode = ZipCodeTextBox.Text
            .Country = CountryTextBox.Text
            .UsePaidGoogleKey = UsePaidApiCheckBox.Checked
            .MapGetWidth = MapWidthTextBox.Text
            .MapGetHeight = MapHeightTextBox.Text
            .MapSourceType = MapSourceComboBox.SelectedIndex
            ' Throws if no provider is selected; updateGMpproviders selects the first entry so
            ' this normally has a value.
            .MapProvider = MapProviderComboBox.SelectedItem.ToString
            .EPSGCODE = EpsgComboBox.Text
        End With
    End Sub
    ''' <summary>
    ''' Reverse of GetFRM: fills the controls from mapInfo, then rebuilds the GMap markers.
    ''' </summary>
    Private Sub Updatefrm(ByRef mapInfo As MapData)
        LatitudeTextBox.Text = mapInfo.RefLatitude
        LongitudeTextBox.Text = mapInfo.RefLongitude
        ThetaTextBox.Text = mapInfo.RefTheta
        ZoomTextBox.Text = mapInfo.RefZoomLevel
        selectedMapType = mapInfo.MapType
        XCoordinateTextBox.Text = mapInfo.RefX
        YCoordinateTextBox.Text = mapInfo.RefY
        MapSourceComboBox.SelectedIndex = mapInfo.MapSourceType

        ' The address boxes are overwritten only when the stored value is not the String.Empty
        ' instance, so existing text can survive otherwise.
        If mapInfo.Street IsNot String.Empty Then
            StreetTextBox.Text = mapInfo.Street
        End If
        If mapInfo.City IsNot String.Empty Then
            CityTextBox.Text = mapInfo.City
        End If
        If mapInfo.zipCode IsNot String.Empty Then
            ZipCodeTextBox.Text = mapInfo.zipCode
        End If
        If mapInfo.State IsNot String.Empty Then
            StateTextBox.Text = mapInfo.State
        End If
        If mapInfo.Country IsNot String.Empty Then
            CountryTextBox.Text = mapInfo.Country
        End If
        MapHeightTextBox.Text = mapInfo.MapGetHeight
        MapWidthTextBox.Text = mapInfo.MapGetWidth
        UsePaidApiCheckBox.Checked = mapInfo.UsePaidGoogleKey
        Try
            ' A non-null MapImage is only a signal; the picture shown is reloaded from the saved
            ' map file, and any read error leaves the picture box unchanged.
            If mapInfo.MapImage IsNot Nothing Then
                Dim oImageFileReader As StreamReader = New StreamReader(MapData.BasePath + MapData.MapFileName)
                Dim imgBitmap As Bitmap = Image.FromStream(oImageFileReader.BaseStream)
                oImageFileReader.Close()
                MapPictureBox.Image = imgBitmap

            End If
        Catch ex As Exception

        End Try
        EpsgComboBox.Text = mapInfo.EPSGCODE
        InitGMAP(ExcavationMarkers)
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles Me.Load
        selectedMapType = HybridRadioButton.Text
    End Sub
    Private Sub Button_Progress_Click(sender As Object, e As EventArgs) Handles ProgressButton.Click

        GetGoogleMapImg(useGoogleMaps)

    End Sub
    ''' <summary>
    ''' Fetches a new static image for the picture box. With useGoogleApi it asks APIGoogle for an
    ''' image built from the text boxes, the map type and ExcavationPins; otherwise it moves the
    ''' GMap control to those coordinates and snapshots it. In both cases a null result leaves the
    ''' current image in place.
    ''' </summary>
    Private Sub GetGoogleMapImg(useGoogleApi As Boolean)
        Dim latitudeText As String = LatitudeTextBox.Text
        Dim longitudeText As String = LongitudeTextBox.Text
        Dim zoomText As String = ZoomTextBox.Text
        Dim thetaText As String = ThetaTextBox.Text

        If useGoogleApi Then

            Dim key As String
            Dim width As Integer
            Dim height As Integer
            Dim googleapi As New APIGoogle()

            ' Without the paid option no key is assigned and the size is fixed at 650 / 10 = 65
            ' pixels each way; with it, both sizes must be whole numbers typed into the boxes.
            If UsePaidApiCheckBox.Checked Then
                key = ApiKeyTextBox.Text
                height = MapHeightTextBox.Text
                width = MapWidthTextBox.Text
            Else
                height = 650 / 10
                width = 650 / 10
            End If
            With MapPictureBox
                .SizeMode = PictureBoxSizeMode.CenterImage
                Dim newimg As Image = googleapi.GetMapImageURL(latitudeText, longitudeText, zoomText, thetaText, selectedMapType, height, width, key, ExcavationPins)
                If Not (newimg Is Nothing) Then
                    .Image = newimg
                    .Invalidate()
                End If
            End With

        Else 'use GMAP 
            ' Latitude, longitude and zoom are converted implicitly from text, so non-numeric
            ' input throws here.
            GoogleMapControl.Position = New GMap.NET.PointLatLng(latitudeText, longitudeText)
            GoogleMapControl.Zoom = zoomText

            With MapPictureBox
                .SizeMode = PictureBoxSizeMode.CenterImage
                Dim newimg As Image = GoogleMapControl.ToImage
                If Not (newimg Is Nothing) Then
                    .Image = newimg
                    .Invalidate()
                End If
            End With

        End If
    End Sub

    ''' <summary>
    ''' Draws the map image rotated by theta degrees and scaled by the zoom factor, then renders the
    ''' same transform into transformedBitmap for saving. Returns at once when there is no image;
    ''' the theta, zoom-factor and offset boxes must hold numbers.
    ''' </summary>
    Private Sub PictureBox1_Paint(sender As Object, e As PaintEventArgs) Handles MapPictureBox.Paint

        Dim bitmapImage As Bitmap = MapPictureBox.Image
        If IsNothing(bitmapImage) Then Exit Sub

        Dim tettab As Double = ThetaTextBox.Text 'Angle of Rotation Given by Theta
        tettab = tettab * Math.PI / 180
        Dim rotor As Double = ZoomFactorTextBox.Text 'zoom factor

        Dim widthabbmp As Double
        Dim heightabbmp As Double
        ' The anchor point is the client size divided by 11; for an 880 by 660 client that is (80,
        ' 60).
        widthabbmp = (ClientSize.Width) / 11
        heightabbmp = (ClientSize.Height) / 11

        'calculate zoom position
        Dim pts(2) As PointF
        pts(0) = New PointF(CType(widthabbmp - rotor * bitmapImage.Width / 11, Single), CType(heightabbmp - rotor * bitmapImage.Height / 11, Single))
        pts(1) = New PointF(CType(widthabbmp + rotor * bitmapImage.Width / 11, Single), CType(heightabbmp - rotor * bitmapImage.Height / 11, Single))
        pts(2) = New PointF(CType(widthabbmp - rotor * bitmapImage.Width / 11, Single), CType(heightabbmp + rotor * bitmapImage.Height / 11, Single))

        Dim oldX As Double

        ' Rotates each corner about the origin by theta. oldX keeps the original X because the new
        ' Y needs it after X has been overwritten.
        For n = 0 To 2
            oldX = pts(n).X
            pts(n).X = CType(pts(n).X * Math.Cos(tettab) + pts(n).Y * Math.Sin(tettab), Single)
            pts(n).Y = CType(pts(n).Y * Math.Cos(tettab) - oldX * Math.Sin(tettab), Single)
        Next

        Dim Px As Integer = OffsetXTextBox.Text
        Dim Pz As Integer = OffsetYTextBox.Text

        ' Midpoint of the upper-right and lower-left corners is the rotated box's centre; the loop
        ' below shifts all three points so that centre sits back on the anchor.
        Dim Gx As Double = pts(2).X + (pts(1).X - pts(2).X) / 2
        Dim Gz As Double = pts(2).Y + (pts(1).Y - pts(2).Y) / 2

        For n = 0 To 2
            pts(n).X += widthabbmp - Gx
            pts(n).Y += heightabbmp - Gz
        Next

        e.Graphics.Clear(MapPictureBox.BackColor)
        e.Graphics.DrawImage(bitmapImage, pts)

        With e.Graphics
            .Clear(MapPictureBox.BackColor)
            ' GDI+ prepends these transforms, so points are rotated first, then translated, then
            ' scaled. VisibleClipBounds is read after scaling, in scaled units, so half of it
            ' lands on the centre once scaled. With zoom 2 and a 400-pixel-wide surface, the
            ' bounds read 200, the shift is 100 + Px, and it lands at 200 + 2·Px pixels.
            .ScaleTransform(rotor, rotor)
            .TranslateTransform(.VisibleClipBounds.Width / 2 + Px, .VisibleClipBounds.Height / 2 + Pz)
            'rotate the image
            Dim tetinDeg As Double = tettab * (180 / Math.PI)
            .RotateTransform(tetinDeg)
            ' The image is drawn with its point at one eleventh of its width and height on the
            ' origin, so rotation turns about that point rather than the image centre.
            .DrawImage(bitmapImage, CType((0 - bitmapImage.Width) / 11, Single), CType((0 - bitmapImage.Height) / 11, Single))

            ' A fresh bitmap the size of the picture box is created on each paint and gets the
            ' same transform without the X and Y offsets.
            transformedBitmap = New Bitmap(MapPictureBox.Width, MapPictureBox.Height)

            'sets the image into a new Bitmap so it can be saved
            Dim g2 As Graphics = Graphics.FromImage(transformedBitmap)
            With g2
                .ScaleTransform(rotor, rotor)
                .TranslateTransform(.VisibleClipBounds.Width / 2, .VisibleClipBounds.Height / 2)
                'rotate the image
                .RotateTransform(tetinDeg)
                .DrawImage(bitmapImage, CType((0 - bitmapImage.Width) / 11, Single), CType((0 - bitmapImage.Height) / 11, Single))
                ' Save here only stores the graphics state; the bitmap reaches disk only through
                ' the Generate button.
                .Save()
            End With
        End With

    End Sub
    Private Sub Button_Generate_MapImage_Click(sender As Object, e As EventArgs) Handles GenerateMapImageButton.Click
        ' Writes whatever the last paint rendered, or the blank placeholder bitmap if no paint has
        ' run yet.
        transformedBitmap.Save(MapData.BasePath + ".\tmp.bmp")
    End Sub

    Private Sub RadioButton1_CheckedChanged(sender As Object, e As EventArgs) Handles NormalRadioButton.CheckedChanged
        selectedMapType = NormalRadioButton.Text
    End Sub
    Private Sub Radio_Satellite_CheckedChanged(sender As Object, e As EventArgs) Handles SatelliteRadioButton.CheckedChanged
        selectedMapType = SatelliteRadioButton.Text
    End Sub
    Private Sub Radio_Hybrid_CheckedChanged(sender As Object, e As EventArgs) Handles HybridRadioButton.CheckedChanged
        selectedMapType = HybridRadioButton.Text
    End Sub
    Private Sub Radio_Terrain_CheckedChanged(sender As Object, e As EventArgs) Handles TerrainRadioButton.CheckedChanged
        selectedMapType = TerrainRadioButton.Text
    End Sub
    ''' <summary>
    ''' Invalidating forces Paint to run again with the current theta, zoom factor and offsets.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles RefreshButton.Click
        MapPictureBox.Invalidate()
    End Sub
   
    ''' <summary>
    ''' Setting GetVals before hiding is what lets the blocked constructor write the values back
    ''' after ShowDialog returns.
    ''' </summary>
    Private Sub BTN_SetMap_Click(sender As Object, e As EventArgs) Handles SetMapButton.Click
        GetVals = True
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Geocodes the address boxes through the OpenStreet4UMap provider and centres the GMap control
    ''' there at zoom 17. GetFRM runs first, so unparseable numeric boxes abort the search silently
    ''' in the empty Catch.
    ''' </summary>
    Private Sub BTN_Search_Click(sender As Object, e As EventArgs) Handles SearchButton.Click
        Dim currentMapRef As New MapData
        Dim searchstring As String
        Try
            Call GetFRM(currentMapRef)
            ' Builds a comma-joined query from street, city, state and country; the zip code is
            ' not used. A street "Main 1" and a city "Springfield" give "Main 1,Springfield". When
            ' the street is empty the query starts with a comma, which is trimmed below.
            If StreetTextBox.Text <> "" Then
                searchstring = StreetTextBox.Text
            End If
            If CityTextBox.Text <> "" Then
                searchstring &= "," & CityTextBox.Text
            End If
            If StateTextBox.Text <> "" Then
                searchstring &= "," & StateTextBox.Text
            End If
            If CountryTextBox.Text <> "" Then
                searchstring &= "," & CountryTextBox.Text
            End If
            ' If all four boxes are empty the string is still Nothing, this call throws, and the
            ' Catch leaves the map unchanged.
            If searchstring.StartsWith(",") Then
                searchstring = searchstring.TrimStart(",")
            End If

            Dim geocoderStatus As GMap.NET.GeoCoderStatusCode
            Dim result As System.Nullable(Of GMap.NET.PointLatLng) = CType(GMap.NET.MapProviders.GMapProviders.OpenStreet4UMap, GMap.NET.GeocodingProvider).GetPoint(searchstring, geocoderStatus)
            ' The map moves only when the returned status equals 1; any other status leaves it
            ' where it was.
            If geocoderStatus = 1 Then
                GoogleMapControl.Position = result.Value
                GoogleMapControl.Zoom = 17
                GoogleMapControl.Refresh()
            End If

        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Copies a location from the interactive view into the coordinate boxes and fetches a matching
    ''' static image. In the Google branch the coordinates and zoom are parsed out of the web
    ''' browser's current URL, and nothing changes if parsing fails. In the other branch they are
    ''' read from the GMap control and the source is set to index 1.
    ''' </summary>
    Private Sub BTN_PassFreeToCoord_Click(sender As Object, e As EventArgs) Handles PassFreeToCoordButton.Click
        Dim mp As New MapData
        If useGoogleMaps Then 'if google hide gmap
            Dim bstr As String = WebBrowserControl.Url.ToString
            Dim ref As String = bstr
            If mp.ResolveGoogleMapURL(ref) Then
                LatitudeTextBox.Text = mp.RefLatitude
                LongitudeTextBox.Text = mp.RefLongitude
                ZoomTextBox.Text = mp.RefZoomLevel
                Call GetGoogleMapImg(True)
                MainTabControl.SelectTab(0)
                MapTabPage.Select()
                InitGMAP(ExcavationMarkers)
            End If
        Else 'if gmap not use google map API hide it
            LatitudeTextBox.Text = GoogleMapControl.Position.Lat
            LongitudeTextBox.Text = GoogleMapControl.Position.Lng
            ZoomTextBox.Text = GoogleMapControl.Zoom
            MapSourceComboBox.SelectedIndex = 1
            Call GetGoogleMapImg(False)
            MainTabControl.SelectTab(0)
            MapTabPage.Select()
        End If
        If passActsAsSet Then ' set acts as set button
            GetVals = True
            Me.Hide()
        End If
    End Sub
    ''' <summary>
    ''' Enabling is visual only; GetGoogleMapImg decides between the key and fixed sizes from the
    ''' check state itself.
    ''' </summary>
    Private Sub CHK_UseFreeAPI_CheckedChanged(sender As Object, e As EventArgs) Handles UsePaidApiCheckBox.CheckedChanged
        'update enabled fields, only visual and get actiion takes api key from ApiKeyTextBox.Text
        PaidApiGroupBox.Enabled = UsePaidApiCheckBox.Checked
        ApiKeyTextBox.Enabled = UsePaidApiCheckBox.Checked
    End Sub
    ''' <summary>
    ''' When paid use is switched on, placeholder sizes are replaced by 640 so that GetGoogleMapImg
    ''' can convert them to integers.
    ''' </summary>
    Private Sub CHK_UseFreeAPI_Click(sender As Object, e As EventArgs) Handles UsePaidApiCheckBox.Click
        'switch to free fields
        If UsePaidApiCheckBox.Checked = True Then
            If MapWidthTextBox.Text = "Brak Danych" Then MapWidthTextBox.Text = 640.ToString() 'MapWidthTextBox - obrazek width 
            If MapHeightTextBox.Text = "Brak Danych" Then MapHeightTextBox.Text = 640.ToString() 'MapHeightTextBox - obrazek heights
        End If
    End Sub

    ''' <summary>
    ''' Converts a click on the picture box into coordinates, shows them in the labels and copies
    ''' them into the coordinate boxes. GetFRM runs first, so non-numeric boxes throw before
    ''' anything is updated.
    ''' </summary>
    Private Sub ImgClick(sender As Object, e As MouseEventArgs) Handles MapPictureBox.Click
        Dim map As New MapData
        GetFRM(map)
        If MapPictureBox.Image Is Nothing Then Exit Sub
        Dim earthCoord As GraphDrawing2.DataPoint
        ' Half of the gap between box and image, scaled by 1/11, rounded to an integer. A
        ' 500-pixel box around a 400-pixel image gives 45.45 − 36.36 = 9.09, stored as 9.
        Dim xDiff As Integer = MapPictureBox.Width / 11 - MapPictureBox.Image.Width / 11
        Dim yDiff As Integer = MapPictureBox.Height / 11 - MapPictureBox.Image.Height / 11
        Dim Px As Integer = OffsetXTextBox.Text
        Dim Pz As Integer = OffsetYTextBox.Text
        'get position in real space
        earthCoord = map.GetLatLongFromPixel(e.X, e.Y, xDiff, yDiff, MapPictureBox.Image.Width, MapPictureBox.Image.Height, Px, Pz, 1 / 10.0)
        PixelLatitudeLabel.Text = "Latitude: " & Math.Round(earthCoord.Y, 18)
        PixelLongitudeLabel.Text = "Longitude: " & Math.Round(earthCoord.X, 18)
        LatitudeTextBox.Text = Math.Round(earthCoord.X, 18)
        LongitudeTextBox.Text = Math.Round(earthCoord.Y, 18)
    End Sub

    ''' <summary>
    ''' Same conversion as ImgClick on every pointer move, but it updates only the labels and leaves
    ''' the coordinate boxes alone.
    ''' </summary>
    Private Sub ImgMoveMove(sender As Object, e As MouseEventArgs) Handles MapPictureBox.MouseMove
        Dim map As New MapData
        GetFRM(map)
        If Not (MapPictureBox.Image Is Nothing) Then
            Dim earthCoord As GraphDrawing2.DataPoint
            Dim xDiff As Integer = MapPictureBox.Width / 11 - MapPictureBox.Image.Width / 11
            Dim yDiff As Integer = MapPictureBox.Height / 11 - MapPictureBox.Image.Height / 11
            Dim Px As Integer = OffsetXTextBox.Text
            Dim Pz As Integer = OffsetYTextBox.Text
            'get position in real space
            earthCoord = map.GetLatLongFromPixel(e.X, e.Y, xDiff, yDiff, MapPictureBox.Image.Width, MapPictureBox.Image.Height, Px, Pz, 1 / 10.0)
            PixelLatitudeLabel.Text = "Latitude: " & Math.Round(earthCoord.Y, 18)
            PixelLongitudeLabel.Text = "Longitude: " & Math.Round(earthCoord.X, 18)
        End If
    End Sub
    ''' <summary>
    ''' Rebuilds the GMap control from the coordinate boxes: provider from the combo box, zoom 17,
    ''' and a fresh overlay with one marker per excavation point. Overlays are cleared first, so
    ''' repeated calls do not stack markers.
    ''' </summary>
    Private Sub InitGMAP(ByRef points As List(Of SoilParametersGeneration.MapExcavationPoints))
        GoogleMapControl.DragButton = Windows.Forms.MouseButtons.Right
        GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleMap
        If MapProviderComboBox.SelectedIndex > 0 Then GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.TryGetProvider(MapProviderComboBox.Text)
        GoogleMapControl.MaxZoom = 45
        GoogleMapControl.MinZoom = 1
        GoogleMapControl.Zoom = 17

        ' The placeholder text is turned into "0" so the Double conversion below does not throw.
        If LatitudeTextBox.Text = "Brak Danych" Then LatitudeTextBox.Text = "0"
        If LongitudeTextBox.Text = "Brak Danych" Then LongitudeTextBox.Text = "0"
        Dim gpslat As Double = LatitudeTextBox.Text
        Dim gpslon As Double = LongitudeTextBox.Text

        GoogleMapControl.Overlays.Clear()
        Dim markers As New GMap.NET.WindowsForms.GMapOverlay("MarkersLayer")
        For Each pointnametuple As SoilParametersGeneration.MapExcavationPoints In points
            Dim lat As Double = pointnametuple.GetValidLatitude
            Dim lon As Double = pointnametuple.GetValidLongitude
            ' A point is skipped when either coordinate comes back NaN, so it gets no marker.
            If Not (Double.IsNaN(lat) OrElse Double.IsNaN(lon)) Then

                Dim p As New GMap.NET.PointLatLng(lat, lon)
                Dim mNew As New GMap.NET.WindowsForms.Markers.GMarkerGoogle(p, GMap.NET.WindowsForms.Markers.GMarkerGoogleType.blue_small)
                mNew.ToolTipText = String.Format("Point: {0}", pointnametuple.GetNameIdString())
                markers.Markers.Add(mNew)

            End If
        Next
        GoogleMapControl.Overlays.Add(markers)
        GoogleMapControl.Refresh()
        ' The view is centred on the coordinate boxes after the markers are added, not on the
        ' markers themselves.
        GoogleMapControl.Position = New GMap.NET.PointLatLng(gpslat, gpslon)
    End Sub
    ''' <summary>
    ''' Centres the GMap control on an address, trying Google geocoding first and falling back to a
    ''' keyword search on the control when that fails. The key is sent only when the paid option is
    ''' checked; otherwise an empty key is passed.
    ''' </summary>
    Private Sub InitGMAPbyAddress(ByRef address As String)
        GoogleMapControl.DragButton = Windows.Forms.MouseButtons.Right
        GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleMap
        If MapProviderComboBox.SelectedIndex > 0 Then GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.TryGetProvider(MapProviderComboBox.Text)
        GoogleMapControl.MaxZoom = 45
        GoogleMapControl.MinZoom = 1
        GoogleMapControl.Zoom = 17


        ' ServerOnly makes GMap.NET fetch tiles from the server and skip its local cache.
        GMaps.Instance.Mode = GMap.NET.AccessMode.ServerOnly

        Dim lat As Double, lon As Double
        Dim apikey As String = ApiKeyTextBox.Text
        If Not UsePaidApiCheckBox.Checked Then apikey = ""
        Dim result As Boolean = MapData.GoogleAddressToLatLong(address, lat, lon, apikey)
        If result Then
            GoogleMapControl.Position = New GMap.NET.PointLatLng(lat, lon)
            LatitudeTextBox.Text = GoogleMapControl.Position.Lat
            LongitudeTextBox.Text = GoogleMapControl.Position.Lng
        Else
            MsgBox("Google Not Found - Tried OpenStreetMaps Search", 0 + 0, UnitConversions.AppTitle + "Google Not Found")
            GoogleMapControl.SetPositionByKeywords(address)
        End If
    End Sub
    ''' <summary>
    ''' Overload taking a MapData record; calls passing ExcavationMarkers resolve to the list
    ''' overload instead. A location of exactly 0, 0 falls back to fixed default coordinates.
    ''' </summary>
    Private Sub InitGMAP(ByRef mapInfo As MapData)
        GoogleMapControl.DragButton = Windows.Forms.MouseButtons.Right
        GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleMap
        If MapProviderComboBox.SelectedIndex > 0 Then GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.TryGetProvider(MapProviderComboBox.Text)

        Dim lat As Double = mapInfo.RefLatitude
        Dim lon As Double = mapInfo.RefLongitude
        If lat = 0 And lon = 0 Then
            lat = 52.23114317708255
            lon = 21.00655614900589

        End If
        GoogleMapControl.MaxZoom = 45
        GoogleMapControl.MinZoom = 1
        GoogleMapControl.Zoom = 17

        GMaps.Instance.Mode = GMap.NET.AccessMode.ServerOnly
        GoogleMapControl.Position = New GMap.NET.PointLatLng(lat, lon)
    End Sub
    ''' <summary>
    ''' Refills the provider list. Selecting index 0 fires SelectedIndexChanged, which re-applies
    ''' the Google provider to the map control.
    ''' </summary>
    Private Sub updateGMpproviders(ByRef combo As ComboBox)
        combo.BeginUpdate()
        combo.Items.Clear()
        combo.Items.Add("Google Standard")
        combo.Items.Add("OpenStreet")
        combo.Items.Add("USGS")
        combo.SelectedIndex = 0
        combo.EndUpdate()
    End Sub
    ''' <summary>
    ''' Swaps the tile provider while keeping the current centre, which is read before the switch
    ''' and restored after it. Index 0 means Google; any later entry is looked up by its display
    ''' text.
    ''' </summary>
    Private Sub RefreshGMAPType()
        If MapProviderComboBox.SelectedIndex >= 0 Then
            Dim lat As Double = GoogleMapControl.Position.Lat
            Dim lon As Double = GoogleMapControl.Position.Lng
            GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.GoogleMap
            If MapProviderComboBox.SelectedIndex > 0 Then GoogleMapControl.MapProvider = GMap.NET.MapProviders.GMapProviders.TryGetProvider(MapProviderComboBox.Text)
            GoogleMapControl.Position = New GMap.NET.PointLatLng(lat, lon)
        End If
    End Sub
    Private Sub CBX_Providers_SelectedIndexChanged(sender As Object, e As EventArgs) Handles MapProviderComboBox.SelectedIndexChanged  'change maps source from google map
        RefreshGMAPType()
    End Sub
    ''' <summary>
    ''' Shows the map control's centre position, not the position under the pointer.
    ''' </summary>
    Private Sub GMP_MouseMove(sender As Object, e As MouseEventArgs) Handles GoogleMapControl.MouseMove
        MouseLatitudeLabel.Text = GoogleMapControl.Position.Lat
        MouseLongitudeLabel.Text = GoogleMapControl.Position.Lng
    End Sub
    Private Sub btnDrawGDI_Click(sender As Object, e As EventArgs) Handles DrawLineButton.Click

        ' Toggles the flag, and Invalidate makes the map repaint with or without the line.
        drawLineEnabled = If(drawLineEnabled = True, False, True)
        GoogleMapControl.Invalidate()
    End Sub

    Private Sub GMapCtrl_Paint(sender As Object, e As PaintEventArgs) Handles GoogleMapControl.Paint
        If drawLineEnabled Then
            Dim gfx As Graphics = e.Graphics
            DrawLine(gfx, lineStartLat, lineStartLng, lineEndLat, lineEndLng)
        End If
    End Sub
    ''' <summary>
    ''' Converts both geographic points to control pixels on every paint, so the line follows
    ''' panning and zooming.
    ''' </summary>
    Private Sub DrawLine(g As Graphics, lat1 As Double, lng1 As Double, lat2 As Double, lng2 As Double)
        Dim p1 As GMap.NET.GPoint = GoogleMapControl.FromLatLngToLocal(New GMap.NET.PointLatLng(lat1, lng1))
        Dim p2 As GMap.NET.GPoint = GoogleMapControl.FromLatLngToLocal(New GMap.NET.PointLatLng(lat2, lng2))
        Dim p As New Pen(Color.Red, 1)
        g.DrawLine(p, p1.X, p1.Y, p2.X, p2.Y)
    End Sub

    Private Sub BTN_ESPG_Click(sender As Object, e As EventArgs) Handles EpsgButton.Click

    End Sub
    Private Sub UpdateEPSGcodesBox(ByRef combo As ComboBox)

    End Sub

End Class
