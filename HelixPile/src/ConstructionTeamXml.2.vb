' Draws a horizontal construction-stage timeline (month and year bands, grid lines, a marker for
' today and one slanted bar per stage) and converts lists of expense groups to and from delimited
' text. The chart maps every date to a pixel column through one scale, pixels per day, measured
' from the first day of the starting month. The expense text writer appends each order's fields to
' a caller-owned string. The reader consumes that kind of text from a character offset that it
' advances as it goes.
Imports System.Math

Partial Module ConstructionTeamXml

    ''' <summary>
    ''' Draws on a Graphics taken from g. Rows are 42 px apart starting at DY0, and the date axis
    ''' starts at Y0 + Offset. On success it returns the drawn date range through d1 and d2. Any
    ''' exception raised while drawing the stage bars and labels is shown in a message box, and in
    ''' that case d1 and d2 are left unchanged.
    ''' </summary>
    Public Sub Draw_StageDurationBars(ByRef g As Object, ByRef stages As List(Of StageListHelpers.StageSettings), ByRef Cal As DateBoundaries, ByRef Pin_Construction_Stage_2_Calendear As Boolean, ByVal Y0 As Integer, ByVal DY0 As Integer, ByVal dp As Integer, ByVal maxh As Integer, ByRef Gantt_Forward_Logic As Boolean, ByRef d1 As Date, ByRef d2 As Date)
        Dim i, j, k, y1 As Integer
        Dim gr As Graphics : gr = g.CreateGraphics()
        Dim n As Integer : n = stages.Count - 1
        Dim y2, y3, h2, h3, h4, h5, x2, x3, x4, x4b As Integer
        Dim myfont As Font = New Font("Arial", 7, FontStyle.Regular)
        Dim mybrush As SolidBrush = New SolidBrush(Color.OrangeRed)
        Dim mybrush_text As SolidBrush = New SolidBrush(Color.Black)
        Dim hd As Integer = 23
        Dim ddh As Integer = 42
        Dim myPen As Pen = New Pen(Color.Black)
        myPen.Width = 0
        Dim ds As String, s1 As String, s2 As String
        Dim myPath As New Drawing2D.GraphicsPath()
        Dim x As Double
        Dim Draw_Title As Boolean = True
        Dim Offset As Integer = 45
        Dim sdate, d3, stD, edt As Date
        Dim clrs() As Color
        Dim d0 As Date
        Dim sdate0 As Date
        Dim edt0 As Date

        ' The range always runs from the first day of the start month to the first day of the
        ' month after the end month. For example, stages from 14 Mar to 20 Jun give 1 Mar to 1
        ' Jul.
        If Not Pin_Construction_Stage_2_Calendear Then
            sdate = stages(0).Stage_StartDate
            sdate = DateAdd(DateInterval.Day, 0 - (stages(0).Stage_StartDate.Day - 1), sdate)
            edt = stages(n).Stage_EndDate

            edt = DateAdd(DateInterval.Day, 0 - (stages(n).Stage_EndDate.Day - 1), edt)
            edt = DateAdd(DateInterval.Month, 1, edt)
        Else
            ' When pinned, the calendar's first and last dates can widen the range. If Cal.Dates
            ' cannot be read, the stage dates alone are used.
            Try
                sdate = stages.Item(0).Stage_StartDate
                If Cal.Dates(0) < sdate Then sdate = Cal.Dates(0)
            Catch ex As Exception
                sdate = stages.Item(0).Stage_StartDate
            End Try

            sdate0 = sdate
            sdate = DateAdd(DateInterval.Day, 0 - (sdate.Day - 1), sdate)
            Try
                edt = stages.Item(n).Stage_EndDate
                h5 = Cal.Dates.GetUpperBound(0)
                If Cal.Dates(h5) > edt Then edt = Cal.Dates(h5)
            Catch ex As Exception
                edt = stages.Item(n).Stage_EndDate
            End Try

            edt0 = edt
            edt = DateAdd(DateInterval.Day, 0 - (edt.Day - 1), edt)
            edt = DateAdd(DateInterval.Month, 1, edt)
        End If
        Try
            ' Pixels per day. For example, with maxh 1055, Offset 45 and Y0 10, a 181-day range
            ' gives 1000/181, about 5.52.
            x = (maxh - Offset - Y0) / (edt.ToOADate() - sdate.ToOADate())
        Catch ex As Exception
            x = 1
        End Try

        clrs = New Color(1) {}
        clrs(0) = Color.LightBlue
        clrs(1) = Color.LightCyan
        ' h3 is the top of the year band, below every stage row. y3 is the month band, 42 px above
        ' it.
        h3 = DY0 + ddh + hd + ddh + (n + 1) * ddh
        y3 = h3 - 42
        Dim ys, ye As Integer
        d3 = sdate
        ys = Y0 + Offset
        j = 1
        ' Fills one rectangle per month, alternating between two colours. j starts at 1, so the
        ' first month is LightCyan.
        While d3 < edt
            d3 = DateAdd(DateInterval.Month, 1, d3)
            ye = Y0 + Offset + (d3.ToOADate() - sdate.ToOADate()) * x
            mybrush.Color = clrs(j)
            gr.FillRectangle(mybrush, ys, y3, ye - ys, 42)
            If j = 0 Then j = 1 : GoTo LL0
            If j = 1 Then j = 0 : GoTo LL0
LL0:
            ys = ye
        End While

        j = sdate.Year
        i = edt.Year

        clrs(0) = Color.LightGreen
        clrs(1) = Color.LightSkyBlue
        ' A range within a single calendar year gets one unlabelled band. Otherwise each year gets
        ' its own labelled segment.
        If j = i Then
            ys = Y0 + Offset
            ye = ys + (edt.ToOADate() - sdate.ToOADate()) * x
            mybrush.Color = clrs(0)
            gr.FillRectangle(mybrush, ys, h3, ye - ys, 42)
        Else
            stD = sdate
            d0 = sdate

            k = 0
            ' Steps month by month and closes a year segment at the first month whose year exceeds
            ' d0's year. That segment runs from d0 to that month and is labelled with the earlier
            ' year.
            While stD < edt
                stD = DateAdd(DateInterval.Month, 1, stD)
                j = d0.Year
                i = stD.Year
                If i > j Then
                    mybrush.Color = clrs(k)
                    If k = 0 Then k = 1 : GoTo LL2
                    If k = 1 Then k = 0 : GoTo LL2
LL2:
                    ys = Y0 + Offset + (d0.ToOADate() - sdate.ToOADate()) * x
                    y1 = (stD.ToOADate() - d0.ToOADate()) * x
                    gr.FillRectangle(mybrush, ys, h3, y1, 42)
                    gr.DrawRectangle(myPen, ys, h3, y1, 42)
                    ds = CStr(j)
                    ' Centres the label by assuming each character is about 8 px wide.
                    x4b = ys + y1 / 2 - ds.Length * 16 / 2
                    gr.DrawString(ds, myfont, mybrush_text, x4b, h3 + 16)
                    d0 = stD
                End If
            End While

            ' The last year's segment runs from d0 to edt. It carries the opposite colour to the
            ' segment before it and is labelled with edt's year.
            mybrush.Color = clrs(k)
            ys = Y0 + Offset + (d0.ToOADate() - sdate.ToOADate()) * x
            y1 = (edt.ToOADate() - d0.ToOADate()) * x
            gr.FillRectangle(mybrush, ys, h3, y1, 42)
            myPen.Color = Color.Blue
            gr.DrawRectangle(myPen, ys, h3, y1, 42)
            ds = CStr(edt.Year)
            x4b = ys + y1 / 2 - ds.Length * 16 / 2
            gr.DrawString(ds, myfont, mybrush_text, x4b, h3 + 16)
        End If

        stD = sdate
        myPen.Color = Color.Blue

        Dim dayName As String = stD.DayOfWeek.ToString
        ' Moves forward to the first Monday on or after the range start, so the grey bars begin on
        ' a Monday.
        Do While dayName <> ("Monday")
            stD = DateAdd(DateInterval.Day, 1, stD)
            dayName = stD.DayOfWeek.ToString
        Loop

        d3 = DateAdd(DateInterval.Day, 1, stD)
        mybrush.Color = Color.LightGray

        While d3 <= edt
            ys = Y0 + Offset + (stD.ToOADate() - sdate.ToOADate()) * x
            ' Each grey bar is two days wide but never narrower than 1 px. It spans from DY0 down
            ' to the month band.
            y1 = Max(2 * x, 1)
            gr.FillRectangle(mybrush, ys, DY0, y1, Math.Abs(DY0 - y3))
            stD = DateAdd(DateInterval.Day, 670 / 8, stD)
            d3 = DateAdd(DateInterval.Day, 1, stD)
        End While

        stD = sdate
        myPen.Color = Color.Blue
        ' One vertical blue line at each month start, from DY0 down to the top of the year band.
        While stD <= edt
            ys = Y0 + Offset + (stD.ToOADate() - sdate.ToOADate()) * x
            gr.DrawLine(myPen, ys, DY0, ys, h3)
            stD = DateAdd(DateInterval.Month, 1, stD)
        End While

        ys = Y0 + Offset
        ye = ys + (edt.ToOADate() - sdate.ToOADate()) * x

        myPen.Color = Color.Blue
        gr.DrawLine(myPen, Y0, DY0, ye, DY0)
        gr.DrawLine(myPen, Y0, h3, ye, h3)
        gr.DrawLine(myPen, Y0, y3, ye, y3)

        s1 = "Scale"
        x4b = Y0 + 16
        gr.DrawString(s1, myfont, mybrush_text, x4b, y3 + 2)

        s1 = "Days"
        gr.DrawString(s1, myfont, mybrush_text, x4b, y3 + 2 + 42)

        Dim c1 As Color
        Dim mpath As Drawing2D.GraphicsPath
        If Draw_Title Then
            h2 = 21
            c1 = Color.Red
            mpath = New Drawing2D.GraphicsPath()
            ' The red triangle is drawn only when today lies inside the drawn range. This
            ' overwrites h3, which is reassigned before the stage bars use it.
            If sdate <= Today() And Today() <= edt Then
                mpath.StartFigure()
                x2 = Y0 + Offset + (Today.ToOADate() - sdate.ToOADate()) * x
                y2 = h3 - 16 + ddh
                x3 = x2 + h2 / 2
                h3 = y2 + h2
                x4 = x2 - h2 / 2
                mpath.AddLine(x2, y2, x3, h3)
                mpath.AddLine(x3, h3, x4, h3)
                mpath.AddLine(x4, h3, x2, y2)
                mpath.CloseFigure()
                mybrush.Color = c1
                gr.FillPath(mybrush, mpath)
                gr.DrawPath(myPen, mpath)
                ds = CStr(Today)
                gr.DrawString(ds, myfont, mybrush_text, x2 - ds.Length * 2, h3 + 2)
            End If
        End If

        stD = sdate
        Dim n2 As Integer

        While stD < edt
            n2 = stD.Month
            ds = ReturnMonthLetter(n2)
            ' Month names shrink to one letter when the scale drops below 0.11*30/(12/11.5), about
            ' 3.16 px per day.
            If x < 0.11 * 30.0# / (12 / 11.5) Then ds = ds.Substring(0, 1)
            x2 = Y0 + Offset + (96.467833333332 + (stD.ToOADate() - sdate.ToOADate())) * x - ds.Length * 17 / 2
            gr.DrawString(ds, myfont, mybrush_text, x2, y3 + 16)
            stD = DateAdd(DateInterval.Month, 1, stD)
        End While

        myPen.Color = Color.Black

        mybrush.Color = Color.OrangeRed
        ' Here x2, y3 and h3 hold x coordinates, and h2, y2, h4 and h5 hold y coordinates.
        x2 = Y0 + Offset + (stages.Item(0).Stage_StartDate.ToOADate() - sdate.ToOADate()) * x

        h2 = (DY0 + ddh)
        y2 = h2
        ' The bar's bottom-right corner is at start + duration. Its top-right corner is pulled
        ' back by the next stage's overlap, but never to the left of the start. For example, start
        ' 0, duration 30, overlap 10 and x = 5 give a top edge of 100 px and a bottom edge ending
        ' at 150 px.
        h3 = x2 + (stages.Item(0).Stage_Duration * x)
        y3 = h3

        If n > 0 Then
            y3 = x2 + (stages.Item(0).Stage_Duration - stages.Item(1).Stage_Overlap) * x
            y3 = Max(x2, y3)
        End If

        h4 = (h2 + hd)

        h5 = (h4)
        x4b = x2

        Try
            myPath.StartFigure()
            myPath.AddLine(x2, h2, y3, y2)
            myPath.AddLine(y3, y2, h3, h5)
            myPath.AddLine(h3, h5, x4b, h4)
            myPath.AddLine(x4b, h4, x2, h2)
            myPath.CloseFigure()
            gr.FillPath(mybrush, myPath)
            gr.DrawPath(myPen, myPath)

            ' The Date is turned into text by implicit conversion. The first stage's start label
            ' goes above its bar.
            s1 = stages.Item(0).Stage_StartDate
            x3 = x2
            gr.DrawString(s1, myfont, mybrush_text, x3, h2 - ddh + 16)

            s2 = stages.Item(0).Stage_EndDate
            x3 = h3 + 16
            gr.DrawString(s2, myfont, mybrush_text, x3, h2 + 2)

            If n > 0 Then
                For i = 1 To n
                    h2 = h2 + ddh
                    x2 = Y0 + Offset + (stages(i).Stage_StartDate.ToOADate() - sdate.ToOADate()) * x
                    y2 = h2
                    h3 = x2 + (stages(i).Stage_Duration * x)
                    y3 = h3

                    If i < n Then
                        y3 = x2 + (stages(i).Stage_Duration - stages(i + 1).Stage_Overlap) * x
                        y3 = Max(y3, x2)
                    End If

                    h4 = (h2 + hd)

                    h5 = (h4)
                    ' For later stages, the bottom-left corner sits at the previous stage's end,
                    ' kept between this bar's start and its top-right corner. For the first stage
                    ' it is the start itself.
                    x4b = Y0 + Offset + (stages(i - 1).Stage_EndDate.ToOADate() - sdate.ToOADate()) * x
                    x4b = Max(x4b, x2)
                    x4b = Min(x4b, y3)

                    myPath.Reset()
                    myPath.StartFigure()
                    myPath.AddLine(x2, h2, y3, y2)
                    myPath.AddLine(y3, y2, h3, h5)
                    myPath.AddLine(h3, h5, x4b, h4)
                    myPath.AddLine(x4b, h4, x2, h2)
                    myPath.CloseFigure()
                    gr.FillPath(mybrush, myPath)
                    gr.DrawPath(myPen, myPath)

                    s1 = stages(i).Stage_StartDate
                    x3 = x2 - 19 - s1.Length * 16
                    gr.DrawString(s1, myfont, mybrush_text, x3, h2 + 2)

                    s2 = stages(i).Stage_EndDate
                    ' End dates are written to the right of the bar, except the last stage's end
                    ' date, which goes below its bar.
                    If i < n Then
                        x3 = h3 + 16
                        gr.DrawString(s2, myfont, mybrush_text, x3, h2 + 2)
                    Else
                        x3 = h3 - s1.Length * 16
                        gr.DrawString(s2, myfont, mybrush_text, x3, h4 + 2)
                    End If
                Next

            End If

            myPen.Color = Color.Blue

            h5 = DY0 + ddh + hd + ddh + (n + 1) * ddh + 42
            ' Outlines the left label column, which is Offset pixels wide and reaches the bottom
            ' of the year band.
            gr.DrawRectangle(myPen, Y0, DY0, Offset, h5 - DY0)

            h2 = DY0 + ddh
            h3 = (edt.ToOADate() - sdate.ToOADate()) * x + Offset + Y0
            x3 = Y0 + 16
            Dim yLeft, yRight As Double
            For i = 0 To n
                ds = "Stage" + CStr(i)
                Try
                    ' Appends "CL=" with the lower of the left surface's last Y and the right
                    ' surface's first Y, rounded to 2 places. If either surface cannot be read,
                    ' the label stays as just "Stage" plus the index.
                    j = stages(i).LeftSurface.GetUpperBound(0)
                    yLeft = stages(i).LeftSurface(j).Y
                    yRight = stages(i).RightSurface(0).Y
                    ds += "CL=" + CStr(Math.Round(Min(yLeft, yRight), 2))
                Catch ex As Exception

                End Try
                gr.DrawString(ds, myfont, mybrush_text, x3, h2 + 2)
                If i < n Then
                    gr.DrawLine(myPen, Y0, h2 + 26, h3, h2 + 26)
                End If
                h2 = h2 + ddh
            Next
            d1 = sdate
            d2 = edt
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Writes each group in list order into the same string s. A group with no orders adds nothing.
    ''' </summary>
    Public Sub GeneralExpensesToString(ByRef ge As List(Of ExpenseGroup), ByRef s As String, ByRef b As String)
        Dim u = ge.Count - 1
        Dim i As Integer
        If u < 0 Then Exit Sub
        For i = 0 To u
            GeneralExpenseToString(ge(i), s, b)
        Next
    End Sub
    ''' <summary>
    ''' Each order becomes 11 fields joined by b, with a newline in place of the last separator.
    ''' Empty fields become "unknown", except Cost, which becomes "0". Unit and Contact are not
    ''' substituted when empty, only when reading them throws.
    ''' </summary>
    Public Sub GeneralExpenseToString(ByRef ge As ExpenseGroup, ByRef s As String, ByRef b As String)
        Dim j As Integer : j = ge.Orders.Count - 1
        Dim m As String
        Dim i As Integer

        If j < 0 Then Exit Sub
        For i = 0 To j
            Try
                m = ge.Orders.Item(i).OrderNo
                If m = "" Then m = "unknown"
            Catch ex As Exception
                m = "unknown"
            End Try
            s = s + m + b
            Try
                m = ge.Orders.Item(i).Edate
            Catch ex As Exception
                ' If the date cannot be read, today's OLE date number is written as text instead.
                m = Today.ToOADate
            End Try
            s = s + m + b
            Try
                m = ge.Orders.Item(i).Name
                If m = "" Then m = "unknown"
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + b
            Try
                m = ge.Orders.Item(i).Type
                If m = "" Then m = "unknown"
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + b
            Try
                m = ge.Orders.Item(i).Cost
                If m = "" Then m = "0"
            Catch ex As Exception
                m = "0"
            End Try
            s = s + m + b
            Try
                m = ge.Orders.Item(i).Quantity
                If m = "" Then m = "unknown"
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + b
            Try
                m = ge.Orders.Item(i).Unit
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + b
            Try
                m = ge.Orders.Item(i).Contact
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + b
            Try
                m = ge.Orders.Item(i).ContactCompany
                If m = "" Then m = "unknown"
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + b
            Try
                m = ge.Orders.Item(i).ContactTel
                If m = "" Then m = "unknown"
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + b
            Try
                m = ge.Orders.Item(i).ContactEmail
                If m = "" Then m = "unknown"
            Catch ex As Exception
                m = "unknown"
            End Try

            s = s + m + vbNewLine

        Next

    End Sub

    ''' <summary>
    ''' Replaces the list's contents. The text at cnt, up to the next "$", is the highest group
    ''' index. For example, with cnt 0 and "1$…" as input, n is 1, cnt becomes 3, and two groups are
    ''' read. StringToGeneralExpense advances cnt past each group.
    ''' </summary>
    Public Sub StringToGeneralExpenses(ByRef ge As List(Of ExpenseGroup), ByRef s As String, ByRef cnt As Integer, ByRef b As String)
        ge.Clear()
        Dim j As Integer : j = s.IndexOf("$", cnt)
        Dim c As String : c = s.Substring(cnt, j - cnt)
        ' A negative count yields one empty group and leaves cnt where it was.
        Dim n As Integer : n = c : If n < 0 Then ge.Add(New ExpenseGroup) : Exit Sub
        ' Skips the count text plus two characters, the "$" and the one after it.
        cnt = cnt + c.Length + 2
        Dim i As Integer
        For i = 0 To n
            ge.Add(New ExpenseGroup)
            StringToGeneralExpense(ge(i), s, cnt, b)
        Next

    End Sub

End Module
