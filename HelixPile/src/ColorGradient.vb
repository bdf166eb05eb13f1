Public Class ColorGradient
    Public MinValue As Double
    Public MaxValue As Double
    Public MinColor As Color
    Public MaxColor As Color
    Public PerimeterColor As Color
    Public ContourColor As Color

    Public ValueStep As Double
    Private minA, minR, minG, minB As Single
    Private maxA, maxR, maxG, maxB As Single

    Private initialized As Boolean = False
    Private Sub Initialize()
        ' Initialize these when we first go to interpolate...
        ' This is because the MinColor and MaxColor are public members
        ' And can be changed after construction...
        minA = MinColor.A
        minR = MinColor.R
        minG = MinColor.G
        minB = MinColor.B

        maxA = MaxColor.A
        maxR = MaxColor.R
        maxG = MaxColor.G
        maxB = MaxColor.B

        initialized = True
    End Sub
    Public Function InterpolateColor(ByVal value As Double) As Color
        'If we are outside of range then return the extremes...
        If (value <= MinValue) Then
            Return MinColor
        ElseIf (value >= MaxValue) Then
            Return MaxColor
        End If


        'OK, we're inside the range, need to color it in...


        If Not initialized Then Initialize()

        Try

            Dim r As Single = CSng((value - MinValue) / (MaxValue - MinValue))

            Dim a As Single = minA + (maxA - minA) * r
            Dim g As Single = minG + (maxG - minG) * r
            Dim b As Single = minB + (maxB - minB) * r
            Return System.Drawing.Color.FromArgb(CInt(a), CInt(minR + (maxR - minR) * r), CInt(g), CInt(b))

        Catch ex As Exception
            Beep()

        End Try


    End Function


End Class
