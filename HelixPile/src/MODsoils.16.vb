' Holds one soil sample record: its place, date, depth, unit system and soil layer. The
' constructor fills in defaults and takes its layer from the current project. ToString writes the
' record's fields as one delimited line and then hands the soil layer to SoilToString.
Option Strict Off
Option Explicit On
Partial Module MODsoils


    Public Class DataBaseSoil
        Public City As String
        Public Country As String
        Public State As String
        Public Zip As String
        Public MyDate As String
        Public Coordinate As GraphDrawing2.DataPoint
        Public SampleDepth As Double
        Public UnitSystem As Integer
        Public MySoil As New EarthPressure.SoilLayer2

        Public Sub New()
            Me.City = "New city"
            Me.Country = "New country"
            Me.State = " "
            Me.Zip = CStr(1)
            Me.Coordinate.X = 0.0
            Me.Coordinate.Y = 0.0
            Me.SampleDepth = 1.0
            MyDate = Today.ToString
            ' The project's Sleeves collection must already hold item 1 when this runs. It
            ' replaces the layer created in the field declaration.
            MySoil = MOD_3D_Project.Project3D.Sleeves.Item(1)
        End Sub

        ''This subroutine or function converts the contents of a class into
        ''a txt file - with delimiters
        Public Function ToString(ByRef MyVER As String, ByRef D As String) As String
            Dim Txt As String = ""
            ' Field order here is the order in the text file, with the header line ending in
            ' vbCrLf.
            Txt &= Me.City & D & Me.Country & D & Me.State & D & Me.Zip & D & CStr(Me.Coordinate.X) & D & CStr(Me.Coordinate.Y) & D & CStr(Me.SampleDepth) & D & Me.MyDate & D & CStr(Me.UnitSystem) & vbCrLf
            ' Txt already holds the header line, so the header is written before the soil layer's
            ' text.
            MODsoils.SoilToString(Txt, Me.MySoil, D, MyVER)
            Return Txt
        End Function

    End Class
End Module
