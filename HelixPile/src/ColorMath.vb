''' <summary>
''' Maps a value in vmin..vmax to a colour on a blue–cyan–green–yellow–red scale, or to a relative
''' position on a colour bar; both functions replace a zero range with a small divisor.
''' </summary>
Module ColorMath
    Sub getColorFromValue(v As Object, vmin As Object, vmax As Object)

    End Sub
    Friend Function getColor(v As Object, vmin As Object, vmax As Object, Optional lineal As Object = False)

        Dim colors As Integer = 1020
        Dim c As New System.Drawing.Color
        c = System.Drawing.Color.Black
        Dim Div As Double = vmax - vmin
        If Div = 0 Then Div = 100 * GeometryHelpers.Epsilon

        ' p runs from 0 to 1020 across the range, in four bands of 255. Example: the midpoint
        ' value gives p=510, which is pure green (0, 255, 0).
        Dim p As Object = (v - vmin) * colors / Div

        If lineal Then
            p = colors - Math.Sqrt(colors - p)
        End If

        If p < 0 Then p = -p

        If p <= 255 Then
            c = System.Drawing.Color.FromArgb(0, Int(p), 255)
        ElseIf p <= 2 * 255 Then
            c = System.Drawing.Color.FromArgb(0, 255, 255 - Int(p - 255))
        ElseIf p <= 765 Then
            c = System.Drawing.Color.FromArgb(Int(p - 2 * 255), 255, 0)
        Else
            c = System.Drawing.Color.FromArgb(255, 255 - Int(p - 765), 0)
        End If
        getColor = c

    End Function
    Friend Function getColorBarPosition(v As Object, vmin As Object, vmax As Object, Optional lineal As Object = False)

        Dim Div As Double = vmax - vmin
        If Div = 0 Then Div = BinaryResources.GetDouble(9)
        If lineal Then
            getColorBarPosition = 1 - (v - vmin) / Div
        Else
            getColorBarPosition = (v - vmin) / Div
        End If


    End Function


End Module
