''' <summary>
''' Maps a length along a pile to an elevation z, either linearly as length times one inclination or
''' through a spline fitted to (length, z) pairs, with useSingleValue choosing the form in every
''' method. getZ and getPoint share that evaluation, copyme, save and load handle only the active
''' form, and save writes one tab-separated line to file number 1 that load reads back from a
''' reader. Draw2DSection samples getZ to plot the centred profile into a picture box.
''' </summary>
Public Class VerticalGeometry

    ''' <summary>
    ''' If you have a pile inclined with respect the vertical, inclination is the measure of the angle
    ''' </summary>
    ''' <remarks></remarks>
    Public inclination As Double
    Public ZSpline As SplinesLORNETIA = New SplinesLORNETIA
    Public useSingleValue As Boolean = True
    Public Sub New()
    End Sub
    Public Sub New(ByVal inclination)
        Me.inclination = inclination
        useSingleValue = True
    End Sub
    Public Sub New(ByVal L(), ByVal z())
        Me.ZSpline = New SplinesLORNETIA(L, z)
        useSingleValue = False
    End Sub

    Dim graph As graphics2dLORNETIA = New graphics2dLORNETIA()

    ''' <summary>
    ''' Only the active form is copied; the other field keeps its default in the copy.
    ''' </summary>
    Public Function copyme()
        Dim copia = New VerticalGeometry()
        If useSingleValue = True Then
            copia.useSingleValue = Me.useSingleValue
            copia.inclination = Me.inclination
        Else
            copia.useSingleValue = Me.useSingleValue
            copia.ZSpline = Me.ZSpline.copyme
        End If
        Return copia
    End Function
    ''' <summary>
    ''' File number 1 must already be open; both forms share the same label, so load tells them
    ''' apart by token count alone.
    ''' </summary>
    Public Sub save()
        If useSingleValue Then
            PrintLine(1, vbTab & "inclination =" & inclination)
        Else
            Dim stringaX = ""
            For i = 0 To ZSpline.x.Count - 1
                stringaX += vbTab & ZSpline.x(i) & vbTab & ZSpline.y(i)
            Next
            PrintLine(1, vbTab & "inclination =" & stringaX)
        End If
    End Sub
    Public Sub load(ByVal sr)
        ' Removing empty entries leaves two tokens for the single form, upper bound 1, and 2n+1
        ' tokens for n spline pairs, upper bound 2n.
        Dim v As String() = sr.ReadLine().Split(New String() {vbTab, "="}, StringSplitOptions.RemoveEmptyEntries)
        If v.GetUpperBound(0) = 1 Then
            useSingleValue = True
            inclination = v(1)
        Else
            useSingleValue = False
            Dim ll(v.GetUpperBound(0) / 2) As Double
            Dim zz(v.GetUpperBound(0) / 2) As Double
            ' With three pairs the upper bound is 6, so i runs 0 to 2 and reads tokens 1 and 2 up
            ' to 5 and 6.
            For i = 0 To v.GetUpperBound(0) / 2 - 1
                ll(i) = v(i * 2 + 1)
                zz(i) = v(i * 2 + 2)
            Next
            ZSpline = New SplinesLORNETIA(ll, zz)
        End If

    End Sub

    ''' <summary>
    ''' The late-bound point must expose getL and a settable z.
    ''' </summary>
    Public Sub getPoint(ByRef point As Object)
        Dim l = point.getL
        If useSingleValue Then
            point.z = l * inclination
        Else

            point.z = ZSpline.SplineValue(l)

        End If
    End Sub

    Public Function getZ(ByRef Li As Double)
        Dim va
        If useSingleValue = True Then
            va = Li * inclination
        Else
            va = ZSpline.SplineValue(Li)
        End If
        Return va
    End Function

    Public Sub Draw2DSection(ByRef illustration As PictureBox, ByRef graphics As Drawing.Graphics, ByRef Lf As Double)

        With graph
            .define(illustration, illustration.BackColor, False, 0)
            .clearBackGround()
        End With


        Dim L0 As Double = 0
        Dim Ltot = Lf - L0
        Dim DZtot As Double = getZ(Lf) - getZ(L0)

        Dim penna As Pen = New Pen(Brushes.Black, 3)
        Dim pennaTerreno As Pen = New Pen(Brushes.DimGray, 1)
        ' If DZtot is zero the height ratio becomes infinity, so Math.Min keeps the width ratio.
        Dim spess As Single = 20 * Math.Min(graph.width / (Ltot), graph.height / (DZtot))


        Dim nL = 40
        For i = 0 To nL - 1

            ' For Lf = 10 the first segment runs from -5 to -4.75, centring the profile on the
            ' origin.
            Dim Li1 = i * Lf / nL - Ltot / 2

            Dim Li2 = (i + 1) * Lf / nL - Ltot / 2

            Dim z1 As Double = getZ(i * Lf / nL) - DZtot / 2
            Dim z2 As Double = getZ((i + 1) * Lf / nL) - DZtot / 2


            graph.drawline(penna, Li1, Li2, z1, z2, spess, spess)
        Next

        ' Circles mark both ends of the profile.
        graph.drawFillCircle(penna, Brushes.DarkSlateGray, 2 * 0.07 * Lf, spess, L0 - Ltot / 2,
                             getZ(0) - DZtot / 2, False)

        graph.drawFillCircle(penna, Brushes.DarkSlateGray, 2 * 0.07 * Lf, spess, Lf - Ltot / 2,
                             getZ(Lf) - DZtot / 2, False)


        graph.drawCartesian(penna, Brushes.DarkSlateGray, "Elevation", "Length",
                            -graph._originX * 20, -graph._originY * 2.5, 3)

        graph.RenderInPicture(graphics)

    End Sub
End Class
