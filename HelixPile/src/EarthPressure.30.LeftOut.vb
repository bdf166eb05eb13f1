Partial Module EarthPressure

    Public Class ProjectInfo2
        ''' <summary>
        ''' This SoilLayer2 is created by the field initializer but is replaced in the constructor,
        ''' because field initializers run before the constructor body.
        ''' </summary>
        Public Describer As New SoilLayer2(True)


        Public City As String = "N/A"
        Public Country As String = "N/A"
        Public State As String = "N/A"
        Public ProjectReference As String = 0
        Public MyDate As String

        Public Location As GraphDrawing2.DataPoint
        Public GroundLevel As Double
        Public UnitSystem As Integer

        Sub New()

            Location.X = 8
            Location.Y = 8
            GroundLevel = 9

            ' Today.ToString formats the date with the current culture, so the stored text varies
            ' with the machine's settings.
            MyDate = Today.ToString
            Describer = CountryLookup.Project3D.Sleeves(0)
        End Sub

        Public Function ToString(ByRef digits As String, ByRef separator As String) As String
            Dim c As String
            ' The header fields are joined with separator. SoilToString then receives c with the
            ' layer, separator and digits, and the function returns whatever c holds after that
            ' call.
            c = City & separator & Country & separator & State & separator & ProjectReference & separator & Location.X & separator & Location.Y & separator & GroundLevel & separator & MyDate & separator & UnitSystem & "APC Marine Structure Data"

            SoilToString(c, Describer, separator, digits)

            Return c
        End Function


    End Class

End Module
