Partial Module GraphDrawing2

    ''' <summary>
    ''' Hit-tests a polyline. It returns True when the point (Scale, delta) lies on the outline of
    ''' the band around any segment joining consecutive data points 0 to i, and False otherwise.
    ''' Data values become pixel positions measured from myx and myy, using the scales in settings.
    ''' Points is read late-bound only for its Width and Height, and ds is not read. xarray and
    ''' yarray must hold at least i + 1 elements; when i is below 1 the loop never runs and the
    ''' result stays False.
    ''' </summary>
    Public Function DetectDataSeries(ByRef Points As Object, ByVal Scale As Integer, ByVal delta As Integer, ByVal myx As Double, ByVal myy As Double, ByRef ds As SeriesStyle, ByRef settings As GraphSettings, ByRef xarray() As Double, ByRef yarray() As Double, ByVal i As Integer) As Boolean

        ' The result stays False unless an outline is hit; the loop then sets it to True and stops
        ' at the first match.
        DetectDataSeries = False

        ' These stored scales apply only when ShowGrid is False; otherwise both are recomputed
        ' below from the drawing size.
        Dim mySc As Double = settings.XScale
        Dim mySCy As Double = settings.YScale
        Dim cx As Integer
        Dim lx, ly As Integer
        Dim cy As Integer
        Dim calcx As Double
        Dim calcy As Double
        Dim pomX, pomY As Integer

        Dim tmpGP As New Drawing2D.GraphicsPath
        Dim Pen1 As New Pen(Color.Black)
        Pen1.Width = 1

        If settings.ShowGrid Then
            ' Pixels per data unit across the width left after myx and a 40-pixel reserve. For
            ' example, Width 500, myx 50, Xmin 0.8 and Xmax 1.5 give 410 / 0.7, about 585.7. If
            ' Xmax equals Xmin, or Ymax equals Ymin, the scale becomes infinite and the Integer
            ' conversions below fail with an overflow.
            mySc = ((Points.Width - myx - 40) / Math.Abs((settings.Xmax - settings.Xmin)))
            mySCy = ((Points.Height - myy - 60) / Math.Abs((settings.Ymax - settings.Ymin)))
        End If

        ' With ReverseXAxis set, the origin moves to Xmax and pomX flips the sign, so x maps to
        ' myx + (Xmax - x) * scale and larger values land further left. Otherwise x maps to myx +
        ' (x - Xmin) * scale.
        If settings.ReverseXAxis = False Then
            pomX = 1
            calcx = settings.Xmin
        Else
            pomX = -1
            calcx = settings.Xmax
        End If

        ' DrawCurve picks the vertical orientation the same way. When True, Ymax maps to myy and
        ' smaller values get larger pixel y by (Ymax - y) * scale. When False, Ymin maps to myy
        ' and larger values get larger pixel y.
        If settings.DrawCurve = False Then
            pomY = 1
            calcy = settings.Ymin
        Else
            pomY = -1
            calcy = settings.Ymax
        End If

        ' Point 0 only seeds the previous position. Assigning the Double result to an Integer
        ' rounds it to the nearest pixel, with halves going to even. Continuing the example,
        ' xarray(0) = 1.15 gives 50 + 0.35 * 585.7, about 255.
        lx = myx + ((xarray(0) - calcx) * pomX * mySc)
        ly = myy + ((yarray(0) - calcy) * pomY * mySCy)
        For j As Integer = 1 To i
            'Klasična metoda, kojom se posebno tretira svaka točka.
            'In this method each point is treated individually.
            cx = myx + ((xarray(j) - calcx) * pomX * mySc)
            ' Each later point j becomes the end (cx, cy) of a segment that starts at the previous
            ' point (lx, ly).
            cy = myy + ((yarray(j) - calcy) * pomY * mySCy)

            'Metoda, kod koje se duž med tačkama predstavlja nizom poligona:
            tmpGP.AddLine(lx - 1, ly, lx + 1, ly)
            ' The four lines trace a band two pixels wide around the segment: across the start,
            ' along the right edge to the end, across the end, and back along the left edge.
            tmpGP.AddLine(lx + 1, ly, cx + 1, cy)
            tmpGP.AddLine(cx - 1, cy, cx + 1, cy)
            tmpGP.AddLine(cx - 1, cy, lx - 1, ly)
            ' IsOutlineVisible tests only the stroked outline, not the enclosed area. A point
            ' counts as a hit when it lies within the 1-pixel pen's width of one of those lines.
            If tmpGP.IsOutlineVisible(Scale, delta, Pen1) Then
                DetectDataSeries = True
                Exit For
            End If
            ' The current end becomes the next segment's start, so each point is converted to
            ' pixels only once.
            lx = cx
            ly = cy
            ' Reset empties the path, so each segment is tested on its own outline rather than
            ' together with every earlier segment.
            tmpGP.Reset()
        Next

    End Function

    ''' <summary>
    ''' Fills settings with the defaults for one graph type: the X range 0.8 to 1.5, fixed scales of
    ''' 9, black frame and axis pens, grey grid, zero-line and tick pens, and the axis captions.
    ''' grNumber and dsCount are not read, and Ymin and Ymax keep whatever the caller set.
    ''' </summary>
    Public Sub DefaultSlurryFSGraphSettings(ByRef settings As GraphSettings, ByVal grNumber As Integer, ByVal dsCount As Integer)

        settings.Xmin = 0.8
        settings.Xmax = 1.5

        settings.FramePen = New Pen(Color.Black)
        settings.AxisPen = New Pen(Color.Black)
        settings.FramePen.Width = 1
        settings.AxisPen.Width = 1
        ' With ShowGrid True, DetectDataSeries derives its scales from the drawing size. The
        ' stored XScale and YScale of 9 are read as they are only where nothing recomputes them,
        ' for example by the print routines when ShowLegend or ShowTicks is off.
        settings.ShowGrid = True
        settings.XScale = 9
        settings.YScale = 9

        settings.ShowFill = True
        settings.AbsoluteLabels = True
        settings.PlotWidth = 50
        settings.ShowBorder = True
        settings.ShowAxisNames = True
        settings.PlotHeight = 50
        settings.ShowPoints = False
        settings.AutoScale = False
        ' The print routines use MinValue as the step between labelled X ticks and MaxValue as the
        ' step between the small ticks inside each interval. With Xmin 0.8, Xmax 1.5 and a step of
        ' 9, only the tick at 0.8 is labelled. Its small ticks at 1.8 to 8.8 all lie past Xmax, so
        ' none of them is drawn.
        settings.MinValue = 9
        settings.MaxValue = 1
        ' When printing, Enabled False suppresses the right-hand axis and the full-width line at
        ' each labelled Y level. Visible False suppresses the full-width lines at the small Y
        ' ticks.
        settings.Enabled = False
        settings.Visible = False
        ' Offset is the Y step between labelled ticks, counted down from Ymax; Spacing is the step
        ' of the small Y ticks between them.
        settings.Offset = 0.5
        settings.Spacing = 0.1
        settings.ReverseXAxis = False
        ' With DrawCurve True, Ymax maps to the top offset in DetectDataSeries, and the print
        ' routines choose their first vertical-axis layout.
        settings.DrawCurve = True

        settings.MinorGridPen = New Pen(Color.DarkGray)
        settings.MajorGridPen = New Pen(Color.Gray)
        settings.MinorGridPen.Width = 1
        settings.MajorGridPen.Width = 1

        settings.ZeroLinePen = New Pen(Color.DarkGray)
        settings.TickPen = New Pen(Color.Gray)
        settings.ZeroLinePen.Width = 1
        settings.TickPen.Width = 1
        settings.XLabel = "vs Fs"
        settings.YLabel = "Depth"
        settings.IsSelected = True
        settings.SelectedIndex = 3

    End Sub

    ''' <summary>
    ''' Same defaults as DefaultSlurryFSGraphSettings except for a wider X range reaching 15.5,
    ''' finer X tick steps and a different X caption.
    ''' </summary>
    Public Sub DefaultSlurryTHGraphSettings(ByRef settings As GraphSettings, ByVal grNumber As Integer, ByVal dsCount As Integer)

        settings.Xmin = 0.8
        settings.Xmax = 15.5

        settings.FramePen = New Pen(Color.Black)
        settings.AxisPen = New Pen(Color.Black)
        settings.FramePen.Width = 1
        settings.AxisPen.Width = 1
        settings.ShowGrid = True
        settings.XScale = 9
        settings.YScale = 9

        settings.ShowFill = True
        settings.AbsoluteLabels = True
        settings.PlotWidth = 50
        settings.ShowBorder = True
        settings.ShowAxisNames = True
        settings.PlotHeight = 50
        settings.ShowPoints = False
        settings.AutoScale = False
        ' Here labelled X ticks fall every 0.5 from 0.8 (0.8, 1.3, ..., 15.3). With AbsoluteLabels
        ' on, each interval also gets small ticks every 0.1, nominally four of them, for example
        ' 0.9 to 1.2 after 0.8.
        settings.MinValue = 0.5
        settings.MaxValue = 0.1
        settings.Enabled = False
        settings.Visible = False
        settings.Offset = 0.5
        settings.Spacing = 0.1
        settings.ReverseXAxis = False
        settings.DrawCurve = True

        settings.MinorGridPen = New Pen(Color.DarkGray)
        settings.MajorGridPen = New Pen(Color.Gray)
        settings.MinorGridPen.Width = 1
        settings.MajorGridPen.Width = 1

        settings.ZeroLinePen = New Pen(Color.DarkGray)
        settings.TickPen = New Pen(Color.Gray)
        settings.ZeroLinePen.Width = 1
        settings.TickPen.Width = 1
        settings.XLabel = "T-H diagram"
        settings.YLabel = "Depth"
        settings.IsSelected = True
        settings.SelectedIndex = 3

    End Sub

    ''' <summary>
    ''' Replaces data with a one-element array that holds a default style: a solid pen of width 1.5
    ''' in col, symbols on, and captions, data labels and fill off.
    ''' </summary>
    Public Sub DefaultDataSeriesSettings(ByRef data() As SeriesStyle, ByVal col As Color)

        ' ReDim without Preserve discards whatever the array held before, so every earlier series
        ' style is lost.
        ReDim data(0)
        With data(0)
            .LinePen = New Pen(col)
            .LinePen.Width = 1.5
            .LinePen.DashStyle = Drawing.Drawing2D.DashStyle.Solid
            .ShowSymbols = True
            ' LineWidth holds the marker shape index read by LoadGraphSeriesForm, where 4 selects
            ' the diamond option.
            .LineWidth = 4
            .MarkerSize = 5
            ' LineColor is the marker colour that LoadGraphSeriesForm shows. It stays blue
            ' whatever col is; only the pen takes col.
            .LineColor = Color.Blue
            .BackColor = Color.Empty
            .UseBackColor = False
            .ShowCaption = False
            .ShowDataLabels = False
            .FillArea = False
            .FillBrush = New SolidBrush(Color.Empty)
        End With

    End Sub

    ''' <summary>
    ''' Applies the same defaults as DefaultDataSeriesSettings to one existing style instead of
    ''' rebuilding an array. col is passed ByRef but is only read.
    ''' </summary>
    Public Sub DefaultSingleDataSeriesSettings(ByRef Mysettings As SeriesStyle, ByRef col As Color)

        With Mysettings
            .LinePen = New Pen(col)
            .LinePen.Width = 1.5
            .LinePen.DashStyle = Drawing.Drawing2D.DashStyle.Solid
            .ShowSymbols = True
            .LineWidth = 4
            .MarkerSize = 5
            .LineColor = Color.Blue
            .BackColor = Color.Empty
            .UseBackColor = False
            .ShowCaption = False
            .ShowDataLabels = False
            .FillArea = False
            .FillBrush = New SolidBrush(Color.Empty)
        End With

    End Sub

    ''' <summary>
    ''' Picks a palette colour by index and brightens it if it is dark. An index outside 0 to 137
    ''' yields the black fallback, which passes through the same adjustment unchanged.
    ''' </summary>
    Public Function GetAdjustedSystemColor(ByVal index As Integer) As System.Drawing.Color
        Return EnsureReadableColor(GetSystemColor(index))
    End Function
    Private Function EnsureReadableColor(ByVal sc As System.Drawing.Color) As System.Drawing.Color
        ' Weighted brightness using the usual luma weights. Below 128, every channel is multiplied
        ' by 1.5 and capped at 255. DarkRed (139, 0, 0) has a brightness of about 41.6, so it
        ' becomes (208, 0, 0), because CInt rounds 208.5 to the even value. Channels at 0 stay 0,
        ' so pure black comes back black.
        If 0.299 * sc.R + 0.587 * sc.G + 0.114 * sc.B < 128 Then
            ' Return lightened color
            Dim factor As Double = 1.5
            Dim r As Integer = Math.Min(255, CInt(sc.R * factor))
            Dim g As Integer = Math.Min(255, CInt(sc.G * factor))
            Dim b As Integer = Math.Min(255, CInt(sc.B * factor))
            ' FromArgb with three arguments gives a fully opaque colour, so this branch drops any
            ' alpha. Transparent (index 130) has all channels at 255, so it takes the Else branch
            ' and is returned unchanged.
            Return System.Drawing.Color.FromArgb(r, g, b)
        Else
            Return sc
        End If
    End Function
    ''' <summary>
    ''' Maps indexes 0 to 137 to named colours in alphabetical order of their names. Any other
    ''' index, including a negative one, falls through to the Black initial value; index 7 also
    ''' returns Black.
    ''' </summary>
    Public Function GetSystemColor(ByVal index As Integer) As System.Drawing.Color
        Dim systemColor As System.Drawing.Color = System.Drawing.Color.Black
        Select Case index
            Case 0
                systemColor = System.Drawing.Color.AliceBlue
            Case 1
                systemColor = System.Drawing.Color.AntiqueWhite
            Case 2
                systemColor = System.Drawing.Color.Aqua
            Case 3
                systemColor = System.Drawing.Color.Aquamarine
            Case 4
                systemColor = System.Drawing.Color.Azure
            Case 5
                systemColor = System.Drawing.Color.Beige
            Case 6
                systemColor = System.Drawing.Color.Bisque
            Case 7
                systemColor = System.Drawing.Color.Black
            Case 8
                systemColor = System.Drawing.Color.BlanchedAlmond
            Case 9
                systemColor = System.Drawing.Color.Blue
            Case 10
                systemColor = System.Drawing.Color.Brown
            Case 11
                systemColor = System.Drawing.Color.BurlyWood
            Case 12
                systemColor = System.Drawing.Color.CadetBlue
            Case 13
                systemColor = System.Drawing.Color.Chartreuse
            Case 14
                systemColor = System.Drawing.Color.Chocolate
            Case 15
                systemColor = System.Drawing.Color.Coral
            Case 16
                systemColor = System.Drawing.Color.CornflowerBlue
            Case 17
                systemColor = System.Drawing.Color.Cornsilk
            Case 18
                systemColor = System.Drawing.Color.Crimson
            Case 19
                systemColor = System.Drawing.Color.Cyan
            Case 20
                systemColor = System.Drawing.Color.DarkBlue
            Case 21
                systemColor = System.Drawing.Color.DarkCyan
            Case 22
                systemColor = System.Drawing.Color.DarkGoldenrod
            Case 23
                systemColor = System.Drawing.Color.DarkGray
            Case 24
                systemColor = System.Drawing.Color.DarkGreen
            Case 25
                systemColor = System.Drawing.Color.DarkKhaki
            Case 26
                systemColor = System.Drawing.Color.DarkMagenta
            Case 27
                systemColor = System.Drawing.Color.DarkOliveGreen
            Case 28
                systemColor = System.Drawing.Color.DarkOrange
            Case 29
                systemColor = System.Drawing.Color.DarkOrchid
            Case 30
                systemColor = System.Drawing.Color.DarkRed
            Case 31
                systemColor = System.Drawing.Color.DarkSalmon
            Case 32
                systemColor = System.Drawing.Color.DarkSeaGreen
            Case 33
                systemColor = System.Drawing.Color.DarkSlateBlue
            Case 34
                systemColor = System.Drawing.Color.DarkTurquoise
            Case 35
                systemColor = System.Drawing.Color.DarkViolet
            Case 36
                systemColor = System.Drawing.Color.DeepPink
            Case 37
                systemColor = System.Drawing.Color.DeepSkyBlue
            Case 38
                systemColor = System.Drawing.Color.DimGray
            Case 39
                systemColor = System.Drawing.Color.DodgerBlue
            Case 40
                systemColor = System.Drawing.Color.Firebrick
            Case 41
                systemColor = System.Drawing.Color.FloralWhite
            Case 42
                systemColor = System.Drawing.Color.ForestGreen
            Case 43
                systemColor = System.Drawing.Color.Fuchsia
            Case 44
                systemColor = System.Drawing.Color.Gainsboro
            Case 45
                systemColor = System.Drawing.Color.GhostWhite
            Case 46
                systemColor = System.Drawing.Color.Gold
            Case 47
                systemColor = System.Drawing.Color.Goldenrod
            Case 48
                systemColor = System.Drawing.Color.Gray
            Case 49
                systemColor = System.Drawing.Color.Green
            Case 50
                systemColor = System.Drawing.Color.GreenYellow
            Case 51
                systemColor = System.Drawing.Color.Honeydew
            Case 52
                systemColor = System.Drawing.Color.HotPink
            Case 53
                systemColor = System.Drawing.Color.IndianRed
            Case 54
                systemColor = System.Drawing.Color.Indigo
            Case 55
                systemColor = System.Drawing.Color.Ivory
            Case 56
                systemColor = System.Drawing.Color.Khaki
            Case 57
                systemColor = System.Drawing.Color.Lavender
            Case 58
                systemColor = System.Drawing.Color.LavenderBlush
            Case 59
                systemColor = System.Drawing.Color.LawnGreen
            Case 60
                systemColor = System.Drawing.Color.LemonChiffon
            Case 61
                systemColor = System.Drawing.Color.LightBlue
            Case 62
                systemColor = System.Drawing.Color.LightCoral
            Case 63
                systemColor = System.Drawing.Color.LightCyan
            Case 64
                systemColor = System.Drawing.Color.LightGoldenrodYellow
            Case 65
                systemColor = System.Drawing.Color.LightGray
            Case 66
                systemColor = System.Drawing.Color.LightGreen
            Case 67
                systemColor = System.Drawing.Color.LightPink
            Case 68
                systemColor = System.Drawing.Color.LightSalmon
            Case 69
                systemColor = System.Drawing.Color.LightSeaGreen
            Case 70
                systemColor = System.Drawing.Color.LightSkyBlue
            Case 71
                systemColor = System.Drawing.Color.LightSlateGray
            Case 72
                systemColor = System.Drawing.Color.LightSteelBlue
            Case 73
                systemColor = System.Drawing.Color.LightYellow
            Case 74
                systemColor = System.Drawing.Color.Lime
            Case 75
                systemColor = System.Drawing.Color.LimeGreen
            Case 76
                systemColor = System.Drawing.Color.Linen
            Case 77
                systemColor = System.Drawing.Color.Magenta
            Case 78
                systemColor = System.Drawing.Color.Maroon
            Case 79
                systemColor = System.Drawing.Color.MediumAquamarine
            Case 80
                systemColor = System.Drawing.Color.MediumBlue
            Case 81
                systemColor = System.Drawing.Color.MediumOrchid
            Case 82
                systemColor = System.Drawing.Color.MediumPurple
            Case 83
                systemColor = System.Drawing.Color.MediumSeaGreen
            Case 84
                systemColor = System.Drawing.Color.MediumSlateBlue
            Case 85
                systemColor = System.Drawing.Color.MediumSpringGreen
            Case 86
                systemColor = System.Drawing.Color.MediumTurquoise
            Case 87
                systemColor = System.Drawing.Color.MediumVioletRed
            Case 88
                systemColor = System.Drawing.Color.MidnightBlue
            Case 89
                systemColor = System.Drawing.Color.MintCream
            Case 90
                systemColor = System.Drawing.Color.MistyRose
            Case 91
                systemColor = System.Drawing.Color.Moccasin
            Case 92
                systemColor = System.Drawing.Color.NavajoWhite
            Case 93
                systemColor = System.Drawing.Color.Navy
            Case 94
                systemColor = System.Drawing.Color.OldLace
            Case 95
                systemColor = System.Drawing.Color.Olive
            Case 96
                systemColor = System.Drawing.Color.OliveDrab
            Case 97
                systemColor = System.Drawing.Color.Orange
            Case 98
                systemColor = System.Drawing.Color.OrangeRed
            Case 99
                systemColor = System.Drawing.Color.Orchid
            Case 100
                systemColor = System.Drawing.Color.PaleGoldenrod
            Case 101
                systemColor = System.Drawing.Color.PaleTurquoise
            Case 102
                systemColor = System.Drawing.Color.PaleVioletRed
            Case 103
                systemColor = System.Drawing.Color.PapayaWhip
            Case 104
                systemColor = System.Drawing.Color.PeachPuff
            Case 105
                systemColor = System.Drawing.Color.Peru
            Case 106
                systemColor = System.Drawing.Color.Pink
            Case 107
                systemColor = System.Drawing.Color.Plum
            Case 108
                systemColor = System.Drawing.Color.PowderBlue
            Case 109
                systemColor = System.Drawing.Color.Purple
            Case 110
                systemColor = System.Drawing.Color.Red
            Case 111
                systemColor = System.Drawing.Color.RosyBrown
            Case 112
                systemColor = System.Drawing.Color.RoyalBlue
            Case 113
                systemColor = System.Drawing.Color.SaddleBrown
            Case 114
                systemColor = System.Drawing.Color.Salmon
            Case 115
                systemColor = System.Drawing.Color.SandyBrown
            Case 116
                systemColor = System.Drawing.Color.SeaGreen
            Case 117
                systemColor = System.Drawing.Color.SeaShell
            Case 118
                systemColor = System.Drawing.Color.Sienna
            Case 119
                systemColor = System.Drawing.Color.Silver
            Case 120
                systemColor = System.Drawing.Color.SkyBlue
            Case 121
                systemColor = System.Drawing.Color.SlateBlue
            Case 122
                systemColor = System.Drawing.Color.SlateGray
            Case 123
                systemColor = System.Drawing.Color.Snow
            Case 124
                systemColor = System.Drawing.Color.SpringGreen
            Case 125
                systemColor = System.Drawing.Color.SteelBlue
            Case 126
                systemColor = System.Drawing.Color.Tan
            Case 127
                systemColor = System.Drawing.Color.Teal
            Case 128
                systemColor = System.Drawing.Color.Thistle
            Case 129
                systemColor = System.Drawing.Color.Tomato
            Case 130
                systemColor = System.Drawing.Color.Transparent
            Case 131
                systemColor = System.Drawing.Color.Turquoise
            Case 132
                systemColor = System.Drawing.Color.Violet
            Case 133
                systemColor = System.Drawing.Color.Wheat
            Case 134
                systemColor = System.Drawing.Color.White
            Case 135
                systemColor = System.Drawing.Color.WhiteSmoke
            Case 136
                systemColor = System.Drawing.Color.Yellow
            Case 137
                systemColor = System.Drawing.Color.YellowGreen
        End Select
        Return systemColor
    End Function

    ''' <summary>
    ''' Styles the series numbered dsn: fixed pen colours for 0 to 5 and a palette colour for later
    ''' series, a dashed pen of width 2, lines and symbols shown, and a marker shape taken from dsn.
    ''' yearCount is stored as LineStyle, and CustomIndex selects palette colours.
    ''' </summary>
    Public Sub SetGeneralDataSeriesSettings(ByVal dsn As Integer, ByRef dsNum As SeriesStyle, ByVal yearCount As Integer, ByVal CustomIndex As Integer)

        Dim Myvalue As Integer = dsn
        dsNum.Title = dsn

        ' The new pen starts out black, so a negative dsn, which matches no Case, keeps a black
        ' pen.
        dsNum.LinePen = New Pen(Color.Black)

        Select Case dsn
            Case 0
                dsNum.LinePen.Color = Color.Black
            Case 1
                dsNum.LinePen.Color = Color.Blue
            Case 2
                dsNum.LinePen.Color = Color.Red
            Case 3
                dsNum.LinePen.Color = Color.Gray
            Case 4
                dsNum.LinePen.Color = Color.Brown
            Case 5
                dsNum.LinePen.Color = Color.Orange
            ' From series 6 onwards the pen colour comes from GetSystemColor, so two series with
            ' the same CustomIndex share a colour.
            Case Is > 5
                dsNum.LinePen.Color = GetSystemColor(CustomIndex)
        End Select

        dsNum.LinePen.Width = 2
        dsNum.LinePen.DashStyle = Drawing.Drawing2D.DashStyle.Dash
        dsNum.LineStyle = yearCount
        dsNum.ShowLine = True
        dsNum.ShowSymbols = True

        'Ako je više Single Microzon-a, treba haching da bude drugačiji svaki...
        If dsn > 5 Then
            ' Rnd returns a value from 0 up to but not including 1, so Int(53 * Rnd()) is a whole
            ' number from 0 to 52. It replaces dsn as the shape value.
            Myvalue = CInt(Int(53 * Rnd()))
        End If

        ' LineWidth doubles as the marker shape index that LoadGraphSeriesForm reads: 0 circle, 1
        ' square, 2 cross, 3 triangle, 4 diamond. Series 0 to 5 therefore get shapes by their
        ' number, while a random value above 5 selects none of those options.
        dsNum.LineWidth = Myvalue
        dsNum.MarkerSize = 5

        dsNum.UseBackColor = False
        dsNum.BackColor = Color.White
        ' The marker colour always comes from the palette, even for series 0 to 5, whose pen
        ' colours are fixed above.
        dsNum.LineColor = GetSystemColor(CustomIndex)
        dsNum.ShowCaption = False
        dsNum.ShowDataLabels = False

    End Sub

    ''' <summary>
    ''' Copies one series style into the MODIFY_GraphSeries dialog. GetGraphSeriesForm reads the
    ''' same controls back into a style, so the two methods must change together whenever a control
    ''' or field is added.
    ''' </summary>
    Public Sub LoadGraphSeriesForm(ByRef myform As HelixPile.MODIFY_GraphSeries, ByRef dsNum As SeriesStyle)

        CType(myform.LineColorButton, ButtonBase).BackColor = dsNum.LinePen.Color
        ' The Single pen width becomes text by implicit conversion, so 2 shows as "2" and 1.5 as
        ' "1.5".
        myform.LineTypeCombo.Text = dsNum.LinePen.Width
        ' Only these five dash styles select a list entry. Any other style, such as Custom, leaves
        ' the current list selection as it was.
        Select Case dsNum.LinePen.DashStyle
            Case Drawing2D.DashStyle.Solid
                myform.LineList.SelectedIndex = 0
            Case Drawing2D.DashStyle.Dash
                myform.LineList.SelectedIndex = 1
            Case Drawing2D.DashStyle.DashDot
                myform.LineList.SelectedIndex = 2
            Case Drawing2D.DashStyle.DashDotDot
                myform.LineList.SelectedIndex = 3
            Case Drawing2D.DashStyle.Dot
                myform.LineList.SelectedIndex = 4
        End Select

        If dsNum.ShowSymbols Then
            myform.LineVisibleCheck.Checked = False
        Else
            myform.LineVisibleCheck.Checked = True
        End If

        ' ShowLine True checks LineNoneRadio. GetGraphSeriesForm maps that radio back to ShowLine
        ' True, so the value survives a load followed by a save.
        If dsNum.ShowLine Then
            myform.LineNoneRadio.Checked = True
        Else
            myform.LineCustomRadio.Checked = True
        End If

        myform.MarkSizeCombo.Text = dsNum.MarkerSize
        CType(myform.MarkBackColorButton, ButtonBase).BackColor = dsNum.BackColor
        CType(myform.MarkForeColorButton, ButtonBase).BackColor = dsNum.LineColor
        ' The no-back-colour check shows the inverse of UseBackColor, and the back-colour button
        ' is enabled only when UseBackColor is True.
        If dsNum.UseBackColor Then
            myform.NoBackColorCheck.Checked = False
        Else
            myform.NoBackColorCheck.Checked = True
        End If

        myform.MarkBackColorButton.Enabled = dsNum.UseBackColor
        ' LineWidth is read here as a marker shape index. Values outside 0 to 5, such as the
        ' random ones from SetGeneralDataSeriesSettings, check no shape option.
        Select Case dsNum.LineWidth
            Case 0
                myform.MarkCircleRadio.Checked = True
            Case 1
                myform.MarkSquareRadio.Checked = True
            Case 2
                myform.MarkCrossRadio.Checked = True
            Case 3
                myform.MarkTriangleRadio.Checked = True
            Case 4
                myform.MarkDiamondRadio.Checked = True
            Case 5
                myform.MarkDiamondRadio.Checked = True
        End Select
        myform.ShowMarkCheck.Checked = dsNum.ShowCaption
        myform.ShowLineCheck.Checked = dsNum.ShowDataLabels

    End Sub

    ''' <summary>
    ''' Writes the dialog controls back into an existing style. LinePen must already exist, because
    ''' its colour, width and dash style are changed in place rather than replaced.
    ''' </summary>
    Public Sub GetGraphSeriesForm(ByRef myform As HelixPile.MODIFY_GraphSeries, ByRef dsNum As SeriesStyle)

        dsNum.LinePen.Color = CType(myform.LineColorButton, ButtonBase).BackColor
        ' CSng throws InvalidCastException when the combo text is not a number. The update then
        ' stops partway, after the pen colour has already been set.
        dsNum.LinePen.Width = CSng(myform.LineTypeCombo.Text)
        ' A SelectedIndex of -1 (nothing selected) or above 4 leaves the dash style unchanged.
        Select Case myform.LineList.SelectedIndex
            Case 0
                dsNum.LinePen.DashStyle = Drawing.Drawing2D.DashStyle.Solid
            Case 1
                dsNum.LinePen.DashStyle = Drawing.Drawing2D.DashStyle.Dash
            Case 2
                dsNum.LinePen.DashStyle = Drawing.Drawing2D.DashStyle.DashDot
            Case 3
                dsNum.LinePen.DashStyle = Drawing.Drawing2D.DashStyle.DashDotDot
            Case 4
                dsNum.LinePen.DashStyle = Drawing.Drawing2D.DashStyle.Dot
        End Select

        dsNum.ShowSymbols = myform.LineVisibleCheck.Checked
        ' Mirrors LoadGraphSeriesForm: LineNoneRadio checked means ShowLine True.
        If myform.LineNoneRadio.Checked Then
            dsNum.ShowLine = True
        Else
            dsNum.ShowLine = False
        End If

        ' Same conversion rule as the width: non-numeric text throws here, after the pen and
        ' symbol fields have already been updated.
        dsNum.MarkerSize = CInt(myform.MarkSizeCombo.Text)
        dsNum.BackColor = CType(myform.MarkBackColorButton, ButtonBase).BackColor
        dsNum.LineColor = CType(myform.MarkForeColorButton, ButtonBase).BackColor
        dsNum.UseBackColor = myform.NoBackColorCheck.Checked

        dsNum.UseBackColor = myform.MarkBackColorButton.Enabled
        ' markerShape starts at 0, so if no shape option is checked the style gets shape 0, which
        ' LoadGraphSeriesForm shows as the circle.
        Dim markerShape As Integer
        If myform.MarkCircleRadio.Checked Then
            markerShape = 0
        End If
        If myform.MarkSquareRadio.Checked Then
            markerShape = 1
        End If
        If myform.MarkCrossRadio.Checked Then
            markerShape = 2
        End If
        If myform.MarkTriangleRadio.Checked Then
            markerShape = 3
        End If
        If myform.MarkDiamondRadio.Checked Then
            markerShape = 4
        End If
        If myform.MarkDiamondRadio.Checked Then
            markerShape = 5
        End If

        ' The shape index is stored in LineWidth, matching how LoadGraphSeriesForm and
        ' SetGeneralDataSeriesSettings use that field.
        dsNum.LineWidth = markerShape
        dsNum.ShowCaption = myform.ShowMarkCheck.Checked
        dsNum.ShowDataLabels = myform.ShowLineCheck.Checked

    End Sub

End Module
