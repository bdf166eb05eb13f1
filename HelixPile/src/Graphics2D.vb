''' <summary>
''' Draws engineering section views (steel beam sections, pipes, octagons, rectangles, caisson
''' outlines, dimension lines and text) into an off-screen GDI+ buffer and copies that buffer onto a
''' target surface. define must run first: it either allocates a buffer for the given control or
''' adopts one passed in for sharing, and it fixes the drawing origin at the centre of that control.
''' Every primitive maps world coordinates to pixels as X = origin X + scale·x and Y = origin Y −
''' scale·y, so world y grows upward on screen. Derived classes override Draw, which rendering calls
''' after clearing the buffer and before pushing it to the target. The steel beam methods dispatch
''' on the section type code to the lower-level polygon and region primitives.
''' </summary>
Public Class Graphics2D
    ' SteelSection.Type codes as lining2DGraphics draws them (0 I, 1 pipe, 2 box, 3 channel);
    ' the double (back to back) section follows them.
    Private Enum eSteelBeamSectionType
        I = 0
        Pipe = 1
        steelBox = 2
        Channel = 3
        Joue = 4
    End Enum

    ''' <summary>
    ''' Application-wide buffer context from BufferedGraphicsManager; define uses it to allocate
    ''' this object's own buffer only when no predefined buffer is passed.
    ''' </summary>
    Friend _bufferContext As System.Drawing.BufferedGraphicsContext = BufferedGraphicsManager.Current

    ''' <summary>
    ''' Every drawing primitive paints on this buffer's Graphics, and it holds nothing until define
    ''' runs, so define must be called before any draw method.
    ''' </summary>
    Friend _bufferedGraphics As System.Drawing.BufferedGraphics

    ''' <summary>
    ''' Colour that rendering and clearBackGround use to wipe the buffer; it is set in define.
    ''' </summary>
    Friend _backgroundColor As System.Drawing.Color

    ''' <summary>
    ''' Size in pixels of the control passed to define; it fixes the origin and the free margins
    ''' that drawSteelBeamDimensions uses to place dimension rows.
    ''' </summary>
    Friend width, height As Single

    ''' <summary>
    ''' مرکز شکل
    ''' </summary>
    Friend _originX As Single
    ''' <summary>
    ''' Together with _originX, this is the pixel at the centre of the control; world (0,0) lands
    ''' here, and world y is subtracted from it so that positive y draws upward.
    ''' </summary>
    Friend _originY As Single

    ''' <summary>
    ''' در صورتی که برای تمام موجودیت های که قرار است روی ابزار مشاهده با هم ترسیم شوند یک بافر مشترک استفاده می شود اول الویت بررسی می شود که ایا قبلا 
    ''' برای ایجاد چنین بافری اقدامی شده است و اگر بافر مشترک قبلا ایجاد شده است با ارسال بافر این موجود به شی گرافیکی حاصل می شود
    ''' </summary>
    Friend _usePredefinedBuffer As Boolean


    ''' <summary>
    ''' برای ایجاد شی گرافیکی مربوط به موجودیت کارهای مرتبط با ایجاد مرجع شی و بافر گرافکی و رنگ پس زمینه انجام می شود
    ''' </summary>
    ''' <param name="illustrationObject">ابزار مشاهده خروجی مربوط به این موجودیت</param>
    ''' <param name="backgroundcolor">رنگ های پس زمینه د این شیء گرافیکی</param>
    ''' <param name="predefinedbuff">در صورت ارسال آرگومان مشارکت برای بیش از یک موجودیت در زمینه های نها یش یک بافر واحد استفاده می شود</param>
    ''' <param name="PredefinedBuffer">بافر ساخته شده از قبل</param>
    Public Sub define(ByRef illustrationObject As Object,
                          ByRef backgroundcolor As Object,
                          Optional predefinedbuff As Object = False,
                          Optional ByRef PredefinedBuffer As Object = 0)

        ' predefinedbuff arrives as Object and is converted to Boolean by late binding; when it is
        ' omitted it is False, and a new buffer is allocated.
        Me._usePredefinedBuffer = predefinedbuff
        If Me._usePredefinedBuffer = True Then
            ' An adopted buffer is drawn on directly, so anything drawn here shows up for every
            ' object sharing it, and this object neither allocates nor owns a buffer of its own.
            Me._bufferedGraphics = PredefinedBuffer

        Else
            ' illustrationObject is late bound and must expose CreateGraphics, DisplayRectangle,
            ' Width and Height, as a Windows Forms control does; the buffer covers its display
            ' rectangle.
            _bufferedGraphics = Me._bufferContext.Allocate(illustrationObject.CreateGraphics(), illustrationObject.DisplayRectangle)

        End If

        ' Width and height come from the control even when a shared buffer is adopted, so the
        ' origin follows this control and not the buffer.
        Me.width = illustrationObject.Width
        Me.height = illustrationObject.Height
        ' The origin sits at the control centre; for a 400 by 300 control it is (200, 150), so
        ' world point (3, 2) at scale 10 draws at pixel (230, 130).
        _originX = width / 2
        _originY = height / 2
        Me._backgroundColor = backgroundcolor
        ' Anti-aliasing is set on the buffer's Graphics, so with a shared buffer it applies to
        ' every object drawing into that buffer.
        Me._bufferedGraphics.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias

    End Sub

    ''' <summary>
    ''' برای تمام شی گراف های دارای بافر مشترک باید تمامشان از یک  شی گرافیکی مشاهده غیر مشترک رندر شوند
    ''' </summary>
    ''' <param name="graphics">شی گرافیکی که روی آن قرار است تمام تغییرات شی حاصل و متمرکز شود</param>
    Public Sub rendering(ByVal graphics As Object)

        ' Clearing first keeps strokes from the previous frame from staying under the new drawing;
        ' Draw then paints the derived class's content, and Render copies the finished buffer to
        ' the given Graphics in one step.
        Me._bufferedGraphics.Graphics.Clear(Me._backgroundColor)
        Draw()
        Me._bufferedGraphics.Render(graphics)
    End Sub

    Public Sub RenderInPicture(ByVal graphics As Object)

        ' Copies the buffer as it stands, with no clear and no Draw call, which suits a shared
        ' buffer that several objects have already painted into.
        Me._bufferedGraphics.Render(graphics)
    End Sub
    Public Sub clearBackGround()
        ' Wipes only the buffer; nothing reaches the screen until rendering or RenderInPicture
        ' runs.
        Me._bufferedGraphics.Graphics.Clear(Me._backgroundColor)
    End Sub
    ''' <summary>
    ''' برای هر شی گرافیک یک مجموعه از خطوط و دایره ها و نوشته ها و تصاویر قرار ترسیم می شود که این کامند در واقع همین ترسیمات است
    ''' </summary>
    Public Overridable Sub Draw()

    End Sub

#Region "Small Units of Drawing"

    ''' <summary>
    ''' x and y hold four corner offsets from (xcenter, ycenter) in world units; only indexes 0 to 3
    ''' are read, so each array needs at least four entries.
    ''' </summary>
    Public Sub drawFillTetrahedral(pen As Object, brush As Object, x() As Object, y() As Object, scale As Object,
                                   xcenter As Object, ycenter As Object)
        Dim points(0 To 3) As Point
        For i = 0 To 3
            ' Point holds integers, so each scaled world coordinate is rounded to a whole pixel
            ' when it is stored.
            points(i).X = Me._originX + (scale * (xcenter + x(i)))
            points(i).Y = Me._originY - (scale * (ycenter + y(i)))
        Next

        ' The fill comes before the outline so that the pen stroke stays visible on top of the
        ' filled area.
        _bufferedGraphics.Graphics.FillPolygon(brush, points)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points)

    End Sub

    ''' <summary>
    ''' تعریف شکل هشت ضلعی
    ''' از این فرمول در بخش ترسیم نقاط و شکل های ویژه شمع ها استفاده شده است
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="brush">قلم پر شده</param>
    ''' <param name="scale">نسبت مقیاس شدن عکس نشان داده شده</param>
    ''' <param name="xcenter">محور افقی گذرنده از مرکز شکل</param>
    ''' <param name="ycenter">محور عمودی گذرنده از مرکز شکل</param>
    Public Sub drawFillOctagon(pen As Object, brush As Object, D As Object, S As Object, scale As Object, xcenter As Object, ycenter As Object)
        ' Builds an octagon whose four axis-aligned flat sides are S long and lie D/2 from the
        ' centre, joined by four slanted sides. For D = 10, S = 4 and scale = 2, d1 = 20 and s1 =
        ' 8, so point 0 sits 4 pixels left of and 10 pixels below the centre pixel, and point 2
        ' sits 10 right and 4 below.
        Dim P As Single = 8
        Dim d1 As Single = scale * D
        Dim s1 As Single = scale * S
        ' P is a Single used as the upper bound, so the array has indexes 0 to 7.
        Dim points(0 To P - 1) As Point
        ' The octagon's centre pixel is the origin plus the scaled centre, with y subtracted; d1
        ' and s1 are already scaled and are added around that pixel.
        points(0).X = Me._originX + (scale * xcenter) - s1 / 2
        points(0).Y = Me._originY - (scale * ycenter) + d1 / 2
        points(1).X = Me._originX + (scale * xcenter) + s1 / 2
        points(1).Y = Me._originY - (scale * ycenter) + d1 / 2

        points(2).X = Me._originX + (scale * xcenter) + d1 / 2
        points(2).Y = Me._originY - (scale * ycenter) + s1 / 2

        points(3).X = Me._originX + (scale * xcenter) + d1 / 2
        points(3).Y = Me._originY - (scale * ycenter) - s1 / 2

        points(4).X = Me._originX + (scale * xcenter) + s1 / 2
        points(4).Y = Me._originY - (scale * ycenter) - d1 / 2

        points(5).X = Me._originX + (scale * xcenter) - s1 / 2
        points(5).Y = Me._originY - (scale * ycenter) - d1 / 2

        points(6).X = Me._originX + (scale * xcenter) - d1 / 2
        points(6).Y = Me._originY - (scale * ycenter) - s1 / 2

        points(7).X = Me._originX + (scale * xcenter) - d1 / 2
        points(7).Y = Me._originY - (scale * ycenter) + s1 / 2

        _bufferedGraphics.Graphics.FillPolygon(brush, points)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points)

    End Sub


    ''' <summary>
    ''' Draws an octagonal tube: the outer octagon is built as in drawFillOctagon, and the inner one
    ''' moves each flat side th inward while keeping the S-long flats. For D = 10, S = 4, th = 1 and
    ''' scale = 2, the outer flats lie 10 pixels from the centre and the inner flats 8.
    ''' </summary>
    Public Sub drawfillPipeOcta(pen As Object, brush As Object, D As Object, S As Object, th As Object, scale As Object, xcenter As Object, ycenter As Object)

        Dim P As Single = 8
        Dim d1 As Single = scale * D
        Dim s1 As Single = scale * S
        Dim t1 As Single = scale * th
        Dim points(0 To P - 1) As Point
        points(0).X = Me._originX + (scale * xcenter) - s1 / 2
        points(0).Y = Me._originY - (scale * ycenter) + d1 / 2
        points(1).X = Me._originX + (scale * xcenter) + s1 / 2
        points(1).Y = Me._originY - (scale * ycenter) + d1 / 2
        points(2).X = Me._originX + (scale * xcenter) + d1 / 2
        points(2).Y = Me._originY - (scale * ycenter) + s1 / 2
        points(3).X = Me._originX + (scale * xcenter) + d1 / 2
        points(3).Y = Me._originY - (scale * ycenter) - s1 / 2
        points(4).X = Me._originX + (scale * xcenter) + s1 / 2
        points(4).Y = Me._originY - (scale * ycenter) - d1 / 2
        points(5).X = Me._originX + (scale * xcenter) - s1 / 2
        points(5).Y = Me._originY - (scale * ycenter) - d1 / 2
        points(6).X = Me._originX + (scale * xcenter) - d1 / 2
        points(6).Y = Me._originY - (scale * ycenter) - s1 / 2
        points(7).X = Me._originX + (scale * xcenter) - d1 / 2
        points(7).Y = Me._originY - (scale * ycenter) + s1 / 2

        ' Winding fill mode makes every point enclosed by the outline count as inside, whatever
        ' the vertex order.
        Dim b As New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding)
        b.AddLines(points)
        Dim points2(0 To P - 1) As Point
        points2(0).X = Me._originX + (scale * xcenter) - s1 / 2
        points2(0).Y = Me._originY - (scale * ycenter) + d1 / 2 - t1
        points2(1).X = Me._originX + (scale * xcenter) + s1 / 2
        points2(1).Y = Me._originY - (scale * ycenter) + d1 / 2 - t1

        points2(2).X = Me._originX + (scale * xcenter) + d1 / 2 - t1
        points2(2).Y = Me._originY - (scale * ycenter) + s1 / 2
        points2(3).X = Me._originX + (scale * xcenter) + d1 / 2 - t1
        points2(3).Y = Me._originY - (scale * ycenter) - s1 / 2
        points2(4).X = Me._originX + (scale * xcenter) + s1 / 2
        points2(4).Y = Me._originY - (scale * ycenter) - d1 / 2 + t1
        points2(5).X = Me._originX + (scale * xcenter) - s1 / 2
        points2(5).Y = Me._originY - (scale * ycenter) - d1 / 2 + t1
        points2(6).X = Me._originX + (scale * xcenter) - d1 / 2 + t1
        points2(6).Y = Me._originY - (scale * ycenter) - s1 / 2
        points2(7).X = Me._originX + (scale * xcenter) - d1 / 2 + t1
        points2(7).Y = Me._originY - (scale * ycenter) + s1 / 2
        Dim b2 As New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding)
        b2.AddLines(points2)
        ' The ring is the outer region minus the inner path, so only the wall between the two
        ' octagons is filled; both outlines are stroked afterwards so that the inner edge also
        ' shows.
        Dim region As System.Drawing.Region = New System.Drawing.Region(b)
        region.Exclude(b2)
        _bufferedGraphics.Graphics.FillRegion(brush, region)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points2)

    End Sub
    ''' <summary>
    ''' The bounding box runs from the centre minus scale·diameter/2 to the centre plus that amount
    ''' on each axis; diameter 4 at scale 5 with centre (1, 1) gives a 20 by 20 pixel box whose left
    ''' edge is origin X − 5 and whose top is origin Y − 15.
    ''' </summary>
    Public Sub drawCircle(pen As Object, diameter As Object, scale As Object, xcenter As Object, ycenter As Object)

        Dim rleft As Single = Me._originX - scale * (-xcenter + diameter / 2)
        Dim rtop As Single = Me._originY - scale * (ycenter + diameter / 2)
        Dim rRight As Single = Me._originX + scale * (xcenter + diameter / 2)
        Dim rBottom As Single = Me._originY + scale * (-ycenter + diameter / 2)
        _bufferedGraphics.Graphics.DrawEllipse(pen, rleft, rtop, rRight - rleft, rBottom - rtop)
    End Sub
    ''' <summary>
    ''' Uses the same bounding box as drawCircle; the ellipse is filled and then outlined with the
    ''' pen unless plotWire converts to False.
    ''' </summary>
    Public Sub drawFillCircle(pen As Object, brush As Object, diameter As Object, scale As Object, xcenter As Object, ycenter As Object, Optional plotWire As Object = True)
        Dim rleft As Single = Me._originX - scale * (-xcenter + diameter / 2)
        Dim rtop As Single = Me._originY - scale * (ycenter + diameter / 2)
        Dim rRight As Single = Me._originX + scale * (xcenter + diameter / 2)
        Dim rBottom As Single = Me._originY + scale * (-ycenter + diameter / 2)
        _bufferedGraphics.Graphics.FillEllipse(brush, rleft, rtop, rRight - rleft, rBottom - rtop)
        ' plotWire is an Object converted with CBool, so True, any nonzero number and the text
        ' "True" all draw the outline.
        If CBool(plotWire) Then _bufferedGraphics.Graphics.DrawEllipse(pen, rleft, rtop, rRight - rleft, rBottom - rtop)
    End Sub

    ''' <summary>
    ''' ترسیم متوازیالاضلاع
    ''' </summary>
    ''' <param name="b">طول اضلاع</param>
    ''' <param name="h">عرض اضلاع</param>
    ''' <param name="theta">زاویه اضلاع</param>
    ''' <param name="scaleX">ضریب مقیاس در تصویر</param>
    ''' <param name="scaleY">ضریب مقیاس در تصویر</param>
    ''' <param name="xcenter">مرکز تصویر</param>
    ''' <param name="ycenter">مرکز تصویر</param>
    Public Sub drawFillQuad(pen As Object, brush As Object, b As Object, h As Object, theta As Object,
                            scaleX As Object, scaleY As Object, xcenter As Object, ycenter As Object)
        ' Draws a b by h rectangle turned by theta radians about (xcenter, ycenter). Negating
        ' theta reverses the turn direction relative to drawFillCone, which uses theta as given,
        ' and because the parameter is passed ByVal the caller's value is unchanged.
        theta = -theta
        Dim points(0 To 3) As Point
        ' Each corner is the centre plus ±b/2 along (cos θ, sin θ) and ±h/2 along (−sin θ, cos θ);
        ' with θ = 0, b = 4 and h = 2 the corners are (xc−2, yc−1), (xc−2, yc+1), (xc+2, yc+1) and
        ' (xc+2, yc−1). scaleX and scaleY are applied after the turn, so unequal scales stretch
        ' the turned shape.
        points(0).X = Me._originX + (scaleX * (xcenter - (b / 2) * Math.Cos(theta) - (h / 2) * -Math.Sin(theta)))
        points(0).Y = Me._originY - (scaleY * (ycenter - (b / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta)))
        points(1).X = Me._originX + (scaleX * (xcenter - (b / 2) * Math.Cos(theta) + (h / 2) * -Math.Sin(theta)))
        points(1).Y = Me._originY - (scaleY * (ycenter - (b / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta)))
        points(2).X = Me._originX + (scaleX * (xcenter + (b / 2) * Math.Cos(theta) + (h / 2) * -Math.Sin(theta)))
        points(2).Y = Me._originY - (scaleY * (ycenter + (b / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta)))
        points(3).X = Me._originX + (scaleX * (xcenter + (b / 2) * Math.Cos(theta) - (h / 2) * -Math.Sin(theta)))
        points(3).Y = Me._originY - (scaleY * (ycenter + (b / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta)))
        _bufferedGraphics.Graphics.FillPolygon(brush, points)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points)
    End Sub

    ''' <summary>
    ''' ترسیم مقطع لوله
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="brush">قلم پر کننده</param>
    ''' <param name="diameter">قطر</param>
    ''' <param name="scale">ضریب تغییر اندازه </param>
    ''' <param name="xcenter">شاخص محور افقی</param>
    ''' <param name="ycenter">شاخص افقی محور عمودی</param>
    Public Sub drawfillPipe(pen As Object, brush As Object, diameter As Object, th As Object, scale As Object, xcenter As Object, ycenter As Object)

        ' The ring is approximated by pointCount vertices, a count taken from NumericConstants;
        ' more vertices give a smoother circle.
        Dim pointCount As Single = NumericConstants.GetFloat(38)
        Dim radios As Single = scale * diameter / 2
        Dim pointsP(0 To pointCount - 1) As Point
        For i As Single = 0 To pointCount - 1 Step 1
            ' Vertex i sits at angle (i + 1)/pointCount · 2π, so the vertices run from
            ' 2π/pointCount up to a full turn and none repeats.
            pointsP(i).X = Me._originX + (scale * xcenter) + (radios * Math.Sin((i + 1) / pointCount * 2 * Math.PI))
            pointsP(i).Y = Me._originY - (scale * ycenter) + (radios * Math.Cos((i + 1) / pointCount * 2 * Math.PI))
        Next

        Dim a As New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding)
        a.AddLines(pointsP)
        ' The inner radius is the outer radius less the wall thickness th, both in world units
        ' before scaling; D = 10 and th = 1 at scale 3 give radii of 15 and 12 pixels.
        radios = scale * (diameter / 2 - th)
        Dim pointsP2(0 To pointCount - 1) As Point
        For i As Single = 0 To pointCount - 1 Step 1
            pointsP2(i).X = Me._originX + (scale * xcenter) + (radios * Math.Sin((i + 1) / pointCount * 2 * Math.PI))
            pointsP2(i).Y = Me._originY - (scale * ycenter) + (radios * Math.Cos((i + 1) / pointCount * 2 * Math.PI))
        Next
        Dim a2 As New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding)
        a2.AddLines(pointsP2)
        ' The filled region is the outer polygon minus the inner one, so only the wall is painted;
        ' both polygons are outlined afterwards.
        Dim region As System.Drawing.Region = New System.Drawing.Region(a)
        region.Exclude(a2)

        _bufferedGraphics.Graphics.FillRegion(brush, region)
        _bufferedGraphics.Graphics.DrawPolygon(pen, pointsP)
        _bufferedGraphics.Graphics.DrawPolygon(pen, pointsP2)
    End Sub

    ''' <summary>
    ''' ترسیم شکل مستطیل توپر
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="brush">قلم پرکننده</param>
    ''' <param name="b">عرض</param>
    ''' <param name="h">طول</param>
    ''' <param name="scaleX">ضریب تغییر اندازه افقی</param>
    ''' <param name="scaleY">ضریب تغییر اندازه عمودی</param>
    ''' <param name="xcenter">شاخص افقی مرکز</param>
    ''' <param name="ycenter">شاخص عمودی مرکز</param>
    Public Sub drawFillRectangular(pen As Object, brush As Object,
                           b As Object, h As Object, scaleX As Object, scaleY As Object, xcenter As Object, ycenter As Object)
        ' Axis-aligned rectangle with left = origin X + scaleX·(xcenter − b/2) and top = origin Y
        ' − scaleY·(ycenter + h/2), so its pixel size is scaleX·b by scaleY·h; b = 6 and h = 2 at
        ' scales of 10 with centre (0, 0) give a 60 by 20 box whose top-left corner sits 30 pixels
        ' left of and 10 pixels above the origin.
        Dim left As Single = Me._originX - scaleX * (-xcenter + b / 2)
        Dim top As Single = Me._originY - scaleY * (ycenter + h / 2)
        Dim Right As Single = Me._originX + scaleX * (xcenter + b / 2)
        Dim Bottom As Single = Me._originY + scaleY * (-ycenter + h / 2)
        _bufferedGraphics.Graphics.FillRectangle(brush, left, top, Right - left, Bottom - top)
        _bufferedGraphics.Graphics.DrawRectangle(pen, left, top, Right - left, Bottom - top)

    End Sub

    ''' <summary>
    ''' ترسیم شکل مخروط
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="brush">قلما پرکننده</param>
    ''' <param name="b1">عرض بالایی</param>
    ''' <param name="b2">عرض پایینی</param>
    ''' <param name="theta">زاویه چرخش</param>
    ''' <param name="h">طول بلندی</param>
    ''' <param name="scaleX">ضریب تعییر مقیاس افقی</param>
    ''' <param name="scaleY">ضریب تغییر مقیاس عمودی</param>
    ''' <param name="xcenter">شاخص افقی مرکز</param>
    ''' <param name="ycenter">شاخص عمودی مرکز</param>
    Public Sub drawFillCone(pen As Object, brush As Object,
                           b1 As Object, b2 As Object, theta As Object, h As Object, scaleX As Object, scaleY As Object, xcenter As Object, ycenter As Object)

        ' Draws a four-sided taper: the side at −h/2 along the height axis is b2 wide, the side at
        ' +h/2 is b1 wide, and the whole shape is turned by theta radians without the negation
        ' that drawFillQuad applies. With theta = 0, b1 = 2, b2 = 6 and h = 4 the world corners
        ' are (xc−3, yc−2), (xc−1, yc+2), (xc+1, yc+2) and (xc+3, yc−2).
        Dim points(0 To 3) As Point
        points(0).X = Me._originX + (scaleX * (xcenter - (b2 / 2) * Math.Cos(theta) - (h / 2) * -Math.Sin(theta)))
        points(0).Y = Me._originY - (scaleY * (ycenter - (b2 / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta)))
        points(1).X = Me._originX + (scaleX * (xcenter - (b1 / 2) * Math.Cos(theta) + (h / 2) * -Math.Sin(theta)))
        points(1).Y = Me._originY - (scaleY * (ycenter - (b1 / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta)))
        points(2).X = Me._originX + (scaleX * (xcenter + (b1 / 2) * Math.Cos(theta) + (h / 2) * -Math.Sin(theta)))
        points(2).Y = Me._originY - (scaleY * (ycenter + (b1 / 2) * Math.Sin(theta) + (h / 2) * Math.Cos(theta)))
        points(3).X = Me._originX + (scaleX * (xcenter + (b2 / 2) * Math.Cos(theta) - (h / 2) * -Math.Sin(theta)))
        points(3).Y = Me._originY - (scaleY * (ycenter + (b2 / 2) * Math.Sin(theta) - (h / 2) * Math.Cos(theta)))
        _bufferedGraphics.Graphics.FillPolygon(brush, points)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points)

    End Sub

    ''' <summary>
    ''' ترسیم مستطیل
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="brush">قلم پرکننده</param>
    ''' <param name="b">عرض</param>
    ''' <param name="h">طول</param>
    ''' <param name="scaleX">ضریب تغییر مقیاس افقی</param>
    ''' <param name="scaleY">ضریب تغییر مقیاس عمودی</param>
    ''' <param name="xcenter">شاخص افقی </param>
    ''' <param name="ycenter">شاخص عمودی</param>
    Public Sub drawRectangular(pen As Object, brush As Object,
                           b As Object, h As Object, scaleX As Object, scaleY As Object, xcenter As Object, ycenter As Object)
        ' Uses the same box as drawFillRectangular but draws only its outline.
        Dim left As Single = Me._originX - scaleX * (-xcenter + b / 2)
        Dim top As Single = Me._originY - scaleY * (ycenter + h / 2)
        Dim Right As Single = Me._originX + scaleX * (xcenter + b / 2)
        Dim Bottom As Single = Me._originY + scaleY * (-ycenter + h / 2)

        _bufferedGraphics.Graphics.DrawRectangle(pen, left, top, Right - left, Bottom - top)

    End Sub

    ''' <summary>
    ''' ترسیم مستطیل توپر بدون خط دور
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="brush">قلم پرکننده</param>
    Public Sub drawFillRectangularNB(pen As Object, brush As Object,
                           b As Object, h As Object, scaleX As Object, scaleY As Object, xcenter As Object, ycenter As Object)

        ' Uses the same box as drawFillRectangular but fills it with the brush and draws no
        ' outline.
        Dim left As Single = Me._originX - scaleX * (-xcenter + b / 2)
        Dim top As Single = Me._originY - scaleY * (ycenter + h / 2)
        Dim Right As Single = Me._originX + scaleX * (xcenter + b / 2)
        Dim Bottom As Single = Me._originY + scaleY * (-ycenter + h / 2)
        _bufferedGraphics.Graphics.FillRectangle(brush, left, top, Right - left, Bottom - top)

    End Sub

    ''' <summary>
    ''' ترسیم خط
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="x1">شاخص اول افقی</param>
    ''' <param name="x2">شاخص دوم افقی</param>
    ''' <param name="y1">شاخص اول عمودی</param>
    ''' <param name="y2">شاخص دوم عمودی </param>
    ''' <param name="scalex">ضریب تغییر مقیاس افقی</param>
    ''' <param name="scaley">ضریب تغییر مقیاس عمودی</param>
    Public Sub drawline(pen As Object, x1 As Object, x2 As Object, y1 As Object, y2 As Object,
                        scalex As Object, scaley As Object)

        ' The arguments run x1, x2, y1, y2 rather than as point pairs. Each scaled offset is
        ' rounded to a whole pixel by Convert.ToInt32 before the origin is added, so x1 = 1.26 at
        ' scale 10 lands 13 pixels right of the origin.
        _bufferedGraphics.Graphics.DrawLine(pen,
                                       _originX + Convert.ToInt32(scalex * (x1)),
                                       _originY - Convert.ToInt32(scaley * (y1)),
                                       _originX + Convert.ToInt32(scalex * (x2)),
                                       _originY - Convert.ToInt32(scaley * (y2)))
    End Sub

    ''' <summary>
    ''' ترسیم نماد مرکز ثقل در مرکز ابزار مشاهده
    ''' </summary>
    ''' <param name="x">شاخص افقی</param>
    ''' <param name="y">شاخص عمودی</param>
    Public Sub drawCg(ByVal x As Object, ByVal y As Object)

        ' Draws a centre-of-gravity mark at the view origin with a fixed pixel radius from
        ' NumericConstants, so the mark keeps its size at any scale.
        Dim pointCount As Single = NumericConstants.GetFloat(16)
        Dim radios As Single = NumericConstants.GetFloat(14)
        Dim points(0 To pointCount - 1) As Point
        ' Four quarter-disc sectors are built in turn; each starts from the centre and adds
        ' pointCount − 1 arc vertices across a quarter turn offset by i·π/2.
        For i As Integer = 1 To 4
            points(0).X = _originX
            points(0).Y = _originY
            ' j starts at 1 and the angle is (j + 1)/pointCount · π/2, so the last arc vertex
            ' reaches exactly the end of the quarter turn.
            For j As Single = 1 To pointCount - 1 Step 1
                points(j).X = (_originX + radios * Math.Sin(((j + 1) / pointCount * Math.PI / 2 + i * Math.PI / 2)))
                points(j).Y = (_originY + radios * Math.Cos(((j + 1) / pointCount * Math.PI / 2 + i * Math.PI / 2)))
            Next
            ' The fill alternates, black when IsOdd reports i as odd and white otherwise, which
            ' gives the mark its checkered look; each sector also gets a black outline.
            If GeometryHelpers.IsOdd(i) Then
                _bufferedGraphics.Graphics.FillPolygon(Brushes.Black, points)
            Else
                _bufferedGraphics.Graphics.FillPolygon(Brushes.White, points)
            End If
            _bufferedGraphics.Graphics.DrawPolygon(Pens.Black, points)
        Next
    End Sub

    ''' <summary>
    ''' ترسیم نوشته روی ابژه
    ''' </summary>
    ''' <param name="word">کلمه</param>
    ''' <param name="x">شاخص افقی</param>
    ''' <param name="y">شاخص عمودی</param>
    ''' <param name="scaleX">ضریب تغییر مقیاض افقی</param>
    ''' <param name="scaleY">ضریب تغییر مقیاس عمودی</param>
    Public Sub drawtext(word As Object, x As Object, y As Object, scaleX As Object, scaleY As Object)

        ' A new Tahoma font, with a size from NumericConstants, is built on each call; the text's
        ' top-left corner goes at the point, whose scaled offsets are rounded to whole pixels as
        ' in drawline.
        _bufferedGraphics.Graphics.DrawString(word, New Font("Tahoma", NumericConstants.GetFloat(7), FontStyle.Regular),
                           Brushes.Black, New PointF(Me._originX + Convert.ToInt32(scaleX * (x)),
                                                     Me._originY - Convert.ToInt32(scaleY * (y))))

    End Sub

    ''' <summary>
    ''' ترسیم اندازه گذاری افقی
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="x1">شاخص اول افقی</param>
    ''' <param name="x2">شاخص دوم افقی</param>
    ''' <param name="y1">شاخص اول عمودی</param>
    ''' <param name="y2">شاخص دوم عمودی</param>
    ''' <param name="text">متن اندازه گذاری</param>
    ''' <param name="scalex">ضریب تغییر مقیاض افقی</param>
    ''' <param name="scaley">ضریب تغییر مقیاس عمودی</param>
    Public Sub drawHorizontalDimensions(pen As Object, x1 As Object, x2 As Object, y1 As Object, y2 As Object, text As Object, scalex As Object, scaley As Object)

        ' textUp is an extra lift, in pixels, for the label when the line has no gap for it to sit
        ' in.
        Dim textUp As Single
        ' Dividing a pixel amount by scalex turns it into world units. When the span x2 − x1 is
        ' wider than that threshold, the line is drawn in two parts with a gap around the midpoint
        ' for the label. A span where x2 is less than x1 is negative, so it always takes the
        ' unbroken branch.
        If x2 - x1 > NumericConstants.GetInt(54) / scalex Then
            ' The gap runs from one pixel distance left of the midpoint to another right of it,
            ' both taken from NumericConstants, leaving room for the label placed just left of
            ' centre.
            drawline(pen, x1, (x1 + x2) / 2 - NumericConstants.GetInt(25) / scalex, y1, y2,
                     scalex, scaley)
            drawline(pen, (x1 + x2) / 2 + NumericConstants.GetInt(66) / scalex, x2, y1, y2,
                     scalex, scaley)
            textUp = 0
        Else
            drawline(pen, x1, x2, y1, y2, scalex, scaley)
            textUp = NumericConstants.GetFloat(7)
        End If
        ' The end ticks reach 5 pixels above and below each end whatever the scale; at scaley = 2
        ' that is 2.5 world units.
        drawline(pen, x1, x1, y1 - 5 / scaley, y1 + 5 / scaley, scalex, scaley)
        drawline(pen, x2, x2, y2 - 5 / scaley, y2 + 5 / scaley, scalex, scaley)
        ' The label starts 10 pixels left of the midpoint and 5 pixels above the line, plus textUp
        ' when the line was drawn unbroken.
        drawtext(text, (x2 + x1) / 2 - 10 / scalex,
                 (y1 + y2) / 2 + 5 / scaley + textUp / scaley, scalex, scaley)
    End Sub

    ''' <summary>
    ''' ترسیم اندازه گذاری عمودی
    ''' </summary>
    ''' <param name="pen">قلم</param>
    ''' <param name="x1">شاخص اول افقی</param>
    ''' <param name="x2">شاخص دوم افقی</param>
    ''' <param name="y1">شاخص اول عمودی</param>
    ''' <param name="y2">شاخص دوم عمودی</param>
    ''' <param name="text">متن اندازه گذاری</param>
    ''' <param name="scalex">ضریب تغییر مقیاض افقی</param>
    ''' <param name="scaley">ضریب تغییر مقیاس عمودی</param>
    Public Sub drawVerticalDimensions(pen As Object, x1 As Object, x2 As Object, y1 As Object, y2 As Object, text As Object, scalex As Object, scaley As Object)

        ' Unlike drawHorizontalDimensions, the line always has a gap around the midpoint for the
        ' label; x1 and x2 are passed as the x of both line ends, so callers give equal values for
        ' a vertical line.
        drawline(pen, x1, x2, y1, (y1 + y2) / 2 - NumericConstants.GetInt(25) / scaley,
                 scalex, scaley)
        drawline(pen, x1, x2, (y1 + y2) / 2 + NumericConstants.GetInt(66) / scaley, y2,
                 scalex, scaley)
        ' The ticks are horizontal and reach 5 pixels to either side of each end.
        drawline(pen, x1 - 5 / scalex, x1 + 5 / scalex, y1, y1,
                 scalex, scaley)
        drawline(pen, x2 - 5 / scalex, x2 + 5 / scalex, y2, y2,
                 scalex, scaley)
        ' The label sits 5 pixels left of the line and 10 pixels above the midpoint.
        drawtext(text, (x2 + x1) / 2 - 5 / scalex,
                 (y1 + y2) / 2 + 10 / scaley, scalex, scaley)
    End Sub

    ''' <summary>
    ''' ترسیم اندازه گذاری مقطع تیر فلزی
    ''' </summary>
    ''' <param name="beam">تیر فلزی مکان گذاری شده</param>
    ''' <param name="maxWidth">ارتفاع بلندترین تیر در گروه مورد نظر</param>
    ''' <param name="brush">قلم پرکننده - مرز بر اساس جنس و حالت پرکردن در انها در نظر گرفته می شود</param>
    ''' <param name="pen">قلم</param>
    ''' <param name="scaleX">مقیاس در محور عرض هااا یا افقی</param>
    ''' <param name="scaleY">مقیاس در محور طول ها یا عمودی</param>
    Friend Sub drawSteelBeamDimensions(ByRef beam As SectionModule.PositionedSteelBeam, ByRef maxWidth As Single,
                                      brush As Brush, pen As Pen, scaleX As Single, scaleY As Single)

        If beam.SteelSection.Type = eSteelBeamSectionType.I Then
            If beam.SteelSection.Rotation = NumericConstants.GetDouble(8) Then

                ' maxh is the taller of this section and maxWidth. hmarjin is the free world space
                ' between its top and the view edge, found by halving the view height, dividing by
                ' scaleX and subtracting maxh/2; with height 400, scaleX 10 and maxh 20, hmarjin
                ' is 10.
                Dim maxh As Double = Math.Max(beam.SteelSection.D, maxWidth)
                Dim MinHPlate As Double = beam.SteelSection.tw
                Dim hmarjin As Double = Me.height / 2 / scaleX - maxh / 2

                ' Dimension rows sit at maxh/2 plus hmarjin times factors from NumericConstants,
                ' so the rows keep their spacing as the view resizes; this row gives the flange
                ' width bf. Each label is the value rounded to two places followed by the unit
                ' text from the first design section's project info.
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2, beam.SteelSection.bf / 2,
                                         maxh / 2 + hmarjin * NumericConstants.GetDouble(234), maxh / 2 + hmarjin * NumericConstants.GetDouble(234),
                                         Math.Round(beam.SteelSection.bf, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)

                ' When maxWidth is zero or less, the group-wide row is skipped.
                If maxWidth > 0 Then
                    drawHorizontalDimensions(pen, -maxWidth / 2, maxWidth / 2,
                                                   maxh / 2 + hmarjin * NumericConstants.GetDouble(17), maxh / 2 + hmarjin * NumericConstants.GetDouble(17),
                                            Math.Round(maxWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
                End If

                ' The flange outstand on each side is (bf − tw)/2; bf = 20 and tw = 1 give 9.5 for
                ' both rows. In this right-hand row x1 exceeds x2, so drawHorizontalDimensions
                ' takes its unbroken-line branch.
                drawHorizontalDimensions(pen, beam.SteelSection.bf / 2, MinHPlate / 2,
                                             maxh / 2 + hmarjin * NumericConstants.GetDouble(1), maxh / 2 + hmarjin * NumericConstants.GetDouble(1),
                                                                 Math.Round(((beam.SteelSection.bf - MinHPlate) / 2), 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
                drawHorizontalDimensions(pen, 0 - beam.SteelSection.bf / 2, 0 - MinHPlate / 2,
                                                      maxh / 2 + hmarjin * NumericConstants.GetDouble(1), maxh / 2 + hmarjin * NumericConstants.GetDouble(1),
                                                                          Math.Round(((beam.SteelSection.bf - MinHPlate) / 2), 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)


                ' WVPlate is the free world space beside the wider of maxWidth and bf, found as
                ' for hmarjin; the depth D is dimensioned on a vertical line placed a factor of
                ' WVPlate beyond that edge.
                Dim WVPlate As Double = Me.width / 2 / scaleX - Math.Max(maxWidth, beam.SteelSection.bf) / 2
                drawVerticalDimensions(pen, Math.Max(maxWidth, beam.SteelSection.bf) / 2 + WVPlate * NumericConstants.GetDouble(17),
                                          Math.Max(maxWidth, beam.SteelSection.bf) / 2 + WVPlate * NumericConstants.GetDouble(17),
                                                   0 - beam.SteelSection.D / 2,
                                          beam.SteelSection.D / 2,
                                          Math.Round(beam.SteelSection.D, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
                Return
            End If
        ElseIf beam.SteelSection.Type = eSteelBeamSectionType.Pipe Then
            ' For pipes, y0 is the larger of D and maxWidth, and vmarjin is the free space above
            ' it.
            Dim d1 As Double = beam.SteelSection.D
            Dim y0 As Double = Math.Max(d1, maxWidth)
            Dim t2 As Double = beam.SteelSection.tP
            ' vmarjin divides the view height by scaleX, just as hmarjin does.
            Dim vmarjin As Double = Me.height / 2 / scaleX - y0 / 2
            drawHorizontalDimensions(pen, 0 - d1 / 2,
                                        d1 / 2,
                                        y0 / 2 + vmarjin * NumericConstants.GetDouble(234), y0 / 2 + vmarjin * NumericConstants.GetDouble(234),
                                        Math.Round(d1, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
            If maxWidth > 0 Then
                drawHorizontalDimensions(pen, 0 - maxWidth / 2,
                             maxWidth / 2,
                             y0 / 2 + vmarjin * NumericConstants.GetDouble(17), y0 / 2 + vmarjin * NumericConstants.GetDouble(17),
                             Math.Round(maxWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
            End If

            ' These are the wall thickness rows on each side and the clear inner width D − 2·tP; D
            ' = 10 and tP = 0.5 give labels of 0.5 and 9. The left-hand wall row runs from right
            ' to left, so it is drawn unbroken.
            drawHorizontalDimensions(pen, d1 / 2 - t2,
                                         d1 / 2,
                                         y0 / 2 + vmarjin * NumericConstants.GetDouble(1), y0 / 2 + vmarjin * NumericConstants.GetDouble(1),
                                         Math.Round(t2, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
            drawHorizontalDimensions(pen, 0 - d1 / 2 + t2, 0 - d1 / 2,
                                               y0 / 2 + vmarjin * NumericConstants.GetDouble(1), y0 / 2 + vmarjin * NumericConstants.GetDouble(1),
                                               Math.Round(t2, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
            drawHorizontalDimensions(pen, 0 - d1 / 2 + t2, d1 / 2 - t2,
                                     y0 / 2 + vmarjin * NumericConstants.GetDouble(1), y0 / 2 + vmarjin * NumericConstants.GetDouble(1),
                                     Math.Round(d1 - 2 * t2, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
            Return

        ElseIf beam.SteelSection.Type = eSteelBeamSectionType.steelBox Then
            If beam.SteelSection.Rotation = NumericConstants.GetDouble(8) Then

                Dim maxh As Double = Math.Max(beam.SteelSection.D, maxWidth)
                Dim MinHPlate As Double = beam.SteelSection.tP
                Dim hmarjin As Double = Me.height / 2 / scaleX - maxh / 2
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2, beam.SteelSection.bf / 2,
                                         maxh / 2 + hmarjin * NumericConstants.GetDouble(234), maxh / 2 + hmarjin * NumericConstants.GetDouble(234),
                                         Math.Round(beam.SteelSection.bf, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)

                If maxWidth > 0 Then
                    drawHorizontalDimensions(pen, -maxWidth / 2, maxWidth / 2,
                                   maxh / 2 + hmarjin * NumericConstants.GetDouble(17), maxh / 2 + hmarjin * NumericConstants.GetDouble(17),
                            Math.Round(maxWidth, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
                End If
                drawHorizontalDimensions(pen, beam.SteelSection.bf / 2 - MinHPlate,
                                             beam.SteelSection.bf / 2,
                                             maxh / 2 + hmarjin * NumericConstants.GetDouble(1), maxh / 2 + hmarjin * NumericConstants.GetDouble(1),
                                             Math.Round(MinHPlate, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2 + MinHPlate, -beam.SteelSection.bf / 2,
                                                        maxh / 2 + hmarjin * NumericConstants.GetDouble(1), maxh / 2 + hmarjin * NumericConstants.GetDouble(1),
                                                        Math.Round(MinHPlate, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)
                drawHorizontalDimensions(pen, -beam.SteelSection.bf / 2 + MinHPlate,
                                                    beam.SteelSection.bf / 2 - MinHPlate,
                                                    maxh / 2 + hmarjin * NumericConstants.GetDouble(1), maxh / 2 + hmarjin * NumericConstants.GetDouble(1),
                                                    Math.Round(beam.SteelSection.bf - 2 * MinHPlate, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)

                Dim WVPlate As Double = Me.width / 2 / scaleX - Math.Max(maxWidth, beam.SteelSection.bf) / 2
                drawVerticalDimensions(pen, Math.Max(maxWidth, beam.SteelSection.bf) / 2 + WVPlate * NumericConstants.GetDouble(17),
                                          Math.Max(maxWidth, beam.SteelSection.bf) / 2 + WVPlate * NumericConstants.GetDouble(17),
                                                   0 - beam.SteelSection.D / 2,
                                          beam.SteelSection.D / 2,
                                          Math.Round(beam.SteelSection.D, 2) & CountryLookup.DesignSections(0).ProjectInfo.d, scaleX, scaleY)

            End If
        End If
    End Sub

    ''' <summary>
    ''' ترسیم مقطع تیر فلزی
    ''' </summary>
    ''' <param name="beam">تیر فلزی مکان دهی شده</param>
    ''' <param name="brush">قلم پرکننده</param>
    ''' <param name="pen">قلم</param>
    ''' <param name="scaleX">مقیاس افقی</param>
    ''' <param name="scaleY">مقیاس عمودی</param>
    Friend Sub drawSteelBeam(ByRef beam As SectionModule.PositionedSteelBeam, ByVal brush As Brush, ByVal pen As Pen,
                             ByVal scaleX As Single, ByVal scaleY As Single)

        ' Dispatches on the section type code; a code outside the enum draws nothing.
        If beam.SteelSection.Type = eSteelBeamSectionType.I Then
            drawSteelBeamI(beam, brush, pen, scaleX, scaleY)
        ElseIf beam.SteelSection.Type = eSteelBeamSectionType.Channel Then
            drawSteelChannel(beam, brush, pen, scaleX, scaleY)
        ElseIf beam.SteelSection.Type = eSteelBeamSectionType.Pipe Then
            ' Pipes use scaleX for both axes, so they stay round when the two scales differ.
            drawfillPipe(pen, brush, beam.SteelSection.D, beam.SteelSection.tP, scaleX, beam.CentroidX, beam.CentroidY)
        ElseIf beam.SteelSection.Type = eSteelBeamSectionType.steelBox Then
            ' Box rotation is converted from degrees to radians as in drawSteelBeamI; D and bf
            ' become depth and breadth, and tP is used for both wall thicknesses.
            drawHollowRectangular(pen, brush, beam.SteelSection.D, beam.SteelSection.bf, beam.SteelSection.tP, beam.SteelSection.tP, scaleX, scaleY, beam.CentroidX, beam.CentroidY, beam.SteelSection.Rotation / 360 * 2 * Math.PI)
            Return
        ElseIf beam.SteelSection.Type = eSteelBeamSectionType.Joue Then
            Dim ap2 As SectionModule.PositionedSteelBeam = beam
            Dim ap3 As SectionModule.PositionedSteelBeam = beam

            ap2.CentroidX = beam.CentroidX - beam.SteelSection.bf / 2
            drawSteelBeamI(ap2, brush, pen, scaleX, scaleY)

            ap3.CentroidX = beam.CentroidX + beam.SteelSection.bf / 2
            drawSteelBeamI(ap3, brush, pen, scaleX, scaleY)

        End If

    End Sub

    ''' <summary>
    ''' نمای دور کایسون
    ''' </summary>
    Friend Sub drawBelledCaisson(ByVal pen As Object, ByVal brush As Object, ByVal isNormalCaisson As Object, ByVal caissonLength As Object,
                         ByVal shaftDiameter As Object, ByVal shaftLength As Object, ByVal bellDiameter As Object,
                         ByVal scaleX As Object, ByVal scaleY As Object, ByVal centerX As Object, ByVal centerY As Object)

        ' isNormalCaisson is late bound to Boolean; a true value draws the eight-point outline,
        ' and otherwise the six-point outline below is drawn.
        If isNormalCaisson Then
            Dim points(0 To 8 - 1) As Point

            ' Heights are measured from a base at centerY minus a NumericConstants factor times
            ' caissonLength/2. The shaft runs shaftDiameter wide for shaftLength from that base,
            ' flares to bellDiameter at caissonLength, continues straight to the factor times
            ' caissonLength, and returns down the other side.
            points(0).X = Me._originX + (scaleX * (centerX - shaftDiameter / 2))
            points(0).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2))

            points(1).X = Me._originX + (scaleX * (centerX + shaftDiameter / 2))
            points(1).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2))

            points(2).X = Me._originX + (scaleX * (centerX + shaftDiameter / 2))
            points(2).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2 + shaftLength))

            points(3).X = Me._originX + (scaleX * (centerX + bellDiameter / 2))
            points(3).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2 + caissonLength))

            points(4).X = Me._originX + (scaleX * (centerX + bellDiameter / 2))
            points(4).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2 + NumericConstants.GetDouble(102) * caissonLength))

            points(5).X = Me._originX + (scaleX * (centerX - bellDiameter / 2))
            points(5).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2 + NumericConstants.GetDouble(102) * caissonLength))

            points(6).X = Me._originX + (scaleX * (centerX - bellDiameter / 2))
            points(6).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2 + caissonLength))

            points(7).X = Me._originX + (scaleX * (centerX - shaftDiameter / 2))
            points(7).Y = Me._originY - (scaleY * (centerY - NumericConstants.GetDouble(102) * caissonLength / 2 + shaftLength))

            _bufferedGraphics.Graphics.FillPolygon(brush, points)
            _bufferedGraphics.Graphics.DrawPolygon(pen, points)

            Return
        End If
        ' Six-point outline: the shaft starts at centerY − caissonLength and runs shaftDiameter
        ' wide for shaftLength, then flares to bellDiameter and ends flat at centerY itself, since
        ' −caissonLength + caissonLength cancels.
        Dim point1(0 To 6 - 1) As Point

        point1(0).X = Me._originX + (scaleX * (centerX - shaftDiameter / 2))
        point1(0).Y = Me._originY - (scaleY * (centerY - caissonLength))
        point1(1).X = Me._originX + (scaleX * (centerX + shaftDiameter / 2))
        point1(1).Y = Me._originY - (scaleY * (centerY - caissonLength))

        point1(2).X = Me._originX + (scaleX * (centerX + shaftDiameter / 2))
        point1(2).Y = Me._originY - (scaleY * (centerY - caissonLength + shaftLength))

        point1(3).X = Me._originX + (scaleX * (centerX + bellDiameter / 2))
        point1(3).Y = Me._originY - (scaleY * (centerY - caissonLength + caissonLength))

        point1(4).X = Me._originX + (scaleX * (centerX - bellDiameter / 2))
        point1(4).Y = Me._originY - (scaleY * (centerY - caissonLength + caissonLength))

        point1(5).X = Me._originX + (scaleX * (centerX - shaftDiameter / 2))
        point1(5).Y = Me._originY - (scaleY * (centerY - caissonLength + shaftLength))

        _bufferedGraphics.Graphics.FillPolygon(brush, point1)
        _bufferedGraphics.Graphics.DrawPolygon(pen, point1)
    End Sub

    ''' <summary>
    ''' رسم مقطع تیر I
    ''' </summary>
    ''' <param name="beam">تیر فلزی</param>
    ''' <param name="brush">قلم پرکننده</param>
    ''' <param name="pen">قلم</param>
    ''' <param name="scaleX">مقیاس افقی</param>
    ''' <param name="scaleY">مقیاس عمودی</param>
    Friend Sub drawSteelBeamI(ByRef beam As SectionModule.PositionedSteelBeam, ByVal brush As Brush, ByVal pen As Pen,
                             ByVal scaleX As Single, ByVal scaleY As Single)


        ' Rotation is stored in degrees and converted to radians, so 90 becomes π/2.
        Dim x As Single = beam.CentroidX
        Dim y As Single = beam.CentroidY
        Dim theta As Single = beam.SteelSection.Rotation / 360 * 2 * Math.PI

        ' The twelve vertices trace the outline: bottom flange, right web face, top flange, then
        ' back down the left web face to the bottom flange. All of them are built around the view
        ' origin with the centroid left out.
        Dim n As Integer = 12
        Dim points(0 To n - 1) As Point
        points(0).X = Me._originX + scaleX * (-beam.SteelSection.bf / 2)
        points(0).Y = Me._originY - scaleY * (-beam.SteelSection.D / 2)
        points(1).X = Me._originX + scaleX * (beam.SteelSection.bf / 2)
        points(1).Y = Me._originY - scaleY * (-beam.SteelSection.D / 2)
        points(2).X = Me._originX + scaleX * (beam.SteelSection.bf / 2)
        points(2).Y = Me._originY - scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf)

        points(3).X = Me._originX + scaleX * (beam.SteelSection.tw / 2)
        points(3).Y = Me._originY - scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf)

        points(4).X = Me._originX + scaleX * (beam.SteelSection.tw / 2)
        points(4).Y = Me._originY - scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf)

        points(5).X = Me._originX + scaleX * (beam.SteelSection.bf / 2)
        points(5).Y = Me._originY - scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf)

        points(6).X = Me._originX + scaleX * (beam.SteelSection.bf / 2)
        points(6).Y = Me._originY - scaleY * (beam.SteelSection.D / 2)


        points(7).X = Me._originX + scaleX * (-beam.SteelSection.bf / 2)
        points(7).Y = Me._originY - scaleY * (beam.SteelSection.D / 2)
        points(8).X = Me._originX + scaleX * (-beam.SteelSection.bf / 2)
        points(8).Y = Me._originY - scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf)

        points(9).X = Me._originX + scaleX * (-beam.SteelSection.tw / 2)
        points(9).Y = Me._originY - scaleY * (beam.SteelSection.D / 2 - beam.SteelSection.tf)

        points(10).X = Me._originX + scaleX * (-beam.SteelSection.tw / 2)
        points(10).Y = Me._originY - scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf)

        points(11).X = Me._originX + scaleX * (-beam.SteelSection.bf / 2)
        points(11).Y = Me._originY - scaleY * (-beam.SteelSection.D / 2 + beam.SteelSection.tf)
        ' Each vertex is turned about the view origin: its offset is put back into world y-up
        ' form, rotated counter-clockwise by theta, and flipped again. Because the centroid is
        ' added only afterwards, this is a turn about the section's own centroid, and each result
        ' is rounded to whole pixels again.
        If Not theta = 0 Then
            For i As Integer = 1 To n Step 1

                Dim xx As Single = points(i - 1).X - Me._originX
                Dim yy As Single = -(points(i - 1).Y - Me._originY)
                points(i - 1).X = Me._originX + (xx * Math.Cos(theta) - yy * Math.Sin(theta))
                points(i - 1).Y = Me._originY - (yy * Math.Cos(theta) + xx * Math.Sin(theta))
            Next
        End If
        ' The vertices are shifted by the scaled centroid, with y subtracted to keep world y
        ' pointing up.
        For i As Integer = 1 To n Step 1
            points(i - 1).X = scaleX * x + points(i - 1).X
            points(i - 1).Y = -scaleY * y + points(i - 1).Y
        Next
        _bufferedGraphics.Graphics.FillPolygon(brush, points)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points)

    End Sub

    ''' <summary>
    ''' رسم مقطع ناودانی
    ''' </summary>
    ''' <param name="beam">تیر فلزی</param>
    ''' <param name="brush">قلم پرکننده</param>
    ''' <param name="pen">قلم</param>
    ''' <param name="scaleX">مقیاس افقی</param>
    ''' <param name="scaleY">مقیاس عمودی</param>
    Friend Sub drawSteelChannel(ByRef beam As SectionModule.PositionedSteelBeam, ByVal brush As Brush, ByVal pen As Pen,
                             ByVal scaleX As Single, ByVal scaleY As Single)


        Dim x As Single = beam.CentroidX
        Dim y As Single = beam.CentroidY
        Dim theta As Single = beam.SteelSection.Rotation / 360 * 2 * Math.PI

        ' Nine vertices, the last repeating the first to close the outline; the back of the web
        ' lies at −bf/2, and the flanges reach toward +bf/2.
        Dim n As Integer = 9
        Dim points(0 To n - 1) As Point

        ' nb is half the flange width, mb is the web's inner face tw/2 in from the back, nh2 is
        ' half the depth, and mh2 is the inner face of each flange, tf in from the outer edge.
        Dim nb As Double = beam.SteelSection.bf / 2
        Dim mb As Double = 0 - nb + beam.SteelSection.tw / 2
        Dim nh2 As Double = +beam.SteelSection.D / 2
        Dim mh2 As Double = +beam.SteelSection.D / 2 - beam.SteelSection.tf

        points(0).X = Me._originX + scaleX * -nb
        points(0).Y = Me._originY - scaleY * (-nh2)

        points(1).X = Me._originX + scaleX * -nb
        points(1).Y = Me._originY - scaleY * (nh2)

        points(2).X = Me._originX + scaleX * nb
        points(2).Y = Me._originY - scaleY * (nh2)

        points(3).X = Me._originX + scaleX * nb
        points(3).Y = Me._originY - scaleY * (mh2)

        points(4).X = Me._originX + scaleX * mb
        points(4).Y = Me._originY - scaleY * (mh2)

        points(5).X = Me._originX + scaleX * mb
        points(5).Y = Me._originY - scaleY * (-mh2)

        points(6).X = Me._originX + scaleX * nb
        points(6).Y = Me._originY - scaleY * (-mh2)

        points(7).X = Me._originX + scaleX * nb
        points(7).Y = Me._originY - scaleY * (-nh2)
        points(8).X = points(0).X
        points(8).Y = points(0).Y
        ' The channel uses the same rotation about the view origin and the same centroid shift as
        ' drawSteelBeamI, so it turns about its own centroid.
        If Not theta = 0 Then
            For i As Integer = 1 To n Step 1

                Dim xx As Single = points(i - 1).X - Me._originX
                Dim yy As Single = -(points(i - 1).Y - Me._originY)
                points(i - 1).X = Me._originX + (xx * Math.Cos(theta) - yy * Math.Sin(theta))
                points(i - 1).Y = Me._originY - (yy * Math.Cos(theta) + xx * Math.Sin(theta))
            Next
        End If
        For i As Integer = 1 To n Step 1
            points(i - 1).X = scaleX * x + points(i - 1).X
            points(i - 1).Y = -scaleY * y + points(i - 1).Y
        Next

        _bufferedGraphics.Graphics.FillPolygon(brush, points)
        _bufferedGraphics.Graphics.DrawPolygon(pen, points)
    End Sub

    ''' <summary>
    ''' The parameters are untyped, so arithmetic on them is late bound. The outer rectangle is
    ''' breadth by depth, and the inner one is reduced by 2·thicknessSide across and 2·thicknessTop
    ''' down; breadth 10, depth 20 and both thicknesses 1 give an inner 8 by 18.
    ''' </summary>
    Friend Sub drawHollowRectangular(ByVal pen, ByVal brush, ByVal depth, ByVal breadth, ByVal thicknessTop,
                                    ByVal thicknessSide, ByVal scaleX, ByVal scaleY, ByVal xcenter, ByVal ycenter, ByVal angle)
        Dim P As Single = 4
        Dim points(0 To P - 1) As Point
        points(0).X = Me._originX + (scaleX * (xcenter - breadth / 2))
        points(0).Y = Me._originY - (scaleY * (ycenter - depth / 2))
        points(1).X = Me._originX + (scaleX * (xcenter + breadth / 2))
        points(1).Y = Me._originY - (scaleY * (ycenter - depth / 2))
        points(2).X = Me._originX + (scaleX * (xcenter + breadth / 2))
        points(2).Y = Me._originY - (scaleY * (ycenter + depth / 2))
        points(3).X = Me._originX + (scaleX * (xcenter - breadth / 2))
        points(3).Y = Me._originY - (scaleY * (ycenter + depth / 2))
        Dim b1 As New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding)
        b1.AddLines(points)
        Dim points2(0 To P - 1) As Point
        points2(0).X = Me._originX + (scaleX * (xcenter - (breadth - 2 * thicknessSide) / 2))
        points2(0).Y = Me._originY - (scaleY * (ycenter - (depth - 2 * thicknessTop) / 2))
        points2(1).X = Me._originX + (scaleX * (xcenter + (breadth - 2 * thicknessSide) / 2))
        points2(1).Y = Me._originY - (scaleY * (ycenter - (depth - 2 * thicknessTop) / 2))
        points2(2).X = Me._originX + (scaleX * (xcenter + (breadth - 2 * thicknessSide) / 2))
        points2(2).Y = Me._originY - (scaleY * (ycenter + (depth - 2 * thicknessTop) / 2))
        points2(3).X = Me._originX + (scaleX * (xcenter - (breadth - 2 * thicknessSide) / 2))
        points2(3).Y = Me._originY - (scaleY * (ycenter + (depth - 2 * thicknessTop) / 2))
        ' When angle, in radians, is non-zero, the outer and inner corners are turned with the
        ' same formula as in drawSteelBeamI, about the view origin.
        If angle <> 0 Then
            Dim ang As Single
            For i1 As Single = 1 To P
                ang = points(i1 - 1).X - Me._originX
                Dim ang2 = -(points(i1 - 1).Y - Me._originY)
                points(i1 - 1).X = Me._originX + (ang * Math.Cos(angle) - ang2 * Math.Sin(angle))
                points(i1 - 1).Y = Me._originY - (ang2 * Math.Cos(angle) + ang * Math.Sin(angle))

                ang = points2(i1 - 1).X - Me._originX
                ang2 = -(points2(i1 - 1).Y - Me._originY)
                points2(i1 - 1).X = Me._originX + (ang * Math.Cos(angle) - ang2 * Math.Sin(angle))
                points2(i1 - 1).Y = Me._originY - (ang2 * Math.Cos(angle) + ang * Math.Sin(angle))
            Next

        End If


        ' Both corner arrays are then shifted by the scaled centre, with y subtracted.
        For i1 As Single = 1 To P
            points(i1 - 1).X = scaleX * xcenter + points(i1 - 1).X
            points(i1 - 1).Y = -scaleY * ycenter + points(i1 - 1).Y

            points2(i1 - 1).X = scaleX * xcenter + points2(i1 - 1).X
            points2(i1 - 1).Y = -scaleY * ycenter + points2(i1 - 1).Y
        Next

        Dim b2p3 As New System.Drawing.Drawing2D.GraphicsPath(System.Drawing.Drawing2D.FillMode.Winding)
        b2p3.AddLines(points2)
        ' The region is the outer path less the inner path, so only the wall is filled; both
        ' rectangles are outlined afterwards.
        Dim region2 As System.Drawing.Region = New System.Drawing.Region(b1)
        region2.Exclude(b2p3)
        Me._bufferedGraphics.Graphics.FillRegion(brush, region2)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, points)
        Me._bufferedGraphics.Graphics.DrawPolygon(pen, points2)
    End Sub


#End Region


    ''' <summary>
    ''' برای زمانی که نمی خواهیم در ظاهر ابزار مشاهده ای رسیده ترسیمی انجام شود
    ''' </summary>
    Public Sub DrawEmpty(ByRef illustration As System.Windows.Forms.PictureBox, ByRef graphics As System.Drawing.Graphics)
        ' Clears the passed Graphics directly to the picture box's own back colour, leaving the
        ' buffer and _backgroundColor untouched.
        graphics.Clear(illustration.BackColor)
    End Sub

End Class
