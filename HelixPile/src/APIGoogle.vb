' Fetches map images from the Google Static Maps API and computes ground distance per pixel for a
' zoom level and latitude. GetMapImageURL builds the request URL from the center, zoom, map type,
' markers and an optional size and key, then passes it to GetImageFromURL, which downloads and
' decodes the bitmap. Download failures are shown in a message box and give back Nothing instead
' of throwing. The two shared scale functions use the same formula, the feet version dividing by
' one more constant.
Option Explicit On
Imports System.IO
Imports System.Net
Imports System.Windows.Forms

Public Class APIGoogle

    Public urlPrincipal As String
    Public endereco As String

    Function GetMapImageURL(lat As String, lng As String, z As String, angle As String, mapType As String, ByRef SizeH As Integer, ByRef SizeW As Integer, ByRef MyKey As String, ByRef Markers As String) As Image
        Dim myImage As Image = Nothing
        Dim _key As String = ""

        ' The size and key are appended only when MyKey is non-empty, so a request without a key
        ' also carries no size.
        If MyKey <> "" Then _key = "&size=" & SizeW & "x" & SizeH & "&key=" & MyKey

        Try
            Using client As New WebClient
                ' Markers follows a fixed green marker style with label G; none of the inputs are
                ' URL-encoded here.
                Dim url As String = "https://maps.googleapis.com/maps/api/staticmap?center=" & lat & "," &
                                    lng & "&markers=color:green%7Clabel:G%7C" & Markers & "&zoom=" & z &
                                    "&maptype=" & mapType & _key
                myImage = GetImageFromURL(url)
                client.Dispose()
            End Using
        Catch ex As System.Net.WebException
            ' Only web exceptions are caught at this level; GetImageFromURL handles its own
            ' errors, so the returned image may still be Nothing.
            MessageBox.Show(ex.Message)
        End Try
        Return myImage
    End Function

    Function GetImageFromURL(url As String) As Image
        Dim myImage As Image = Nothing
        Try
            If Not String.IsNullOrWhiteSpace(url) Then
                Using response As WebResponse = WebRequest.Create(url.Trim).GetResponse()
                    Using stream As Stream = response.GetResponseStream()
                        ' Copying into a new Bitmap lets the image outlive the response stream,
                        ' which is closed when these Using blocks end.
                        myImage = New Bitmap(Drawing.Image.FromStream(stream))
                    End Using
                End Using
            End If
        Catch ex As Exception
            ' Any failure, including data that is not a valid image, shows this message and leaves
            ' the result as Nothing.
            MessageBox.Show(String.Format("{0} : {1}", "Error loading map image", ex.Message), "Error retrieving map", MessageBoxButtons.OK, CType(NumericConstants.GetInt(174), MessageBoxIcon))
        End Try
        Return myImage
    End Function

    Shared Function GetPixelMetersPerPixel(ByRef zoomLevel As Double, ByRef latDeg As Double) As Double
        Dim pixelMetersPerPixel As Double

        ' The scale falls geometrically as zoomLevel rises and shrinks with the cosine of the
        ' latitude after the latitude is multiplied by a constant ratio; neither ByRef argument is
        ' modified.
        pixelMetersPerPixel = NumericConstants.GetDouble(2836) * Math.Cos(latDeg * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(90)) / (NumericConstants.GetDouble(11) ^ zoomLevel)

        Return pixelMetersPerPixel
    End Function

    Shared Function GetPixelFeetPerPixel(ByRef zoomLevel As Double, ByRef latDeg As Double) As Double
        Dim pixelFeetPerPixel As Double

        ' This is the meters expression divided by one further constant, so changes to one formula
        ' must be matched in the other.
        pixelFeetPerPixel = NumericConstants.GetDouble(2836) * Math.Cos(latDeg * NumericConstants.GetDouble(10) / NumericConstants.GetDouble(90)) / (NumericConstants.GetDouble(11) ^ zoomLevel) / NumericConstants.GetDouble(448)

        Return pixelFeetPerPixel
    End Function

End Class
