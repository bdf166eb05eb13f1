''' <summary>
''' Τμήμα Κώδικα που αναπτύχθηκε για τις ανάγκες της εφαρμογής DeepFnd
''' </summary>
Partial Module GraphDrawing2

#Region "Logic"

#Region "Copy Subroutines"

    ''' <summary>
    ''' Copies each point into a new DataPoint, so the array never shares point objects with the
    ''' list. A Nothing list makes the target Nothing. An empty list is set to Nothing, but
    ''' execution goes on: m becomes -1 and ReDim target(0 To -1) leaves a zero-length array as the
    ''' final result.
    ''' </summary>
    Public Sub DpointListCopyToArray(ByRef source As List(Of DataPoint), ByRef target() As DataPoint)

        ' Αντιγραφή πινάκα t στον πίνακα t
        If source Is Nothing Then target = Nothing : Exit Sub
        If source.Count = 0 Then target = Nothing

        Dim m As Int32 = source.Count - 1
        ReDim target(0 To m)

        For i As Int32 = 0 To m
            target(i) = New DataPoint With {.X = source(i).X, .Y = source(i).Y}
        Next

    End Sub

    ''' <summary>
    ''' Returns a new list of new DataPoint objects with the same X and Y values, so changes to the
    ''' copy do not reach the source. A Nothing source gives Nothing; an empty source gives an empty
    ''' list.
    ''' </summary>
    Public Function DpointListCopy(ByRef source As List(Of DataPoint)) As List(Of DataPoint)
        ' Αντιγραφή πινάκα t στον πίνακα t
        Dim result As New List(Of DataPoint)

        If source Is Nothing Then Return Nothing

        For i As Int32 = 0 To source.Count - 1
            result.Add(New DataPoint With {.X = source(i).X, .Y = source(i).Y})
        Next

        Return result

    End Function

    ''' <summary>
    ''' Appends copies of the array's points to the list passed in, so points already in the target
    ''' stay in front. A Nothing array makes the target Nothing. A zero-length array, whose upper
    ''' bound is -1, replaces the target with a new empty list.
    ''' </summary>
    Public Sub DpointArrayCopyToList(ByRef source() As DataPoint, ByRef target As List(Of DataPoint))

        ' Αντιγραφή πίνακα t στον πινακα t1
        If source Is Nothing Then target = Nothing : Exit Sub
        If source.GetUpperBound(0) < 0 Then target = New List(Of DataPoint) : Exit Sub

        For i As Int32 = 0 To source.GetUpperBound(0)
            target.Add(New DataPoint With {.X = source(i).X, .Y = source(i).Y})
        Next
    End Sub

#End Region

    ''' <summary>
    ''' Writes the style as comma-terminated fields. The order here must match the reads in
    ''' DataSerriesSettingsFromString. Colours are stored as ARGB integers and Booleans as their
    ''' default string form. An empty title or subtitle is replaced by a single space on the
    ''' caller's object, because ds is ByRef, so no field is written empty.
    ''' </summary>
    Public Function DataSerriesSettingsToString(ByRef ds As SeriesStyle)
        If ds.Title = "" Then ds.Title = " "
        If ds.Subtitle = "" Then ds.Subtitle = " "

        Dim mys As String
        ' mys starts as Nothing; VB string concatenation treats it as empty, so the first +=
        ' yields just the title and a comma.
        mys += ds.Title & ","
        mys += ds.Subtitle & ","
        mys += ds.ShowLine & ","
        mys += ds.ShowSymbols & ","
        mys += ds.LinePen.Color.ToArgb & ","
        mys += ds.LinePen.Width & ","
        mys += ds.LineWidth & ","
        mys += ds.MarkerSize & ","
        mys += ds.LineColor.ToArgb & ","
        mys += ds.BackColor.ToArgb & ","
        mys += ds.LineStyle & ","
        mys += ds.ShowCaption & ","
        mys += ds.ShowDataLabels & ","
        mys += ds.FillArea & ","
        mys += ds.Priority & ","
        mys += ds.ShowBars & ","
        mys += ds.Smooth & ","

        Return mys

    End Function

    ''' <summary>
    ''' Reads the fields back in the order DataSerriesSettingsToString wrote them. Every call passes
    ''' the same pos, so each read continues where the last one stopped. Each string is implicitly
    ''' converted to the type of the property it is assigned to.
    ''' </summary>
    Public Function DataSerriesSettingsFromString(ByRef text As String, ByRef ds As SeriesStyle, ByRef sep As String, ByRef pos As Int32)

        ' Preparing Data 
        Dim s As String

        ds.Title = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.Subtitle = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.ShowLine = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.ShowSymbols = UnitConversions.GetTextToCharNew(text, pos, ","c)

        Dim m As Int32
        ' The pen colour comes back as an ARGB integer and is rebuilt into a new Pen. The pen
        ' width is read from the next field, so the two must stay adjacent.
        m = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.LinePen = New Pen(Color.FromArgb(m))

        ds.LinePen.Width = UnitConversions.GetTextToCharNew(text, pos, ","c)
        s = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.LineWidth = s
        ds.MarkerSize = UnitConversions.GetTextToCharNew(text, pos, ","c)

        m = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.LineColor = Color.FromArgb(m)

        m = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.BackColor = Color.FromArgb(m)

        ds.LineStyle = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.ShowCaption = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.ShowDataLabels = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.FillArea = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ' The fill brush is not stored in the text. It is rebuilt from BackColor, so it must be
        ' created after BackColor has been read.
        ds.FillBrush = New SolidBrush(ds.BackColor)
        ds.Priority = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.ShowBars = UnitConversions.GetTextToCharNew(text, pos, ","c)
        ds.Smooth = UnitConversions.GetTextToCharNew(text, pos, ","c)

    End Function

#Region "Drawing Routines"

    ''' <summary>
    ''' Sets pixels per data unit from the pixel span (xEnd - xStart, yEnd - yStart) and the data
    ''' range. Which steps run depends on the flags, and later steps overwrite earlier ones.
    ''' </summary>
    Public Sub SetDrawingScales(ByRef settings As GraphSettings, ByRef xEnd As Int32, ByRef yEnd As Int32, ByRef xStart As Int32, ByRef yStart As Int32)

        Dim xl As Double
        ' xl is log10 of Xmin only when Xmin is at least 10; otherwise it stays 0. The log axis
        ' then counts decades from 10^0.
        If settings.Xmin >= 10 Then xl = Math.Log(settings.Xmin, 10)

        If settings.ShowGrid Then
            Try
                settings.XScale = (xEnd - xStart) / Math.Abs(settings.Xmax - settings.Xmin)
                settings.YScale = (yEnd - yStart) / Math.Abs(settings.Ymax - settings.Ymin)
            Catch ex As Exception

            End Try
        End If

        ' With a log X axis the scale is pixels per decade. For example, xStart=0, xEnd=500,
        ' Xmin=100 and Xmax=10000 give xl=2 and 500/(4-2) = 250 pixels per decade.
        If settings.ShowLegend Then
            settings.XScale = (xEnd - xStart) / Math.Abs(settings.Xmax - settings.Xmin)
            If settings.LogXAxis Then
                settings.XScale = (xEnd - xStart) / (Math.Log(settings.Xmax, 10) - xl)
            End If
        End If

        ' The two branches pair with DrawDataSeries. Without DrawCurve the scale is negative and
        ' measured from Ymin. With DrawCurve it is positive, and DrawDataSeries measures from Ymax
        ' with the sign flipped. In both cases larger Y values plot higher on screen.
        If settings.ShowTicks Then
            If settings.DrawCurve Then
                settings.YScale = (yEnd - yStart) / Math.Abs(settings.Ymax - settings.Ymin)
            Else
                settings.YScale = (-(yEnd - yStart)) / Math.Abs(settings.Ymax - settings.Ymin)
            End If
        End If

        ' On a linear X axis with ShowLabels, both scales take the smaller magnitude and keep
        ' their own sign, giving equal units on both axes. For example, XScale=5 and YScale=-2
        ' make XScale = (5/5)*2 = 2.
        If settings.LogXAxis = False Then
            If settings.ShowLabels Then
                If Math.Abs(settings.XScale) > Math.Abs(settings.YScale) Then
                    settings.XScale = (settings.XScale / Math.Abs(settings.XScale)) * Math.Abs(settings.YScale)
                Else
                    settings.YScale = (settings.YScale / Math.Abs(settings.YScale)) * Math.Abs(settings.XScale)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Υπολόγισμος κλίμακας μετατροπής πραγματικών δεδομένων για εκτύπωση
    ''' </summary>
    Public Sub SetDrawingScaleActual(ByRef g As Graphics, ByRef settings As GraphSettings, ByRef db As ProjectInfoHelper.ProjectInfo2, ByRef ScaleF As Double)

        ' Υπολόγισμος κλίμακας μετατροπής πραγματικών δεδομένων για εκτύπωση, σε mm2
        Dim gf1 As Int32 = g.DpiX * 1 / 25.4 * 210
        ' Converts 210 mm to device pixels as dpi/25.4*210. At 96 dpi that is 793.7, which the
        ' Int32 conversion rounds to 794.
        Dim gf2 As Int32 = g.DpiY * 1 / 25.4 * 210

        ' Υπολογισμός σχήματος
        Dim db1 As Double = gf1 / ScaleF
        ' Dividing the pixel count by ScaleF gives the pixels per drawing unit at the requested
        ' scale.
        Dim db2 As Double = gf2 / ScaleF

        ' Υπολογισμός κλίμακας σχήματος
        If db.UnitSystem > 1 Then
            ' When UnitSystem is above 1, the per-unit scale is divided by 1000.
            db1 = db1 / 1000
            db2 = db2 / 1000
        End If

        settings.XScale = db1
        settings.YScale = db2

    End Sub

    ''' <summary>
    ''' Σχεδιασμός γραφμάτων
    ''' </summary>
    Public Sub DrawDataSeries(ByRef g As Graphics, ByVal d1 As Double, ByVal d2 As Double, ByRef ds As SeriesStyle,
                                  ByRef settings As GraphSettings, ByRef d3() As Double, ByRef d4() As Double, ByVal nd2 As Int32, ByRef fips As Font)
        ' d1 and d2 are the pixel origin, d3 and d4 hold the X and Y values, and nd2 is the last
        ' index drawn. Pixel values are stored in Int32 variables, so each computed coordinate is
        ' rounded.
        Dim d5 As Double = settings.XScale
        Dim d6 As Double = settings.YScale

        ' Υπολογισμός μειωμένων ορίων
        Dim xl As Double : Dim f0 As Int32 : Dim i As Int32 : Dim f1 As Int32
        Dim ps As Pen : Dim f4 As Int32 : Dim f5 As Int32 : Dim f6 As Int32 : Dim f7 As Int32 : Dim f8 As Double
        Dim f9 As Double : Dim Str As String : Dim s As New SolidBrush(Color.Black)

        Dim nnd2 As Int32 = nd2
        ' An nd2 below 1 means drawing up to the last element of d3. d4 must be at least that
        ' long.
        If (nnd2 < 1) Then nnd2 = d3.GetUpperBound(0)

        '   Σχεδιάζοντας Γράφημα 
        If settings.Xmin >= 0 Then xl = Math.Log(settings.Xmin, 10)
        ' Any exception inside the block ends drawing silently, leaving what was already drawn.
        ' This includes an index past the end when fewer than two values are given.
        Try
            ' A reversed X axis measures from Xmax with the sign flipped. With Xmin=0, Xmax=10,
            ' XScale=20, d1=50 and x=3, the pixel is 50+3*20=110, or 50+(3-10)*-1*20=190 when
            ' reversed.
            If settings.ReverseXAxis = False Then : f0 = 1 : f8 = settings.Xmin : Else : f0 = -1 : f8 = settings.Xmax : End If
            If settings.DrawCurve = False Then : f1 = 1 : f9 = settings.Ymin : Else : f1 = -1 : f9 = settings.Ymax : End If

            '   Για τα δεδομένα των γραμμών
            ps = ds.LinePen

            ' Ορίσμος φίλτρου κατεύθυνσης Χ,Υ για γράφημα
            f4 = d1 + (d3(1) - f8) * f0 * d5
            ' The pen's start position is taken from index 1, not 0. The first segment of the
            ' loops below therefore runs from point 1 to point 0 before continuing forward.
            If settings.LogXAxis Then f4 = d1 + (Math.Log(d3(1), 10) - xl) * f0 * d5

            f5 = d2 + (d4(1) - f9) * f1 * d6

            If settings.LogXAxis = False Then
                '   DRAW LINES SERRIES LOG SCALE OFF

                '   Σχεδιασμός ΧΜ.
                '   Γραμμική ή Καμπύλη
                If ds.LineWidth = 0 Then
                    ' A LineWidth of 0 draws connecting lines only. Each end point becomes the
                    ' start of the next segment.
                    For i = 0 To nnd2
                        f6 = d1 + (d3(i) - f8) * f0 * d5
                        f7 = d2 + (d4(i) - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός ΧΜ + Κουκίδα.
                If ds.LineWidth > 0 Then

                    '   Σχεδιασμός πρώτης κουκίδας
                    DrawMark(g, f4, f5, ds)

                    ' Σχεδιασμός αρχέιων κουκίδων και γραμμών
                    For i = 0 To nnd2
                        ' A LineWidth above 0 adds a DrawMark marker at every point as well as the
                        ' first start position. A negative LineWidth draws neither lines nor
                        ' markers.
                        f6 = d1 + (d3(i) - f8) * f0 * d5
                        f7 = d2 + (d4(i) - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        DrawMark(g, f6, f7, ds)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός πληροφοριών σημάτων επάνω στη γραφική καμπύλη
                '// Αισθαντικό σημείο ετικετας Χ και Υ
                If ds.ShowCaption = True And ds.ShowDataLabels = True Then
                    ' The label loops start at index 1, so point 0 never gets a label. Text is
                    ' drawn 42 pixels left of and 26 pixels above the point.
                    For i = 1 To nnd2
                        f4 = d1 + (d3(i) - f8) * f0 * d5
                        f5 = d2 + (d4(i) - f9) * f1 * d6
                        ' When both flags are set, each point is labelled "[x,y]" with both values
                        ' rounded to three decimals.
                        Str = "[" & Math.Round(d3(i), 3) & "," & Math.Round(d4(i), 3) & "]"
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = False And ds.ShowDataLabels = True Then
                    '// Μόνο Χ
                    For i = 1 To nnd2
                        f4 = d1 + (d3(i) - f8) * f0 * d5
                        f5 = d2 + (d4(i) - f9) * f1 * d6
                        ' With only ShowDataLabels set, the label is just the Y value.
                        Str = Math.Round(d4(i), 3)
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = True And ds.ShowDataLabels = False Then
                    '// Μόνο Υ
                    For i = 1 To nnd2
                        f4 = d1 + (d3(i) - f8) * f0 * d5
                        f5 = d2 + (d4(i) - f9) * f1 * d6
                        ' With only ShowCaption set, the label is just the X value.
                        Str = Math.Round(d3(i), 3).ToString
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                End If

            Else

                'DRAW LINES SERRIES LOG SCALE ON
                'Σχεδιασμός ΧΜ.
                'Γραμμική ή Καμπύλη
                If ds.LineWidth = 0 Then
                    For i = 0 To nnd2
                        ' On the log axis, X is placed by decades above xl. Here xl is log10 of
                        ' Xmin whenever Xmin is at least 0, unlike SetDrawingScales, which uses 10
                        ' as the threshold. Y stays linear.
                        f6 = d1 + ((Math.Log(d3(i), 10) - xl) * f0 * d5)
                        f7 = d2 + (d4(i) - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός ΧΜ + Κουκίδα.
                If ds.LineWidth > 0 Then

                    '   Σχεδιασμός πρώτης κουκίδας
                    DrawMark(g, f4, f5, ds)

                    ' Σχεδιασμός αρχέιων κουκίδων και γραμμών
                    For i = 0 To nnd2
                        ' Same marker drawing as the linear branch, with X placed on the log
                        ' scale.
                        f6 = d1 + ((Math.Log(d3(i), 10) - xl) * f0 * d5)
                        f7 = d2 + (d4(i) - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        DrawMark(g, f6, f7, ds)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός πληροφοριών σημάτων επάνω στη γραφική καμπύλη
                '// Αισθαντικό σημείο ετικετας Χ και Υ
                If ds.ShowCaption = True And ds.ShowDataLabels = True Then
                    For i = 1 To nnd2
                        ' Label positions use the log X position, but the label text shows the raw
                        ' X value, not its logarithm.
                        f4 = d1 + (Math.Log(d3(i), 10) - xl) * f0 * d5
                        f5 = d2 + (d4(i) - f9) * f1 * d6
                        Str = "[" & Math.Round(d3(i), 3) & "," & Math.Round(d4(i), 3) & "]"
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = False And ds.ShowDataLabels = True Then
                    '// Μόνο Χ
                    For i = 1 To nnd2
                        f4 = d1 + (Math.Log(d3(i), 10) - xl) * f0 * d5
                        f5 = d2 + (d4(i) - f9) * f1 * d6
                        Str = Math.Round(d4(i), 3)
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = True And ds.ShowDataLabels = False Then
                    '// Μόνο Υ
                    For i = 1 To nnd2
                        f4 = d1 + (Math.Log(d3(i), 10) - xl) * f0 * d5
                        f5 = d2 + (d4(i) - f9) * f1 * d6
                        Str = Math.Round(d3(i), 3).ToString
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Σχεδιασμός γραφμάτων
    ''' </summary>
    Public Sub DrawDataSeries(ByRef g As Graphics, ByVal d1 As Double, ByVal d2 As Double, ByRef ds As SeriesStyle,
                                  ByRef settings As GraphSettings, ByRef d3() As DataPoint, ByVal nd2 As Int32, ByRef fips As Font)
        ' Same drawing as the array overload, but X and Y come from each DataPoint instead of two
        ' parallel arrays.
        Dim d5 As Double = settings.XScale
        Dim d6 As Double = settings.YScale

        ' Υπολογισμός μειωμένων ορίων
        Dim xl As Double : Dim f0 As Int32 : Dim i As Int32 : Dim f1 As Int32
        Dim ps As Pen : Dim f4 As Int32 : Dim f5 As Int32 : Dim f6 As Int32 : Dim f7 As Int32 : Dim f8 As Double
        Dim f9 As Double : Dim Str As String : Dim s As New SolidBrush(Color.Black)

        Dim nnd2 As Int32 = nd2
        ' An nd2 below 1 again means the array's upper bound. Only one array needs to be long
        ' enough here.
        If (nnd2 < 1) Then nnd2 = d3.GetUpperBound(0)

        '   Σχεδιάζοντας Γράφημα 
        If settings.Xmin >= 0 Then xl = Math.Log(settings.Xmin, 10)
        ' Any failure, such as fewer than two points, is caught and ends drawing without a
        ' message.
        Try
            If settings.ReverseXAxis = False Then : f0 = 1 : f8 = settings.Xmin : Else : f0 = -1 : f8 = settings.Xmax : End If
            If settings.DrawCurve = False Then : f1 = 1 : f9 = settings.Ymin : Else : f1 = -1 : f9 = settings.Ymax : End If

            '   Για τα δεδομένα των γραμμών
            ps = ds.LinePen

            ' Ορίσμος φίλτρου κατεύθυνσης Χ,Υ για γράφημα
            f4 = d1 + (d3(1).X - f8) * f0 * d5
            ' As in the array overload, drawing starts at point 1, so the first segment goes from
            ' point 1 back to point 0.
            If settings.LogXAxis Then f4 = d1 + (Math.Log(d3(1).X, 10) - xl) * f0 * d5

            f5 = d2 + (d3(1).Y - f9) * f1 * d6

            If settings.LogXAxis = False Then
                '   DRAW LINES SERRIES LOG SCALE OFF

                '   Σχεδιασμός ΧΜ.
                '   Γραμμική ή Καμπύλη
                If ds.LineWidth = 0 Then
                    ' LineWidth 0 gives plain connected lines; values above 0 add markers;
                    ' negative values draw nothing here.
                    For i = 0 To nnd2
                        f6 = d1 + (d3(i).X - f8) * f0 * d5
                        f7 = d2 + (d3(i).Y - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός ΧΜ + Κουκίδα.
                If ds.LineWidth > 0 Then

                    '   Σχεδιασμός πρώτης κουκίδας
                    DrawMark(g, f4, f5, ds)

                    ' Σχεδιασμός αρχέιων κουκίδων και γραμμών
                    For i = 0 To nnd2
                        ' Each DrawMark call receives the rounded pixel position of the current
                        ' point after its segment is drawn.
                        f6 = d1 + (d3(i).X - f8) * f0 * d5
                        f7 = d2 + (d3(i).Y - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        DrawMark(g, f6, f7, ds)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός πληροφοριών σημάτων επάνω στη γραφική καμπύλη
                '// Αισθαντικό σημείο ετικετας Χ και Υ
                If ds.ShowCaption = True And ds.ShowDataLabels = True Then
                    ' Labels skip point 0 and are offset 42 pixels left and 26 pixels up from the
                    ' point.
                    For i = 1 To nnd2
                        f4 = d1 + (d3(i).X - f8) * f0 * d5
                        f5 = d2 + (d3(i).Y - f9) * f1 * d6
                        Str = "[" & Math.Round(d3(i).X, 3) & "," & Math.Round(d3(i).Y, 3) & "]"
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = False And ds.ShowDataLabels = True Then
                    '// Μόνο Χ
                    For i = 1 To nnd2
                        f4 = d1 + (d3(i).X - f8) * f0 * d5
                        f5 = d2 + (d3(i).Y - f9) * f1 * d6
                        ' Only ShowDataLabels: the rounded Y value alone.
                        Str = Math.Round(d3(i).Y, 3)
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = True And ds.ShowDataLabels = False Then
                    '// Μόνο Υ
                    For i = 1 To nnd2
                        f4 = d1 + (d3(i).X - f8) * f0 * d5
                        f5 = d2 + (d3(i).Y - f9) * f1 * d6
                        ' Only ShowCaption: the rounded X value alone.
                        Str = Math.Round(d3(i).X, 3).ToString
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                End If

            Else

                'DRAW LINES SERRIES LOG SCALE ON
                'Σχεδιασμός ΧΜ.
                'Γραμμική ή Καμπύλη
                If ds.LineWidth = 0 Then
                    For i = 0 To nnd2
                        ' On the log X axis, X becomes log10(X) minus xl, times the per-decade
                        ' scale. X values must be positive for a finite position.
                        f6 = d1 + ((Math.Log(d3(i).X, 10) - xl) * f0 * d5)
                        f7 = d2 + (d3(i).Y - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός ΧΜ + Κουκίδα.
                If ds.LineWidth > 0 Then

                    '   Σχεδιασμός πρώτης κουκίδας
                    DrawMark(g, f4, f5, ds)

                    ' Σχεδιασμός αρχέιων κουκίδων και γραμμών
                    For i = 0 To nnd2
                        ' Same marker drawing as the linear branch, with X placed on the log
                        ' scale.
                        f6 = d1 + ((Math.Log(d3(i).X, 10) - xl) * f0 * d5)
                        f7 = d2 + (d3(i).Y - f9) * f1 * d6
                        g.DrawLine(ps, f4, f5, f6, f7)
                        DrawMark(g, f6, f7, ds)
                        f4 = f6 : f5 = f7
                    Next i
                End If

                '   Σχεδιασμός πληροφοριών σημάτων επάνω στη γραφική καμπύλη
                '// Αισθαντικό σημείο ετικετας Χ και Υ
                If ds.ShowCaption = True And ds.ShowDataLabels = True Then
                    For i = 1 To nnd2
                        ' Labels sit at log-scaled positions but print the raw X and Y values
                        ' rounded to three decimals.
                        f4 = d1 + (Math.Log(d3(i).X, 10) - xl) * f0 * d5
                        f5 = d2 + (d3(i).Y - f9) * f1 * d6
                        Str = "[" & Math.Round(d3(i).X, 3) & "," & Math.Round(d3(i).Y, 3) & "]"
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = False And ds.ShowDataLabels = True Then
                    '// Μόνο Χ
                    For i = 1 To nnd2
                        f4 = d1 + (Math.Log(d3(i).X, 10) - xl) * f0 * d5
                        f5 = d2 + (d3(i).Y - f9) * f1 * d6
                        Str = Math.Round(d3(i).Y, 3)
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                ElseIf ds.ShowCaption = True And ds.ShowDataLabels = False Then
                    '// Μόνο Υ
                    For i = 1 To nnd2
                        ' Only ShowCaption on the log axis: the raw X value rounded to three
                        ' decimals.
                        f4 = d1 + (Math.Log(d3(i).X, 10) - xl) * f0 * d5
                        f5 = d2 + (d3(i).Y - f9) * f1 * d6
                        Str = Math.Round(d3(i).X, 3).ToString
                        g.DrawString(Str, fips, s, (f4 - 42), (f5 - 26))
                    Next i
                End If
            End If

        Catch ex As Exception

        End Try

    End Sub

#End Region

#End Region

End Module
