Imports System.Drawing.Drawing2D

Partial Module SummaryTableBuilder
#Region "BlackMagic"
#End Region


    Public Sub DrawSurfaceSurcharge(ByRef a As Graphics, b As SurchargeCalculations.Surcharge, ByRef c As List(Of StageListHelpers.StageSettings), d As Integer, e As Integer, f As Integer, ByRef g As GraphDrawing2.GraphSettings,
                                    h As ProjectInfoHelper.ProjectInfo2, i As Double, ByRef j As Boolean, ByRef k As Integer, ByRef l As Font)

        Dim idx, m As Integer
        Dim xPix, xLoad, yPix, yLoad, xPrevLoad, yPrevLoad, xPrev, yPrev As Integer
        Dim n As Double = i 'to change the size of surcharge arrows
        Dim o As Integer = 19 'to change the size of surcharge arrowhead

        Dim p As New Drawing.Pen(Color.DimGray)
        Dim q As New SolidBrush(Color.Red)

        Dim r As Double = g.XScale 'factor to be multiplied with given universal length to find drawing units
        Dim s As Double = g.YScale 'factor to be multiplied with given universal length to find drawing units
        Dim t, u As Integer, v, w As Double

        Dim x1 As Double(), y1 As Double() 'stores x and y coordinates of face points in inch value
        Dim qx1 As Double(), qy1 As Double() 'stores x and y magnitude of load along the face points

        Dim Z As Integer = 0 'index of points

        If g.ReverseXAxis = False Then
            t = 1
            v = g.Xmin
        Else
            t = -1
            v = g.Xmax
        End If
        If g.DrawCurve = False Then
            u = 1
            w = g.Ymin
        Else
            u = -1
            w = g.Ymax
        End If

        p.Width = 0.0F
        xPix = e + (b.X1 - v) * t * r
        yPix = f + (b.Stages(0).Z1 - w) * u * s

        'User can customize the Surcharge color here
        p.Color = Color.Red
        If b.Stages(d).IsActive = False Then
            p.Color = Color.DimGray
            q.Color = Color.DimGray
        End If
        If j = True Then
            p.Color = Color.FromArgb(k, p.Color.R, p.Color.G, p.Color.B)
            q.Color = Color.FromArgb(k, q.Color.R, q.Color.G, q.Color.B)
        End If

        Dim Cos, Sin As Double, AbsMag, ang As Double
        If b.IsSurface = True Then
            ReDim x1(0), y1(0), qx1(0), qy1(0)
            'first point of face 
            x1(0) = b.X1
            y1(0) = b.Stages(d).Z1
            qx1(0) = b.Stages(d).qX1
            qy1(0) = b.Stages(d).qZ1

            m = c(d).LeftSurface.GetUpperBound(0)
            Dim x As Double
            Try
                Sin = (b.Stages(d).qZ2 - b.Stages(d).qZ1) / (b.X2 - b.X1)
            Catch ex As Exception
                Sin = 0
            End Try
            Try
                Cos = (b.Stages(d).qX2 - b.Stages(d).qX1) / (b.X2 - b.X1)
            Catch ex As Exception
                Cos = 0
            End Try

            'Population of face points and respective load variation
            For idx = 0 To m - 1
                x = c(d).LeftSurface(idx).X
                Dim y As Double = c(d).LeftSurface(idx).Y
                If x >= b.X1 And x <= b.X2 Then
                    Z = Z + 1
                    ReDim Preserve x1(Z), y1(Z), qx1(Z), qy1(Z)
                    x1(Z) = x 'x coordinate of face points
                    y1(Z) = y 'y coordinate of face points
                    qy1(Z) = b.Stages(d).qZ1 + Sin * (x - b.X1) 'load variation along face points
                    qx1(Z) = b.Stages(d).qX1 + Cos * (x - b.X1) 'load variation along face points
                End If
            Next
            Z = Z + 1
            ReDim Preserve x1(Z), y1(Z), qx1(Z), qy1(Z)
            x1(Z) = b.X2
            y1(Z) = b.Stages(d).Z2
            qy1(Z) = b.Stages(d).qZ2
            qx1(Z) = b.Stages(d).qX2

            xPrevLoad = e + (x1(0) - v) * t * r 'getting x pixel value of first point on face
            yPrevLoad = f + (y1(0) - w) * u * s 'getting y pixel value of first point on face
            xPrev = xPrevLoad
            yPrev = yPrevLoad

            If b.Stages(d).IsActive = True Then
                p.Color = Color.Red : p.Width = 2.0F : p.DashStyle = DashStyle.Solid
            Else
                p.Color = Color.DimGray : p.Width = 0.0F : p.DashStyle = DashStyle.Dash
            End If
            If j = True Then _
                            p.Color = Color.FromArgb(k, p.Color.R, p.Color.G, p.Color.B)

            For idx = 0 To Z
                xPix = e + (x1(idx) - v) * t * r
                yPix = f + (y1(idx) - w) * u * s
                xLoad = xPix - qx1(idx) * n 'starting point of arrowhead, shifted by the given qx and qy
                yLoad = yPix - qy1(idx) * n

                ang = Math.Atan(qx1(idx) / qy1(idx)) 'angle that the pattern line at that point makes with Z direction
                AbsMag = Math.Round((qx1(idx) ^ 2 + qy1(idx) ^ 2) ^ 0.5, 2)
                Dim txt = AbsMag
                GraphDrawing2.DrawLeader(a, xPix, yPix, AbsMag * n, (Math.PI / 2) - ang, o, 0, txt, p, l)

                'then the load line is drawn
                a.DrawLine(p, xLoad, yLoad, xPrevLoad, yPrevLoad)
                a.DrawLine(p, xPix, yPix, xPrev, yPrev)
                xPrevLoad = xLoad
                yPrevLoad = yLoad
                xPrev = xPix
                yPrev = yPix
            Next

            Dim lague As Double = 88
            Dim gap As Double = Math.Abs((0.5 * lague) / r) 'the gap between 2 udl pattern line
            Dim slope As Double, x0r As Double, y0r As Double, qxr As Double, qzr As Double
            For idx = 0 To Z - 1

                If (x1(idx + 1) - x1(idx)) * t * r > lague Then
                    slope = (y1(idx + 1) - y1(idx)) / (x1(idx + 1) - x1(idx))
                    For x0r = x1(idx) + gap To x1(idx + 1) - gap Step gap
                        y0r = y1(idx) + slope * (x0r - x1(idx)) 'y reference to draw pattern lines 

                        xPix = e + (x0r - v) * t * r : yPix = f + (y0r - w) * u * s
                        qzr = b.Stages(d).qZ1 + Sin * (x0r - b.X1) 'load variation at the pattern line
                        qxr = b.Stages(d).qX1 + Cos * (x0r - b.X1) 'load variation at the pattern line
                        xLoad = xPix - qxr * n : yLoad = yPix - qzr * n
                        ang = Math.Atan(qxr / qzr)
                        AbsMag = Math.Round((qxr ^ 2 + qzr ^ 2) ^ 0.5, 2)
                        GraphDrawing2.DrawLeader(a, xPix, yPix, AbsMag * n, (Math.PI / 2) - ang, o, 0, "", p, l)
                    Next
                End If
            Next
        End If

    End Sub

#Region "Surcharge Plotting"
    Public Sub DrawSurcharge(ByRef a As Graphics, b As SurchargeCalculations.Surcharge, c As Integer, d As Integer, e As Integer, ByRef f As GraphDrawing2.GraphSettings, g As ProjectInfoHelper.ProjectInfo2, h As Double, ByRef i As Boolean, ByRef j As Integer, ByRef k As Font, l As Color)

        Dim Z, m, n As Integer
        Dim o As Double = h 'to change the size of surcharge arrows
        Dim p As Integer = 19 'to change the size of surcharge arrowhead

        Dim q As New Drawing.Pen(Color.DimGray)
        Dim s As New SolidBrush(l)

        Dim t As Double = f.XScale 'factor to be multiplied with given universal length to find drawing units
        Dim u As Double = f.YScale 'factor to be multiplied with given universal length to find drawing units
        Dim v, w As Integer, x, y As Double

        'getting the reference location
        If f.ReverseXAxis = False Then
            v = 1
            x = f.Xmin
        Else
            v = -1
            x = f.Xmax
        End If
        If f.DrawCurve = False Then
            w = 1
            y = f.Ymin
        Else
            w = -1
            y = f.Ymax
        End If

        q.Width = 0.0F
        m = d + (b.X1 - x) * v * t
        n = e + (b.Stages(0).Z1 - y) * w * u

        q.Color = l
        If b.Stages(c).IsActive = False Then
            q.Color = Color.DimGray
            s.Color = Color.DimGray
        End If
        If i = True Then
            q.Color = Color.FromArgb(j, q.Color.R, q.Color.G, q.Color.B)
            s.Color = Color.FromArgb(j, s.Color.R, s.Color.G, s.Color.B)
        End If

        Dim Cos As Double, AbsMag As Double
        If b.IsSurface = False And b.IsOnWall = False Then

            Dim x1 As Double(), y1 As Double() 'stores x and y coordinates of face points in inch value
            Dim qx1 As Double(), qy1 As Double() 'stores x and y magnitude of load

            ReDim x1(2), y1(2), qx1(2), qy1(2)

            x1(0) = b.X1 : y1(0) = b.Stages(c).Z1
            qx1(0) = b.Stages(c).qX1 : qy1(0) = b.Stages(c).qZ1

            x1(1) = b.X2 : y1(1) = b.Stages(c).Z2
            qy1(1) = b.Stages(c).qZ2 : qx1(1) = b.Stages(c).qX2

            Dim m0, n0, m2, n2 As Integer
            m2 = d + (x1(0) - x) * v * t
            n2 = e + (y1(0) - y) * w * u
            m0 = m2
            n0 = n2

            If b.Stages(c).IsActive = True Then
                q.Color = l : q.Width = 2.0F : q.DashStyle = DashStyle.Solid
            Else
                q.Color = Color.DimGray : q.Width = 0.0F : q.DashStyle = DashStyle.Dash
            End If
            If i = True Then _
                            q.Color = Color.FromArgb(j, q.Color.R, q.Color.G, q.Color.B)

            For Z = 0 To 1
                'converting inch coordinates to pixels
                m = d + (x1(Z) - x) * v * t
                n = e + (y1(Z) - y) * w * u
                'converting to pixels to find where arrow will lay 
                Dim m1, n1 As Integer
                m1 = m - qx1(Z) * o
                n1 = n - qy1(Z) * o

                Cos = Math.Atan(qx1(Z) / qy1(Z))
                AbsMag = Math.Round((qx1(Z) ^ 2 + qy1(Z) ^ 2) ^ 0.5, 2)

                'making the leader arrow
                Dim txt = AbsMag
                Dim leaderAngle = (Math.PI / 2) - Cos
                If qx1(Z) = 0 And qy1(Z) < 0 Then
                    leaderAngle *= 2.1
                End If
                GraphDrawing2.DrawLeader(a, m, n, AbsMag * o, leaderAngle, p, 0, txt, q, k)

                'then the load line is drawn
                a.DrawLine(q, m1, n1, m2, n2)
                a.DrawLine(q, m, n, m0, n0)

                m2 = m1
                n2 = n1
                m0 = m
                n0 = n
            Next

            'Making small vertical lines for pattern effect
            If qx1(0) = 0 And qx1(1) = 0 Then
                If y1(0) = y1(1) And qy1(0) = qy1(1) Then
                    Z = 0

                    m = d + (x1(Z) - x) * v * t
                    n = e + (y1(Z) - y) * w * u

                    Cos = Math.Atan(qx1(Z) / qy1(Z))
                    m0 = d + (x1(1) - x) * v * t
                    n0 = n
                    AbsMag = Math.Round((qx1(0) ^ 2 + qy1(0) ^ 2) ^ 0.5, 2)
                    For a0 As Integer = m + 54 To m0 - 54 Step 54
                        GraphDrawing2.DrawLeader(a, a0, n, AbsMag * o, ((Math.PI / 2) - Cos), p, 0, "", q, k)
                    Next
                End If
            End If
        End If
    End Sub

#End Region

    Public Sub DrawWallSurcharge(ByRef a As Graphics, ByRef b As SurchargeCalculations.Surcharge, c As Integer, d As Integer, e As Integer, ByRef f As GraphDrawing2.GraphSettings, g As ProjectInfoHelper.ProjectInfo2, h As Double, ByRef i As Boolean, ByRef j As Integer, ByRef k As Font)

        Dim idx, m, n As Integer
        Dim o As Double = h 'to change the size of surcharge arrows
        Dim p As Integer = 19 'to change the size of surcharge arrowhead

        Dim q As New Drawing.Pen(Color.DimGray)
        Dim s As New SolidBrush(Color.Red)

        Dim t As Double = f.XScale 'factor to be multiplied with given universal length to find drawing units
        Dim u As Double = f.YScale 'factor to be multiplied with given universal length to find drawing units
        Dim v, w As Integer, x, y As Double

        Dim Z As Integer = 0 'index of points

        If f.ReverseXAxis = False Then
            v = 1
            x = f.Xmin
        Else
            v = -1
            x = f.Xmax
        End If
        If f.DrawCurve = False Then
            w = 1
            y = f.Ymin
        Else
            w = -1
            y = f.Ymax
        End If

        q.Width = 0.0F
        m = d + (b.X1 - x) * v * t
        n = e + (b.Stages(0).Z1 - y) * w * u

        'User can customize the Surcharge color here
        q.Color = Color.Red
        If b.Stages(c).IsActive = False Then
            q.Color = Color.DimGray
            s.Color = Color.DimGray
        End If
        If i = True Then
            q.Color = Color.FromArgb(j, q.Color.R, q.Color.G, q.Color.B)
            s.Color = Color.FromArgb(j, s.Color.R, s.Color.G, s.Color.B)
        End If

        Dim Cos As Double, AbsMag As Double
        If b.IsOnWall = True Then
            Dim x1 As Double(), y1 As Double() 'stores x and y coordinates of face points in inch value
            Dim qx1 As Double(), qy1 As Double() 'stores x and y magnitude of load
            ReDim x1(0), y1(0), qx1(0), qy1(0)

            x1(0) = b.X1 : y1(0) = b.Stages(c).Z1
            qx1(0) = b.Stages(c).qX1 : qy1(0) = b.Stages(c).qZ1
            Z = 1
            ReDim Preserve x1(Z), y1(Z), qx1(Z), qy1(Z)
            x1(Z) = b.X2
            y1(Z) = b.Stages(c).Z2
            qy1(Z) = b.Stages(c).qZ2
            qx1(Z) = b.Stages(c).qX2

            Dim m0, n0, m2, n2 As Integer
            m2 = d + (x1(0) - x) * v * t
            n2 = e + (y1(0) - y) * w * u
            m0 = m2
            n0 = n2

            If b.Stages(c).IsActive = True Then
                q.Color = Color.Red : q.Width = 2.0F : q.DashStyle = DashStyle.Solid
            Else
                q.Color = Color.DimGray : q.Width = 0.0F : q.DashStyle = DashStyle.Dash
            End If
            If i = True Then _
                            q.Color = Color.FromArgb(j, q.Color.R, q.Color.G, q.Color.B)

            For idx = 0 To Z
                'converting inch coordinates to pixels
                m = d + (x1(idx) - x) * v * t
                n = e + (y1(idx) - y) * w * u
                'converting to pixels to find where arrow will lay 
                Dim m1, n1 As Integer
                m1 = m - qx1(idx) * o
                n1 = n - qy1(idx) * o

                Cos = Math.Atan(qx1(idx) / qy1(idx))
                AbsMag = Math.Round((qx1(idx) ^ 2 + qy1(idx) ^ 2) ^ 0.5, 2)

                'making the leader arrow
                Dim txt = AbsMag
                GraphDrawing2.DrawLeader(a, m, n, AbsMag * o, ((Math.PI / 2) - Cos), p, 0, txt, q, k)

                'then the load line is drawn
                a.DrawLine(q, m1, n1, m2, n2)
                a.DrawLine(q, m, n, m0, n0)

                m2 = m1
                n2 = n1
                m0 = m
                n0 = n
            Next
        End If
    End Sub

    'Line Loads
    Public Sub DrawLineLoads(ByRef a As Graphics, b As List(Of LineLoads.LineLoad), c As Integer, d As Integer, e As Integer, ByRef f As GraphDrawing2.GraphSettings, g As ProjectInfoHelper.ProjectInfo2, h As Double, ByRef i As Boolean, ByRef j As Integer, ByRef k As Font)

        For cou = 0 To b.Count - 1
            Try
                DrawLineLoad(a, b(cou), c, d, e, f, g, h, i, j, k)
            Catch ex As Exception
            End Try
        Next
    End Sub

    Public Sub DrawLineLoad(ByRef a As Graphics, b As LineLoads.LineLoad, c As Integer, d As Integer, e As Integer, ByRef f As GraphDrawing2.GraphSettings, g As ProjectInfoHelper.ProjectInfo2, h As Double, ByRef i As Boolean, ByRef j As Integer, ByRef k As Font)

        Dim m, n As Integer
        Dim o As Double = h 'to change the size of surcharge arrows
        Dim p As Integer = 19 'to change the size of surcharge arrowhead

        Dim q As New Drawing.Pen(Color.DimGray)
        Dim r As New SolidBrush(Color.Red)

        Dim s As Double = f.XScale 'factor to be multiplied with given universal length to find drawing units
        Dim t As Double = f.YScale 'factor to be multiplied with given universal length to find drawing units
        Dim u, v As Integer, w, x As Double

        If f.ReverseXAxis = False Then
            u = 1
            w = f.Xmin
        Else
            u = -1
            w = f.Xmax
        End If
        If f.DrawCurve = False Then
            v = 1
            x = f.Ymin
        Else
            v = -1
            x = f.Ymax
        End If

        q.Width = 0.0F
        m = d + (b.XPosition - w) * u * s
        n = e + (b.ZPositions(c) - x) * v * t

        q.Color = Color.Red

        Dim mag1, ang As Double
        Dim leaderStyle1 As GraphDrawing2.SeriesStyle

        Try
            ang = GeometryHelpers.FindAnglefromX(b.PxLoads(c), b.PzLoads(c), 0, 0)
        Catch ex As Exception
        End Try
        If b.PzLoads(c) = 0 Then
            Dim ut = b.PxLoads(c)
            ut = 0.0F
        End If
        leaderStyle1.MarkerSize = 2

        If b.IsActive(c) = True Then
            q.Width = 2.0F
            q.Color = Color.Red
            q.DashStyle = DashStyle.Solid
            leaderStyle1.LineColor = Color.Red
            leaderStyle1.BackColor = Color.White
            leaderStyle1.UseBackColor = True
            leaderStyle1.MarkerSize = 15
            leaderStyle1.LineWidth = 15
        Else
            q.Width = 0.0F
            q.Color = Color.DimGray
            q.DashStyle = DashStyle.Dash
            leaderStyle1.LineColor = Color.DimGray
            leaderStyle1.BackColor = Color.White
            leaderStyle1.UseBackColor = False
            leaderStyle1.MarkerSize = 15
            leaderStyle1.LineWidth = 15
        End If
        If i = True Then
            q.Color = Color.FromArgb(j, q.Color.R, q.Color.G, q.Color.B)
            r.Color = Color.FromArgb(j, r.Color.R, r.Color.G, r.Color.B)
        End If

        mag1 = Math.Round((b.PxLoads(c) ^ 2 + b.PzLoads(c) ^ 2) ^ 0.5, 2)
        Dim txt = mag1

        'making the leader arrow
        GraphDrawing2.DrawLeader(a, m, n, mag1 * o, ang, p, 0, txt, q, k)

        GraphDrawing2.DrawMark(a, m, n, leaderStyle1)
    End Sub
End Module
