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
    ''' Rebuilds the display settings for every result series from fixed defaults, then applies
    ''' translated labels. MyDS is replaced by a new array, so any earlier per-series customisation
    ''' is lost. Only the upper bound of MyDR is read here; its values are not used.
    ''' ResultTransparency is read but never changed. No return value is assigned, so callers get
    ''' Nothing.
    ''' </summary>
    Function ResetResultDataSeriesSettings(ByRef MyDS() As GraphDrawing2.SeriesStyle, ByRef MyDR() As Boolean, ByRef ResultTransparency As Integer)

        Try
            ' If DesignSections is Nothing or empty, the exception is swallowed here. The series
            ' reset below still runs, because it sits in its own Try block.
            Dim ZZ As Integer = MOD_3D_Project.DesignSections.GetUpperBound(0)
            For SecNr = 0 To ZZ
                ' The left and right stack types are given opposite signs, -1 and 1. Every section
                ' gets the same pair.
                MOD_3D_Project.DesignSections(SecNr).StackDiagramsTypeL = -1
                MOD_3D_Project.DesignSections(SecNr).StackDiagramsTypeR = 1
            Next
        Catch ex As Exception
        End Try

        Try
            ' MyDS gets one element per element of MyDR. The last slot written below is 52, so
            ' MyDR needs an upper bound of at least 52. With a smaller bound, the first
            ' out-of-range index throws and is swallowed. Every slot from that point on then keeps
            ' its ReDim default.
            Dim NRS As Integer = MyDR.GetUpperBound(0)
            ' ReDim without Preserve discards the previous contents of MyDS. Slots 5, 11 to 22,
            ' and 25 are never written in this function, so they keep whatever ReDim gives them.
            ReDim MyDS(NRS)
            Dim i As Integer = 0
            ' Each slot is filled with defaults first, then overridden property by property.
            ' Properties not set afterwards, such as MyPen.Color on slot 9, keep the value
            ' DefaultSingleDataSeriesSettings left.
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Effective hor. soil pressures"
            MyDS(i).ShortTitle = "Soil sh'"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Red
            MyDS(i).MyPen.Color = Drawing.Color.Red
            ' A new brush is created for each series, so changing the colour of one series' brush
            ' does not alter another. It must exist before the next line reads its RGB.
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Yellow)
            ' Only the alpha channel changes; the RGB of the base colour is kept. For example,
            ' with ResultTransparency = 128, Yellow (255,255,0) becomes ARGB (128,255,255,0), a
            ' half-opaque yellow. Color.FromArgb throws if the value is outside 0 to 255. The
            ' Catch below then skips every series that follows. Every fill brush below repeats
            ' this same step.
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            ' Arrows drawn pointing inwards are used for the pressure series. Only the wall
            ' displacement series (slot 10) points them outwards.
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            ' The pressure, force and wall check series in this function use CustomType 2. The
            ' capacity, test and soil-profile series use 0.
            MyDS(i).CustomType = 2
            ' The slot numbers are fixed positions in the array, not a running count. Moving a
            ' block to another index moves that series to a different slot.
            i = 1
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Total vertical soil pressures"
            MyDS(i).ShortTitle = "Soil svt"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Brown
            MyDS(i).MyPen.Color = Drawing.Color.Brown
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Brown)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 2
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Effective vertical soil pressures"
            MyDS(i).ShortTitle = "Soil sv'"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Olive
            MyDS(i).MyPen.Color = Drawing.Color.Olive
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Olive)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 3
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Net total wall pressures (factored)"
            MyDS(i).ShortTitle = "net hor. WL"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Orange
            MyDS(i).MyPen.Color = Drawing.Color.Magenta
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.MediumVioletRed)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).CustomType = 2
            i = 4
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Net Factored Water Pressures"
            MyDS(i).ShortTitle = "water uNet"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightBlue
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightSeaGreen)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            ' Slot 5 is skipped here and stays as ReDim left it.
            i = 6
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Water Pressures"
            MyDS(i).ShortTitle = "water u"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightBlue
            MyDS(i).MyPen.Color = Drawing.Color.Blue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 7
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Surcharge"
            MyDS(i).ShortTitle = "sur. q"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.OrangeRed
            MyDS(i).MyPen.Color = Drawing.Color.OrangeRed
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Orange)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 8
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Bending"
            MyDS(i).ShortTitle = "Moment"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).MyPen.Color = Drawing.Color.Black
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightGreen)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 9
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Shear"
            MyDS(i).ShortTitle = "Shear"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.DarkBlue
            ' No pen colour is set for wall shear, so its line keeps the pen from
            ' DefaultSingleDataSeriesSettings.
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.DarkCyan)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 10
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wall Displacement"
            MyDS(i).ShortTitle = "Wall Dx"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightGray
            MyDS(i).MyPen.Color = Drawing.Color.Gray
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            ' This is the only series here with arrows pointing outwards.
            MyDS(i).ArrowsPointOut = True
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            ' Slots 11 to 22 are skipped and are not touched by this function.
            i = 23
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Seismic pressures"
            MyDS(i).ShortTitle = "EQ."
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Orange
            MyDS(i).MyPen.Color = Drawing.Color.OrangeRed
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Silver)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 24
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Pile Settlement"
            MyDS(i).ShortTitle = "Pile settlement y"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightGray
            MyDS(i).MyPen.Color = Drawing.Color.Gray
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            ' Slot 25 is skipped.
            i = 26
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Axial load"
            MyDS(i).ShortTitle = "Axial load"
            MyDS(i).MarkStyle = 0
            ' The fore colour is Empty for this series and for shear capacity (slot 27). Only the
            ' dark red pen is given a visible colour.
            MyDS(i).ForeColor = Drawing.Color.Empty
            MyDS(i).MyPen.Color = Drawing.Color.DarkRed
            ' Besides slot 38, this is the only series drawn dash-dot. The dash style is set on
            ' the pen after the colour, so both apply.
            MyDS(i).MyPen.DashStyle = Drawing.Drawing2D.DashStyle.DashDot
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            i = 27
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Shear capacity"
            MyDS(i).ShortTitle = "Wall Vcap"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Empty
            MyDS(i).MyPen.Color = Drawing.Color.DarkRed
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            i = 28
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "GEO capacity vs depth (+comp)"
            MyDS(i).ShortTitle = "Axial cap GEO (+comp.)"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Violet
            MyDS(i).MyPen.Color = Drawing.Color.DarkViolet
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            ' This copies the fill flag of wall bending (slot 8). That works only because slot 8
            ' is set earlier in this method. If slot 8 is moved after this line, the copy reads
            ' the unset value. Slots 31, 33, 34 and 41 depend on slot 8 in the same way.
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = 0
            i = 29
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Hydraulic Gradient"
            MyDS(i).ShortTitle = "iHYD"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.DarkBlue
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.CornflowerBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            ' This copies the fill flag of slot 0, which is set to True at the start of this
            ' method.
            MyDS(i).FillSeries = MyDS(0).FillSeries
            MyDS(i).CustomType = 0
            i = 30
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Combined wall check ratio"
            MyDS(i).ShortTitle = "Wall comb."
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.DarkBlue
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.CornflowerBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            ' This copies the fill flag of wall shear (slot 9). Slot 32 does the same, so both
            ' check ratios follow the shear diagram.
            MyDS(i).FillSeries = MyDS(9).FillSeries
            MyDS(i).CustomType = 2
            i = 31
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Moment wall check ratio"
            MyDS(i).ShortTitle = "Moment RAT."
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).MyPen.Color = Drawing.Color.Black
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightGreen)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = 2
            i = 32
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Shear wall check ratio"
            MyDS(i).ShortTitle = "Shear RAT."
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.DarkBlue
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.DarkCyan)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(9).FillSeries
            MyDS(i).CustomType = 2
            i = 33
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Ultimate Cumulative Axial Geotech capacity (+comp)"
            MyDS(i).ShortTitle = "ULT axial CAP.geo (+comp.)"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightGreen
            MyDS(i).MyPen.Color = Drawing.Color.DarkGreen
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Violet)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = 0
            i = 34
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Design Cumulative Axial Geotech capacity (+comp)"
            MyDS(i).ShortTitle = "DES axial CAP.geo (+comp.)"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Orange
            MyDS(i).MyPen.Color = Drawing.Color.DarkOrange
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Violet)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = 0
            i = 35
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "SPT Blow counts"
            MyDS(i).ShortTitle = "SPT N"
            ' MarkStyle 4 with UseLine False draws SPT values as markers only, with no connecting
            ' line.
            MyDS(i).MarkStyle = 4
            MyDS(i).ForeColor = Drawing.Color.Black
            ' UseBackColor is switched on, so BackColor is used for the markers. Here it is black,
            ' the same as the fore colour.
            MyDS(i).BackColor = Drawing.Color.Black
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = False
            i = 36
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Load test"
            MyDS(i).ShortTitle = "Test"
            MyDS(i).MarkStyle = 4
            MyDS(i).ForeColor = Drawing.Color.Black
            ' The back colour is Empty, unlike the black SPT markers. UseLine is True further
            ' down, so test points are joined by a line.
            MyDS(i).BackColor = Drawing.Color.Empty
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.Black
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 37
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "STR Design Capacity (+comp)"
            MyDS(i).ShortTitle = "DES axial CAP. STR"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Orange
            MyDS(i).MyPen.Color = Drawing.Color.Green
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Red)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            i = 38
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Ult. STR Capacity (+comp)"
            MyDS(i).ShortTitle = "ULT axial CAP. STR"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Orange
            MyDS(i).MyPen.Color = Drawing.Color.Red
            MyDS(i).MyPen.DashStyle = Drawing.Drawing2D.DashStyle.DashDot
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Red)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            i = 39
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Installation torque (EST)"
            MyDS(i).ShortTitle = "Torque"
            ' Torque (slot 39) and torque capacity (slot 40) use different mark styles, 1 and 2.
            ' This keeps them apart when both are drawn.
            MyDS(i).MarkStyle = 1
            MyDS(i).ForeColor = Drawing.Color.LightBlue
            MyDS(i).BackColor = Drawing.Color.Empty
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 40
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Torque capacity"
            MyDS(i).ShortTitle = "Torque capacity"
            MyDS(i).MarkStyle = 2
            MyDS(i).ForeColor = Drawing.Color.Magenta
            MyDS(i).BackColor = Drawing.Color.Empty
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.Violet
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 41
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "GEO.Ultimate vs depth (+comp)"
            MyDS(i).ShortTitle = "GEO.Ult (+comp.)"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.GreenYellow
            MyDS(i).MyPen.Color = Drawing.Color.YellowGreen
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Violet)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = MyDS(8).FillSeries
            MyDS(i).CustomType = 0
            i = 42
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Axial load (+comp)"
            MyDS(i).ShortTitle = "P.mob (+comp.)"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.OrangeRed
            MyDS(i).MyPen.Color = Drawing.Color.DarkOrange
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightYellow)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 0
            i = 43
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "RQD (%)"
            MyDS(i).ShortTitle = "RQD (%)"
            ' MarkStyle 3 with UseLine False makes RQD another markers-only series, like SPT.
            MyDS(i).MarkStyle = 3
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LightGray
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = False
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = False
            i = 44
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' The title starts with the GREEK_TAU constant. The short title stays plain text.
            MyDS(i).Title = GREEK_TAU & ".shaft"
            MyDS(i).ShortTitle = "Side shear"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LightGray
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.DarkOrange
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.Orange)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 45
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' The three CPT series (slots 45 to 47) fill their area and draw a line. They differ
            ' only in pen and back colour.
            MyDS(i).Title = "qt"
            MyDS(i).ShortTitle = "CPT qt"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LemonChiffon
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.Black
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LemonChiffon)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 46
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "fs"
            MyDS(i).ShortTitle = "CPT fs"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LavenderBlush
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.DarkGoldenrod
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LavenderBlush)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 47
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "u2"
            MyDS(i).ShortTitle = "CPT u2"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LavenderBlush
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.DarkBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 48
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Su or c'"
            MyDS(i).ShortTitle = "Cohesion"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.Black
            MyDS(i).BackColor = Drawing.Color.LightGray
            MyDS(i).UseBackColor = True
            MyDS(i).MarkSize = 7
            MyDS(i).MyPen.Color = Drawing.Color.DarkGreen
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.MistyRose)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 0
            MyDS(i).UseLine = True
            i = 49
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            ' The title and short title are both built from GREEK_DELTA.
            MyDS(i).Title = "Displacement " & GREEK_DELTA & "z"
            MyDS(i).ShortTitle = GREEK_DELTA & "z"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightGray
            MyDS(i).MyPen.Color = Drawing.Color.BlueViolet
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightGray)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 50
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Rotation"
            MyDS(i).ShortTitle = "Rot"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightGray
            MyDS(i).MyPen.Color = Drawing.Color.BlueViolet
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = False
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 51
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Wave pressures"
            MyDS(i).ShortTitle = "Wave u"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.LightBlue
            MyDS(i).MyPen.Color = Drawing.Color.LightBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightCyan)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
            i = 52
            DefaultSingleDataSeriesSettings(MyDS(i), Color.Black)
            MyDS(i).Title = "Flow pressures"
            MyDS(i).ShortTitle = "Flow u"
            MyDS(i).MarkStyle = 0
            MyDS(i).ForeColor = Drawing.Color.AliceBlue
            MyDS(i).MyPen.Color = Drawing.Color.DodgerBlue
            MyDS(i).MyFillBrush = New Drawing.SolidBrush(Drawing.Color.LightSkyBlue)
            MyDS(i).MyFillBrush.Color = Drawing.Color.FromArgb(ResultTransparency, MyDS(i).MyFillBrush.Color.R, MyDS(i).MyFillBrush.Color.G, MyDS(i).MyFillBrush.Color.B)
            MyDS(i).ShowArrows = True
            MyDS(i).ArrowsPointOut = False
            MyDS(i).FillSeries = True
            MyDS(i).CustomType = 2
        Catch ex As Exception
        End Try
        ' This runs after both Try blocks, even if one of them stopped early. It translates the
        ' English titles set above using the current LangNumber. It receives the whole array,
        ' including the slots this method never set. Unlike the steps above, it is not wrapped in
        ' a Try, so an exception thrown here reaches the caller.
        ResetResultDataSeriesSettingsLanguage(MyDS, LangNumber)
    End Function

End Module
