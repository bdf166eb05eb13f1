#Region " Other Function and sub Declerations"
Partial Module SummaryTableBuilder

    ''' <summary>
    ''' Rebuilds the whole table of result-series styles in v and resets the stack-diagram settings
    ''' on the design sections. The two parts sit in separate Try blocks, so a failure in the
    ''' section loop does not stop the styles. The language step at the end runs even if filling the
    ''' styles failed partway. Integers come from BinaryResources.GetInt, and flags are made with
    ''' CBool, so zero reads as False and any other value as True.
    ''' </summary>
    Public Function ResetResultDataSeriesSettings(ByRef v() As GraphDrawing2.SeriesStyle, ByRef SelectColor() As Boolean, ByRef alpha As Integer) As Object

        Dim i As Integer
        Try
            ' The start, the dimension passed to GetUpperBound and the step all come from GetInt,
            ' so which design sections are visited depends on those values. An invalid dimension
            ' or a DesignSections array that is Nothing raises an exception, which the empty Catch
            ' swallows before the styles are built.
            For i = BinaryResources.GetInt(1) To CountryLookup.DesignSections().GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' Each visited section has its left stack setting fixed at -1, while the right one
                ' takes the value returned by GetInt(0).
                CountryLookup.DesignSections(i).StackDiagramsTypeL = -1
                CountryLookup.DesignSections(i).StackDiagramsTypeR = BinaryResources.GetInt(0)
            Next i
        Catch ex As Exception

        End Try
        Try
            ' The size of the style table follows SelectColor. Its upper bound j, plus GetInt(0),
            ' minus 1, becomes the new upper bound of v, so the two arrays grow or shrink
            ' together.
            Dim j As Integer = SelectColor.GetUpperBound(BinaryResources.GetInt(1))
            ' ReDim without Preserve replaces the caller's array, since v is ByRef. Every earlier
            ' style is dropped, and each slot starts from the element default. Every index used
            ' below must fall inside this bound. The first one outside it raises an exception that
            ' ends the filling and leaves all later slots at that default.
            ReDim v(j + BinaryResources.GetInt(0) - 1)

            i = BinaryResources.GetInt(1) ' Magnitude
            ' Every block follows the same order: default settings with black, then title,
            ' subtitle, width, colours, fill brush, flags and priority. The explicit values
            ' therefore come last and are what stays on the slot.
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Magnitude"
            v(i).Subtitle = "Max"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Red
            v(i).LinePen.Color = Color.Red
            v(i).FillBrush = New SolidBrush(Color.Yellow)
            ' The new brush is given the caller's alpha with its own RGB kept. For example, alpha
            ' 128 on Yellow (255, 255, 0) gives ARGB (128, 255, 255, 0), a half-transparent fill.
            ' Color.FromArgb throws for alpha outside 0 to 255, which stops the filling at the
            ' first slot.
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            ' Smooth and FillArea use different GetInt arguments. As a result, the same CBool
            ' conversion can give this slot different values for the two flags.
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(0) ' Component
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Component"
            v(i).Subtitle = "Comp"
            v(i).LineWidth = BinaryResources.GetInt(1)
            ' LineColor and LinePen.Color are separate settings. Here both are brown, but other
            ' slots give them different colours.
            v(i).LineColor = Color.Brown
            v(i).LinePen.Color = Color.Brown
            v(i).FillBrush = New SolidBrush(Color.Brown)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(3) ' References
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "References"
            v(i).Subtitle = "Ref"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Olive
            v(i).LinePen.Color = Color.Olive
            v(i).FillBrush = New SolidBrush(Color.Olive)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(2) ' Main Sections Concrete Failure Criteria
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Main Sections Concrete Failure Criteria"
            v(i).Subtitle = "Main Fcr"
            v(i).LineWidth = BinaryResources.GetInt(1)
            ' This slot stores Orange as its line colour but gives its pen Magenta, and it fills
            ' with MediumVioletRed.
            v(i).LineColor = Color.Orange
            v(i).LinePen.Color = Color.Magenta
            v(i).FillBrush = New SolidBrush(Color.MediumVioletRed)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(15)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            ' Title and subtitle for this slot are produced at run time by TextDecoder.Decode, as
            ' they are for every later slot set this way.
            v(i).Title = TextDecoder.Decode("", 63630)
            v(i).Subtitle = TextDecoder.Decode("", 62143)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightBlue
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.LightSeaGreen)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            ' This slot and the displacement slot below repeat the bar, smooth and fill pattern of
            ' the slot before them. Only the text and the colours differ.
            i = BinaryResources.GetInt(17) ' Shear (Locals) Demand
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Shear (Locals) Demand"
            v(i).Subtitle = "LocalShear"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightBlue
            v(i).LinePen.Color = Color.Blue
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(18) ' Displacement
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Displacement Fc"
            v(i).Subtitle = "P"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.OrangeRed
            v(i).LinePen.Color = Color.OrangeRed
            v(i).FillBrush = New SolidBrush(Color.Orange)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(19) ' Capacity
            ' The Capacity slot sets only FillArea among the flags. Several later slots copy that
            ' FillArea value, so changing it here changes them as well.
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Capacity"
            v(i).Subtitle = "Cap"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Black
            v(i).LinePen.Color = Color.Black
            v(i).FillBrush = New SolidBrush(Color.LightGreen)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(20) ' Gravity
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Gravity Loading"
            v(i).Subtitle = "Grav"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.DarkBlue
            ' No pen colour is set here, so the Gravity slot keeps whatever pen colour
            ' DefaultSingleDataSeriesSettings gave it, while its LineColor is DarkBlue.
            v(i).FillBrush = New SolidBrush(Color.DarkCyan)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(21) ' Wind
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Wind Loading"
            v(i).Subtitle = "Wind"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightGray
            v(i).LinePen.Color = Color.Gray
            v(i).FillBrush = New SolidBrush(Color.LightGray)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            ' Unlike its neighbours, the Wind slot takes Smooth from GetInt(0) rather than
            ' GetInt(1).
            v(i).Smooth = CBool(BinaryResources.GetInt(0))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(69)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 57658)
            v(i).Subtitle = TextDecoder.Decode("", 61199)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Orange
            v(i).LinePen.Color = Color.OrangeRed
            v(i).FillBrush = New SolidBrush(Color.Silver)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            ' This is the last of the early run of slots whose Priority comes from GetInt(3). Many
            ' later slots switch to GetInt(1).
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(70)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 59837)
            v(i).Subtitle = TextDecoder.Decode("", 59438)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightGray
            v(i).LinePen.Color = Color.Gray
            v(i).FillBrush = New SolidBrush(Color.LightGray)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            ' From this slot on, many blocks take ShowBars, FillArea and Priority from GetInt(1),
            ' where the earlier blocks took the bar and fill flags from GetInt(0).
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(72)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 62016)
            v(i).Subtitle = TextDecoder.Decode("", 62016)
            v(i).LineWidth = BinaryResources.GetInt(1)
            ' Color.Empty has every component zero, so this slot's LineColor is left empty while
            ' its pen is DarkRed.
            v(i).LineColor = Color.Empty
            v(i).LinePen.Color = Color.DarkRed
            ' The dash style is assigned from an Integer. This relies on VB converting the number
            ' to the Drawing2D.DashStyle enum. Only this slot and the one at GetInt(256) change
            ' the dash style.
            v(i).LinePen.DashStyle = BinaryResources.GetInt(2)
            v(i).FillBrush = New SolidBrush(Color.LightGray)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(73)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 62367)
            v(i).Subtitle = TextDecoder.Decode("", 62151)
            v(i).LineWidth = BinaryResources.GetInt(1)
            ' Same empty line colour and DarkRed pen as the previous slot, but this one keeps the
            ' default dash style.
            v(i).LineColor = Color.Empty
            v(i).LinePen.Color = Color.DarkRed
            v(i).FillBrush = New SolidBrush(Color.LightGray)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(74) ' Max Seismic
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Max Seismic"
            v(i).Subtitle = "DMax"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Violet
            v(i).LinePen.Color = Color.DarkViolet
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            ' FillArea is copied from the Capacity slot instead of being set directly. This block
            ' must therefore stay after the Capacity block; placed earlier, it would copy the
            ' value left by ReDim.
            v(i).FillArea = v(BinaryResources.GetInt(19)).FillArea
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(75)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 59335)
            v(i).Subtitle = TextDecoder.Decode("", 62274)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.DarkBlue
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.CornflowerBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            ' Copies FillArea from the Magnitude slot, which is filled first. Moving the Magnitude
            ' block down would change what this slot receives.
            v(i).FillArea = v(BinaryResources.GetInt(1)).FillArea
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(76)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 58652)
            v(i).Subtitle = TextDecoder.Decode("", 63586)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.DarkBlue
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.CornflowerBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            ' Copies FillArea from the Gravity slot, so this block also depends on running after
            ' the Gravity block.
            v(i).FillArea = v(BinaryResources.GetInt(20)).FillArea
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(43) ' Forces
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Forces Magnitude"
            v(i).Subtitle = "F"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Black
            v(i).LinePen.Color = Color.Black
            v(i).FillBrush = New SolidBrush(Color.LightGreen)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            ' The Forces slot takes FillArea from Capacity, and the Moments slot below takes it
            ' from Gravity.
            v(i).FillArea = v(BinaryResources.GetInt(19)).FillArea
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(77) ' Moment
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Moments Magnitude"
            v(i).Subtitle = "M"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.DarkBlue
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.DarkCyan)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = v(BinaryResources.GetInt(20)).FillArea
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(78)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 59321)
            v(i).Subtitle = TextDecoder.Decode("", 58282)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightGreen
            v(i).LinePen.Color = Color.DarkGreen
            v(i).FillBrush = New SolidBrush(Color.Violet)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            ' This slot and the next both copy FillArea from Capacity and share the Violet fill.
            ' They differ only in text and line colours.
            v(i).FillArea = v(BinaryResources.GetInt(19)).FillArea
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(79)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 58419)
            v(i).Subtitle = TextDecoder.Decode("", 58699)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Orange
            v(i).LinePen.Color = Color.DarkOrange
            v(i).FillBrush = New SolidBrush(Color.Violet)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = v(BinaryResources.GetInt(19)).FillArea
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(80)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 63166)
            v(i).Subtitle = TextDecoder.Decode("", 62903)
            ' This slot uses a line width from GetInt(15), a marker size from GetInt(18), a back
            ' colour with its UseBackColor flag, and ShowSymbols. The plain line slots above leave
            ' these at their defaults.
            v(i).LineWidth = BinaryResources.GetInt(15)
            v(i).LineColor = Color.Black
            v(i).BackColor = Color.Black
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)
            ' ShowSymbols comes from GetInt(1) here, whereas the next few symbol-style slots take
            ' it from GetInt(0).
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(1))

            i = BinaryResources.GetInt(81)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 61018)
            v(i).Subtitle = TextDecoder.Decode("", 58481)
            v(i).LineWidth = BinaryResources.GetInt(15)
            v(i).LineColor = Color.Black
            ' The back colour is Color.Empty while UseBackColor is still set from GetInt(0), so
            ' the flag decides whether that empty colour is used.
            v(i).BackColor = Color.Empty
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.Black
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(82)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 58635)
            v(i).Subtitle = TextDecoder.Decode("", 61290)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Orange
            v(i).LinePen.Color = Color.Green
            v(i).FillBrush = New SolidBrush(Color.Red)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)

            ' Indices such as GetInt(256) must also lie within the bound derived from SelectColor.
            ' If one does not, the exception stops the filling here and every slot after it keeps
            ' the ReDim default.
            i = BinaryResources.GetInt(256)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 57356)
            v(i).Subtitle = TextDecoder.Decode("", 62650)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Orange
            v(i).LinePen.Color = Color.Red
            v(i).LinePen.DashStyle = BinaryResources.GetInt(2)
            v(i).FillBrush = New SolidBrush(Color.Red)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(257)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 59016)
            v(i).Subtitle = TextDecoder.Decode("", 61371)
            ' LineWidth comes from GetInt(0) here, where most slots use GetInt(1).
            v(i).LineWidth = BinaryResources.GetInt(0)
            v(i).LineColor = Color.LightBlue
            v(i).BackColor = Color.Empty
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(37)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 62693)
            v(i).Subtitle = TextDecoder.Decode("", 62693)
            ' LineWidth comes from GetInt(3). The pen is Violet while the stored line colour is
            ' Magenta.
            v(i).LineWidth = BinaryResources.GetInt(3)
            v(i).LineColor = Color.Magenta
            v(i).BackColor = Color.Empty
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.Violet
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(39)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 61603)
            v(i).Subtitle = TextDecoder.Decode("", 59157)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.GreenYellow
            v(i).LinePen.Color = Color.YellowGreen
            v(i).FillBrush = New SolidBrush(Color.Violet)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            ' Copies FillArea from Capacity, like the other copying slots, so this block must also
            ' follow the Capacity block.
            v(i).FillArea = v(BinaryResources.GetInt(19)).FillArea
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(172)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 62317)
            v(i).Subtitle = TextDecoder.Decode("", 61670)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.OrangeRed
            v(i).LinePen.Color = Color.DarkOrange
            v(i).FillBrush = New SolidBrush(Color.LightYellow)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(1)

            i = BinaryResources.GetInt(258)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 58330)
            v(i).Subtitle = TextDecoder.Decode("", 58330)
            ' LineWidth comes from GetInt(2). This slot pairs a LightGray back colour with symbols
            ' turned on.
            v(i).LineWidth = BinaryResources.GetInt(2)
            v(i).LineColor = Color.Black
            v(i).BackColor = Color.LightGray
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(1))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(1))

            i = BinaryResources.GetInt(259)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            ' The title starts with the shared value GeometryHelpers.ConfigTextSeventeen, so it
            ' changes along with that value. The subtitle does not include it.
            v(i).Title = GeometryHelpers.ConfigTextSeventeen & TextDecoder.Decode("", 61755)
            v(i).Subtitle = TextDecoder.Decode("", 62120)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Black
            v(i).BackColor = Color.LightGray
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.DarkOrange
            v(i).FillBrush = New SolidBrush(Color.Orange)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(260)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 62321)
            v(i).Subtitle = TextDecoder.Decode("", 57999)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Black
            ' The back colour and the fill brush both use LemonChiffon, though the fill is still
            ' made partly transparent by alpha.
            v(i).BackColor = Color.LemonChiffon
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.Black
            v(i).FillBrush = New SolidBrush(Color.LemonChiffon)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(173)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 58025)
            v(i).Subtitle = TextDecoder.Decode("", 58575)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Black
            ' The next two slots share LavenderBlush as their back colour but differ in pen colour
            ' and fill colour.
            v(i).BackColor = Color.LavenderBlush
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.DarkGoldenrod
            v(i).FillBrush = New SolidBrush(Color.LavenderBlush)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(261)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 62904)
            v(i).Subtitle = TextDecoder.Decode("", 57698)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Black
            v(i).BackColor = Color.LavenderBlush
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.DarkBlue
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(174) ' Information
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = "Information"
            v(i).Subtitle = "Info"
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.Black
            ' The Information slot follows the same symbol-style pattern, with a LightGray back
            ' colour and a MistyRose fill.
            v(i).BackColor = Color.LightGray
            v(i).UseBackColor = CBool(BinaryResources.GetInt(0))
            v(i).MarkerSize = BinaryResources.GetInt(18)
            v(i).LinePen.Color = Color.DarkGreen
            v(i).FillBrush = New SolidBrush(Color.MistyRose)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(1)
            v(i).ShowSymbols = CBool(BinaryResources.GetInt(0))

            i = BinaryResources.GetInt(262)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            ' GeometryHelpers.ConfigTextTen followed by the same decoded suffix forms both the
            ' subtitle and the end of the title, so the two stay in step when that shared value
            ' changes.
            v(i).Title = TextDecoder.Decode("", 58553) & GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 57523)
            v(i).Subtitle = GeometryHelpers.ConfigTextTen & TextDecoder.Decode("", 57523)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightGray
            v(i).LinePen.Color = Color.BlueViolet
            v(i).FillBrush = New SolidBrush(Color.LightGray)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(54)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 60303)
            v(i).Subtitle = TextDecoder.Decode("", 62624)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightGray
            v(i).LinePen.Color = Color.BlueViolet
            v(i).FillBrush = New SolidBrush(Color.LightBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(1))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            i = BinaryResources.GetInt(263)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 61688)
            v(i).Subtitle = TextDecoder.Decode("", 58814)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.LightBlue
            v(i).LinePen.Color = Color.LightBlue
            v(i).FillBrush = New SolidBrush(Color.LightCyan)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            ' ShowBars comes from GetInt(0) here and in the last slot, as it does in the early
            ' blocks.
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)

            ' This is the last slot filled. Its index, GetInt(306), must also lie within the bound
            ' of v.
            i = BinaryResources.GetInt(306)
            GraphDrawing2.DefaultSingleDataSeriesSettings(v(i), Color.Black)
            v(i).Title = TextDecoder.Decode("", 61776)
            v(i).Subtitle = TextDecoder.Decode("", 62086)
            v(i).LineWidth = BinaryResources.GetInt(1)
            v(i).LineColor = Color.AliceBlue
            v(i).LinePen.Color = Color.DodgerBlue
            v(i).FillBrush = New SolidBrush(Color.LightSkyBlue)
            v(i).FillBrush.Color = Color.FromArgb(alpha, v(i).FillBrush.Color.R, v(i).FillBrush.Color.G, v(i).FillBrush.Color.B)
            v(i).ShowBars = CBool(BinaryResources.GetInt(0))
            v(i).Smooth = CBool(BinaryResources.GetInt(1))
            v(i).FillArea = CBool(BinaryResources.GetInt(0))
            v(i).Priority = BinaryResources.GetInt(3)
        Catch ex As Exception

        End Try

        ' Runs outside both Try blocks. It therefore receives v however far the filling got,
        ' together with UnitConversions.StageCount.
        Call ResetResultDataSeriesSettingsLanguage(v, UnitConversions.StageCount)

    End Function

End Module
#End Region
