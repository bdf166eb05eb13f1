' Resets the stacked-diagram settings of every entry in MOD_3D_Project.DesignSections and rebuilds
' the array of graph series styles used for result plots. ResetResultDataSeriesSettings first sets
' each section's left and right stack types to -1 and 1. It then reallocates the caller's style
' array to the size of the Boolean array MyDR and fills a fixed set of slots with title, subtitle,
' line, fill, bar, smoothing and priority settings. Each slot starts from
' DefaultSingleDataSeriesSettings and is then overridden, and every fill colour takes its alpha
' from ResultTransparency. Several slots copy FillArea from slots 0, 8 or 9, so those slots must
' be configured before them, and the finished array goes to ResetResultDataSeriesSettingsLanguage
' together with the global LangNumber.
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.Runtime
Imports System.Drawing.Drawing2D
Imports System.Runtime.CompilerServices
Imports System.Security.Cryptography
Imports Microsoft.Office.Interop.Word
Imports DevExpress
Imports Elegant.Ui
Imports System.Data.OleDb
Partial Module MOD_DesignSection

    ''' <summary>
    ''' MyDS is replaced through ByRef, MyDR supplies only its upper bound, and ResultTransparency
    ''' is the alpha value (0 to 255) written into every fill colour. The two Try blocks are
    ''' independent, so a failure while resetting the sections does not stop the series setup.
    ''' Neither failure prevents the language call at the end.
    ''' </summary>
    Function ResetResultDataSeriesSettings(ByRef MyDS() As GraphDrawing2.SeriesStyle, ByRef MyDR() As Boolean, ByRef ResultTransparency As Integer)

        ' An empty DesignSections array has an upper bound of -1, so the loop body never runs. If
        ' the array is Nothing, GetUpperBound throws, the exception is discarded, and execution
        ' continues with the series setup below.
        Try
            ' ZZ is the last valid index and the loop includes it: with three sections ZZ is 2,
            ' and sections 0, 1 and 2 are all reset.
            Dim ZZ As Integer = MOD_3D_Project.DesignSections.GetUpperBound(0)
            For SecNr = 0 To ZZ
                ' Every section is put back to the same pair of values, -1 on the left and 1 on
                ' the right, overwriting whatever each section held before.
                MOD_3D_Project.DesignSections(SecNr).StackDiagramsTypeL = -1
                MOD_3D_Project.DesignSections(SecNr).StackDiagramsTypeR = 1
            Next
        Catch ex As Exception
        End Try

        ' Everything from the ReDim onward sits in one Try, so the first exception abandons all
        ' later slots. Slots already filled keep their settings, and the remaining ones stay as
        ' ReDim left them.
        Try
            ' Only the size of MyDR is used; its Boolean values are never read in this method. If
            ' MyDR is Nothing this line throws before the ReDim, so the caller's existing MyDS
            ' array is left untouched.
            Dim NRS As Integer = MyDR.GetUpperBound(0)
            ' ReDim without Preserve builds a fresh array of NRS + 1 elements and discards the
            ' previous styles, and because MyDS is ByRef the caller's variable now refers to it.
            ' The highest slot configured below is 52, so MyDR needs an upper bound of at least 52
            ' for every slot to be set. With an upper bound of 30, slots up to 30 are filled, the
            ' first access to MyDS(31) throws IndexOutOfRangeException, and slots 31 onward are
            ' skipped.
            ReDim MyDS(NRS)
            ' Slots are filled in ascending order but not contiguously: 0 to 4, 6 to 10, 23, 24
            ' and 26 to 52. Slots 5, 11 to 22 and 25 are never configured here and keep the state
            ' ReDim gives them.
            Dim i As Integer = 0
            ' Each slot first goes through DefaultSingleDataSeriesSettings with black. The
            ' assignments after the call override any of the same properties it sets, and
            ' properties a slot does not assign keep whatever that call leaves.
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Effective hor. soil pressures"
            MyDS(i).Subtitle = "Soil sh'"
            ' LineWidth is 0 for every slot except 35 and 36 (4), 39 (1), 40 (2) and 43 (3).
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Red
            ' LineColor and LinePen.Color are separate properties and are set independently. In
            ' several later slots they differ; slot 3, for example, uses orange for LineColor and
            ' magenta for the pen.
            MyDS(i).LinePen.Color = Drawing.Color.Red
            ' Each slot gets its own new SolidBrush, so no two slots share a brush object, and
            ' recolouring one slot's fill cannot change another's.
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Yellow)
            ' The four-argument FromArgb keeps the brush's red, green and blue and replaces only
            ' the alpha. With ResultTransparency = 128, yellow (255, 255, 0) becomes (128, 255,
            ' 255, 0), a half-transparent yellow; 255 keeps it opaque and 0 makes the fill fully
            ' transparent. A value outside 0 to 255 makes FromArgb throw ArgumentException, and
            ' because this is the first such call the whole block would stop at slot 0. Every slot
            ' below repeats this pattern.
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).FillArea = True
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            ' Priority takes only two values in this method. Slots 0 to 10, 23, 30 to 32 and 49 to
            ' 52 use 2; slots 24, 26 to 29 and 33 to 48 use 0.
            MyDS(i).Priority = 2
            i = 1
            ' Slot 1 assigns neither ShowBars nor Smooth, so both stay as
            ' DefaultSingleDataSeriesSettings leaves them. Slots 2, 8 and 9 do the same.
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Total vertical soil pressures"
            MyDS(i).Subtitle = "Soil svt"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Brown
            MyDS(i).LinePen.Color = Drawing.Color.Brown
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Brown)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            i = 2
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Effective vertical soil pressures"
            MyDS(i).Subtitle = "Soil sv'"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Olive
            MyDS(i).LinePen.Color = Drawing.Color.Olive
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Olive)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            i = 3
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slot 3 gives LineColor, the pen and the fill three different colours: orange,
            ' magenta and medium violet red.
            MyDS(i).Title = "Net total wall pressures (factored)"
            MyDS(i).Subtitle = "net hor. WL"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Orange
            MyDS(i).LinePen.Color = Drawing.Color.Magenta
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.MediumVioletRed)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).FillArea = True
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            MyDS(i).Priority = 2
            ' After slot 4 the index jumps to 6, leaving slot 5 unconfigured.
            i = 4
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Net Factored Water Pressures"
            MyDS(i).Subtitle = "water uNet"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightBlue
            ' Slot 4 uses light blue for LineColor but dark blue for the pen, with a light sea
            ' green fill.
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightSeaGreen)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            i = 6
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Water Pressures"
            MyDS(i).Subtitle = "water u"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightBlue
            MyDS(i).LinePen.Color = Drawing.Color.Blue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            ' Slot 7 follows the same bar-and-fill pattern as the pressure slots before it, with
            ' orange-red lines and an orange fill.
            i = 7
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Surcharge"
            MyDS(i).Subtitle = "sur. q"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.OrangeRed
            MyDS(i).LinePen.Color = Drawing.Color.OrangeRed
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Orange)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            ' Slot 8 is a FillArea source: slots 28, 31, 33, 34 and 41 copy its FillArea. Its True
            ' value therefore has to be set here, before those slots, and changing it changes what
            ' those five slots receive.
            i = 8
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Bending"
            MyDS(i).Subtitle = "Moment"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).LinePen.Color = Drawing.Color.Black
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightGreen)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            ' Slot 9 never assigns LinePen.Color, so its pen keeps the colour from
            ' DefaultSingleDataSeriesSettings while LineColor is dark blue. Slots 30 and 32 copy
            ' its FillArea, so it must also be configured before them.
            i = 9
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Shear"
            MyDS(i).Subtitle = "Shear"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.DarkCyan)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            ' Slot 10 is the only slot in this method with Smooth set to True.
            i = 10
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Displacement"
            MyDS(i).Subtitle = "Wall Dx"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightGray
            MyDS(i).LinePen.Color = Drawing.Color.Gray
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = True
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            ' The index jumps from 10 to 23, so slots 11 to 22 are left as ReDim created them.
            i = 23
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Seismic pressures"
            MyDS(i).Subtitle = "EQ."
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Orange
            MyDS(i).LinePen.Color = Drawing.Color.OrangeRed
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Silver)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            ' Slot 24 sets bars, smoothing and area fill all to False and uses priority 0. Its
            ' semi-transparent fill brush is still assigned even though FillArea is off.
            i = 24
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Pile Settlement"
            MyDS(i).Subtitle = "Pile settlement y"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightGray
            MyDS(i).LinePen.Color = Drawing.Color.Gray
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            ' Slot 25 is skipped. Slot 26 sets LineColor to Color.Empty and draws its pen
            ' dash-dot; slot 27 uses the same empty LineColor with the default dash style.
            i = 26
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Axial load"
            MyDS(i).Subtitle = "Axial load"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Empty
            MyDS(i).LinePen.Color = Drawing.Color.DarkRed
            ' Only slots 26 and 38 change the dash style. Every other slot keeps the pen's dash
            ' style from DefaultSingleDataSeriesSettings.
            MyDS(i).LinePen.DashStyle = Drawing.Drawing2D.DashStyle.DashDot
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            i = 27
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Shear capacity"
            MyDS(i).Subtitle = "Wall Vcap"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Empty
            MyDS(i).LinePen.Color = Drawing.Color.DarkRed
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            ' Slot 28 is the first slot whose FillArea is taken from another slot rather than set
            ' directly.
            i = 28
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "GEO capacity vs depth (+comp)"
            MyDS(i).Subtitle = "Axial cap GEO (+comp.)"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Violet
            MyDS(i).LinePen.Color = Drawing.Color.DarkViolet
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            ' FillArea is a Boolean, so this copies slot 8's current value (True, set above)
            ' rather than linking to it. A later change to slot 8 does not reach slot 28.
            MyDS(i).FillArea = MyDS(8).FillArea
            MyDS(i).Priority = 0
            i = 29
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Hydraulic Gradient"
            MyDS(i).Subtitle = "iHYD"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.DarkBlue
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.CornflowerBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            ' Slot 29 takes FillArea from slot 0 instead of slot 8; slot 0 was set to True at the
            ' top of the block.
            MyDS(i).FillArea = MyDS(0).FillArea
            MyDS(i).Priority = 0
            i = 30
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Combined wall check ratio"
            MyDS(i).Subtitle = "Wall comb."
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.DarkBlue
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.CornflowerBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            ' Slots 30 and 32 take FillArea from slot 9, and slot 31 takes it from slot 8. All
            ' three sources were already True when these lines run.
            MyDS(i).FillArea = MyDS(9).FillArea
            MyDS(i).Priority = 2
            i = 31
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Moment wall check ratio"
            MyDS(i).Subtitle = "Moment RAT."
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).LinePen.Color = Drawing.Color.Black
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightGreen)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = MyDS(8).FillArea
            MyDS(i).Priority = 2
            i = 32
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Shear wall check ratio"
            MyDS(i).Subtitle = "Shear RAT."
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.DarkBlue
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.DarkCyan)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = MyDS(9).FillArea
            MyDS(i).Priority = 2
            i = 33
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slots 33 and 34 share a violet fill and both copy slot 8's FillArea. They differ
            ' only in their titles and line colours: green for slot 33, orange for slot 34.
            MyDS(i).Title = "Ultimate Cumulative Axial Geotech capacity (+comp)"
            MyDS(i).Subtitle = "ULT axial CAP.geo (+comp.)"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightGreen
            MyDS(i).LinePen.Color = Drawing.Color.DarkGreen
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Violet)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = MyDS(8).FillArea
            MyDS(i).Priority = 0
            i = 34
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Design Cumulative Axial Geotech capacity (+comp)"
            MyDS(i).Subtitle = "DES axial CAP.geo (+comp.)"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Orange
            MyDS(i).LinePen.Color = Drawing.Color.DarkOrange
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Violet)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = MyDS(8).FillArea
            MyDS(i).Priority = 0
            i = 35
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "SPT Blow counts"
            MyDS(i).Subtitle = "SPT N"
            ' Slot 35 is the first slot with a nonzero LineWidth. It also sets a black BackColor
            ' with UseBackColor and a marker size of 7. Slots 36, 39, 40 and 43 to 48 set
            ' UseBackColor and MarkerSize the same way.
            MyDS(i).LineWidth = 4
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.Black
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            ' ShowSymbols is assigned only on slots 35, 36, 39, 40 and 43 to 48. It is False on 35
            ' and 43 and True on the others, and every remaining slot keeps the default.
            MyDS(i).ShowSymbols = False
            i = 36
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Load test"
            MyDS(i).Subtitle = "Test"
            MyDS(i).LineWidth = 4
            MyDS(i).LineColor = Drawing.Color.Black
            ' Slots 36, 39 and 40 set BackColor to Color.Empty while still setting UseBackColor to
            ' True. Slots 35 and 43 to 48 give an actual colour instead.
            MyDS(i).BackColor = Drawing.Color.Empty
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.Black
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 37
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slots 37 and 38 both use an orange LineColor and a red fill, with FillArea off. Slot
            ' 37 draws a green pen; slot 38 draws a red dash-dot pen.
            MyDS(i).Title = "STR Design Capacity (+comp)"
            MyDS(i).Subtitle = "DES axial CAP. STR"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Orange
            MyDS(i).LinePen.Color = Drawing.Color.Green
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Red)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            i = 38
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Ult. STR Capacity (+comp)"
            MyDS(i).Subtitle = "ULT axial CAP. STR"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Orange
            MyDS(i).LinePen.Color = Drawing.Color.Red
            MyDS(i).LinePen.DashStyle = Drawing.Drawing2D.DashStyle.DashDot
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Red)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            i = 39
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slots 39 and 40 differ from the capacity slots around them: they use thin nonzero
            ' line widths (1 and 2) and show symbols.
            MyDS(i).Title = "Installation torque (EST)"
            MyDS(i).Subtitle = "Torque"
            MyDS(i).LineWidth = 1
            MyDS(i).LineColor = Drawing.Color.LightBlue
            MyDS(i).BackColor = Drawing.Color.Empty
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 40
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Torque capacity"
            MyDS(i).Subtitle = "Torque capacity"
            MyDS(i).LineWidth = 2
            MyDS(i).LineColor = Drawing.Color.Magenta
            MyDS(i).BackColor = Drawing.Color.Empty
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.Violet
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 41
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "GEO.Ultimate vs depth (+comp)"
            MyDS(i).Subtitle = "GEO.Ult (+comp.)"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.GreenYellow
            MyDS(i).LinePen.Color = Drawing.Color.YellowGreen
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Violet)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            ' Slot 41 is the last slot that copies slot 8's FillArea.
            MyDS(i).FillArea = MyDS(8).FillArea
            MyDS(i).Priority = 0
            i = 42
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Axial load (+comp)"
            MyDS(i).Subtitle = "P.mob (+comp.)"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.OrangeRed
            MyDS(i).LinePen.Color = Drawing.Color.DarkOrange
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightYellow)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            ' Slot 42 sets FillArea to True directly instead of copying it from another slot.
            MyDS(i).FillArea = True
            MyDS(i).Priority = 0
            i = 43
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "RQD (%)"
            MyDS(i).Subtitle = "RQD (%)"
            ' Slot 43 has a line width of 3, a light grey back colour, and ShowSymbols set to
            ' False.
            MyDS(i).LineWidth = 3
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LightGray
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = False
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = False
            i = 44
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' The title is built by concatenation with the GREEK_TAU constant rather than from a
            ' literal. Slot 49 does the same with GREEK_DELTA in both its title and subtitle.
            MyDS(i).Title = GREEK_TAU & ".shaft"
            MyDS(i).Subtitle = "Side shear"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LightGray
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.DarkOrange
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.Orange)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 45
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slots 45 to 47 share one layout: black LineColor, a pale BackColor, FillArea and
            ' ShowSymbols on, and priority 0. They differ only in their pen and fill colours.
            MyDS(i).Title = "qt"
            MyDS(i).Subtitle = "CPT qt"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LemonChiffon
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.Black
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LemonChiffon)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 46
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "fs"
            MyDS(i).Subtitle = "CPT fs"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LavenderBlush
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.DarkGoldenrod
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LavenderBlush)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 47
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "u2"
            MyDS(i).Subtitle = "CPT u2"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LavenderBlush
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.DarkBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 48
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slot 48 is the last slot that assigns UseBackColor, MarkerSize and ShowSymbols.
            MyDS(i).Title = "Su or c'"
            MyDS(i).Subtitle = "Cohesion"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LightGray
            MyDS(i).UseBackColor = True
            MyDS(i).MarkerSize = 7
            MyDS(i).LinePen.Color = Drawing.Color.DarkGreen
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.MistyRose)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 0
            MyDS(i).ShowSymbols = True
            i = 49
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slots 49 and 50 share a blue-violet pen, FillArea on, no bars and priority 2. Only
            ' their fill colours differ.
            MyDS(i).Title = "Displacement " & GREEK_DELTA & "z"
            MyDS(i).Subtitle = GREEK_DELTA & "z"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightGray
            MyDS(i).LinePen.Color = Drawing.Color.BlueViolet
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            i = 50
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Rotation"
            MyDS(i).Subtitle = "Rot"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightGray
            MyDS(i).LinePen.Color = Drawing.Color.BlueViolet
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = False
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            i = 51
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' Slots 51 and 52 go back to the bar-and-fill pattern of the pressure slots at the
            ' start, with ShowBars set to True.
            MyDS(i).Title = "Wave pressures"
            MyDS(i).Subtitle = "Wave u"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.LightBlue
            MyDS(i).LinePen.Color = Drawing.Color.LightBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightCyan)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            MyDS(i).Priority = 2
            i = 52
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Flow pressures"
            MyDS(i).Subtitle = "Flow u"
            MyDS(i).LineWidth = 0
            MyDS(i).LineColor = Drawing.Color.AliceBlue
            MyDS(i).LinePen.Color = Drawing.Color.DodgerBlue
            MyDS(i).FillBrush = New Drawing.SolidBrush(Drawing.Color.LightSkyBlue)
            MyDS(i).FillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).FillBrush.Color.R, MyDS(i).FillBrush.Color.G, MyDS(i).FillBrush.Color.B)
            MyDS(i).ShowBars = True
            MyDS(i).Smooth = False
            MyDS(i).FillArea = True
            ' Slot 52 is the highest index assigned, which is why MyDR must have an upper bound of
            ' at least 52 for the block to finish without an exception.
            MyDS(i).Priority = 2
        Catch ex As Exception
        End Try
        ' This call sits outside both Try blocks and runs after all slots are set, even when the
        ' block above stopped early. It receives the global LangNumber, and because it comes last,
        ' any Title or Subtitle it assigns replaces the English text set above. An exception
        ' thrown inside it is not caught here and reaches the caller.
        ResetResultDataSeriesSettingsLanguage(MyDS, LangNumber)
    End Function

End Module
