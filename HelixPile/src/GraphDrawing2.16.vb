Partial Module GraphDrawing2

    Public Function DrawTableGR(ByRef g As Graphics, f1 As Boolean, ByRef i As Integer, ByRef p As Integer, ByRef k As Integer, ByRef t As Integer, ByRef r As Integer, ByRef y(,) As String, ByRef c As Boolean, ByRef ius As String, ByVal oo As Integer, ByRef iu As Integer, ByVal fmix As Font, ByVal f8 As Font, ByRef o9 As Boolean, ByRef pbck() As Brush, ByRef fc As Color, ByRef l As Integer) As Integer
        Dim t1 As Integer = y.GetUpperBound(0)
        Dim p1 As Integer = y.GetUpperBound(1)
        Dim tmp As Integer = p1
        Dim nnn As Integer
        Dim x1 As Double = r
        Dim x As Double = t
        Dim p2 As New Pen(Color.Black)
        Dim istx As Single
        Dim minH As Integer
        Dim p4 As Single
        Dim p2ii As Single
        Dim fsii As Single
        Dim f, texts As String
        Dim sy As Single
        Dim s3 As New SolidBrush(Color.Black)
        Dim k2 As Integer
        Dim k3 As Integer
        Dim m As Integer
        Dim mw(t1) As Integer
        Dim tmpw As Double = iu / (t1 + 1)
        If (t1 + 1) * BinaryResources.GetInt(37) < iu Then tmpw = Math.Max(tmpw, BinaryResources.GetDouble(359))
        Dim fsz As SizeF
        Dim j9, mh, fw As Integer
        Dim f3 As Font
        Dim d2, sw2 As Integer
        For k2 = 0 To t1
            For m = 0 To p1
                Try
                    fsz = g.MeasureString(y(k2, m), f8)
                    j9 = CInt(fsz.Width)
                    mh = CInt(Math.Max(mh, fsz.Height))
                    mw(k2) = CInt(Math.Max(mw(k2), j9 + fsz.Height - BinaryResources.GetFloat(3)))
                Catch ex As Exception
                    mw(k2) = BinaryResources.GetInt(76)
                End Try
            Next
        Next
        If o9 Then
            For k2 = 0 To t1
                fw += mw(k2)
            Next
        End If
        If c Then
            f = ius
            g.DrawString(f, fmix, s3, x, x1)
            x1 = x1 + BinaryResources.GetDouble(288)
        End If
        f3 = New Font(fmix.FontFamily.ToString, fmix.Size, FontStyle.Regular)
        p4 = x
        d2 = CInt(x)
        sw2 = CInt(x1)
        Dim zh As Integer
        Dim ww As Integer = CInt(mh * BinaryResources.GetDouble(502))
        Dim hh As Integer = CInt(mh * BinaryResources.GetDouble(286))
        fsii = ww
        If o9 Then
            If f1 Then
                zh = CInt(fsii * (tmp + 1))
            Else
                zh = CInt((p - Math.Max(i, k + 1) + (k + 1)) * fsii)
            End If
        End If
        Select Case l
            Case 1
                d2 = d2 - fw
            Case 2
                d2 = d2 - fw
                x1 = x1 - zh
            Case 3
                x1 = x1 - zh
            Case 0
        End Select
        For k3 = 0 To t1
            sy = mw(k3)
            p4 = d2
            p2ii = x1
            If f1 Then
                For nnn = 0 To tmp
                    istx = p2ii + ww * nnn
                    texts = y(k3, nnn)
                    DrawStringRectangle(g, texts, d2, istx, fsii, sy, 0, 0, True, f8, s3, p2, True, pbck(nnn))
                Next
            Else
                istx = p2ii
                g.DrawRectangle(p2, d2, istx, sy, fsii * (k + 1))
                For nnn = 0 To k
                    istx = p2ii + ww * nnn
                    minH = CInt(p4 + hh)
                    texts = y(k3, nnn)
                    DrawStringRectangle(g, texts, d2, istx, fsii, sy, 0, 0, False, f3, s3, p2, True, pbck(nnn))
                Next
                For nnn = Math.Max(i, k + 1) To p
                    istx = p2ii + ww * nnn
                    texts = y(k3, nnn)
                    DrawStringRectangle(g, texts, d2, istx, fsii, sy, 0, 0, True, f8, s3, p2, True, pbck(nnn))
                Next
            End If
            d2 = d2 + mw(k3)
        Next
        Return CInt(istx + fsii)
    End Function


    Public Function DataSeriesSettingToString(ByRef vif As SeriesStyle) As String
        Dim vis, t1 As String
        vis = vis & vif.ShowLine & cs.b
        vis = vis & vif.BackColor.ToArgb & cs.b
        vis = vis & vif.LineColor.ToArgb & cs.b
        vis = vis & vif.MarkerSize & cs.b
        vis = vis & vif.LineWidth & cs.b
        vis = vis & vif.LineStyle & cs.b
        vis = vis & vif.ShowCaption & vbTab
        vis = vis & vif.ShowDataLabels & cs.b
        vis = vis & vif.Title & cs.b
        vis = vis & vif.UseBackColor & vbTab
        vis = vis & vif.ShowSymbols & cs.b
        t1 = PenToString(vif.LinePen)
        vis = vis & t1
        Return vis
    End Function

    Public Sub StringToDataSeries(ByRef vig As SeriesStyle, ByRef bVis As String, ByRef f As Integer)
        Dim vim As String
        Dim fn As Integer
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        vig.ShowLine = CBool(vim)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        Dim n As Integer
        n = CInt(vim)
        vig.BackColor = Color.FromArgb(n)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        n = CInt(vim)
        vig.LineColor = Color.FromArgb(n)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        vig.MarkerSize = CInt(vim)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        vig.LineWidth = CInt(vim)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        vig.LineStyle = CInt(vim)
        f = fn + 2
        fn = bVis.IndexOf(vbTab, f)
        vim = bVis.Substring(f, fn - f)
        vig.ShowCaption = CBool(vim)
        f = fn + 1
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        vig.ShowDataLabels = CBool(vim)
        f = fn + 2
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        vig.Title = vim
        f = fn + 2
        fn = bVis.IndexOf(vbTab, f)
        vim = bVis.Substring(f, fn - f)
        vig.UseBackColor = CBool(vim)
        f = fn + 1
        fn = bVis.IndexOf(cs.b, f)
        vim = bVis.Substring(f, fn - f)
        vig.ShowSymbols = CBool(vim)
        f = fn + 2
        Try
            vig.LinePen = New Pen(Color.Black)
        Catch ex As Exception
            f = f
        End Try
        StringToPen(bVis, vig.LinePen, f)
    End Sub


    Public Function PenToString(ByRef vi As Pen) As String
        Dim vu As String
        vu = vu & vi.Alignment & a.e
        vu = vu & vi.Color.ToArgb & a.e
        Try
            vu = vu & vi.CustomEndCap.BaseCap.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        Try
            vu = vu & vi.CustomEndCap.BaseInset.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        Try
            vu = vu & vi.CustomEndCap.StrokeJoin.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        Try
            vu = vu & vi.CustomEndCap.WidthScale.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        Try
            vu = vu & vi.CustomStartCap.BaseCap.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        Try
            vu = vu & vi.CustomStartCap.BaseInset.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        Try
            vu = vu & vi.CustomStartCap.StrokeJoin.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        Try
            vu = vu & vi.CustomStartCap.WidthScale.ToString & a.e
        Catch es As Exception
            vu = vu & 0 & a.e
        End Try
        vu = vu & vi.DashCap & a.e
        vu = vu & vi.DashOffset & a.e
        vu = vu & vi.DashStyle & a.e
        vu = vu & vi.EndCap & a.e
        vu = vu & vi.LineJoin & a.e
        vu = vu & vi.MiterLimit & a.e
        vu = vu & vi.StartCap & a.e
        vu = vu & vi.Width & d
        Return vu
    End Function

    Public Sub StringToPen(ByRef bVis As String, ByRef pen As Pen, ByRef f As Integer)
        Dim vim As String
        Dim fn As Integer
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.Alignment = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        Dim n As Integer
        n = CInt(vim)
        pen.Color = Color.FromArgb(n)
        f = fn + 1

        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomEndCap.BaseCap = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomEndCap.BaseInset = CSng(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomEndCap.StrokeJoin = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomEndCap.WidthScale = CSng(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomStartCap.BaseCap = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomStartCap.BaseInset = CSng(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomStartCap.StrokeJoin = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        If vim <> cs.l Then pen.CustomStartCap.WidthScale = CSng(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.DashCap = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.DashOffset = CSng(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.DashStyle = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.EndCap = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.LineJoin = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.MiterLimit = CSng(vim)
        f = fn + 1
        fn = bVis.IndexOf(a.e, f)
        vim = bVis.Substring(f, fn - f)
        pen.StartCap = CInt(vim)
        f = fn + 1
        fn = bVis.IndexOf(d, f)
        vim = bVis.Substring(f, fn - f)
        pen.Width = CSng(vim)
        f = fn + 2
    End Sub

End Module
