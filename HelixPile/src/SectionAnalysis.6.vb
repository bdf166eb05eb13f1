Imports System.Math

Partial Friend Module SectionAnalysis

    Partial Public Class SectionState

        ''' <summary>
        ''' Draws the dimension lines for the first contour of Slice. The Type property picks which
        ''' pairs of nodes are measured. Each label is the absolute coordinate difference,
        ''' multiplied by l and rounded. The decoded prefix, the number, a decoded separator and the
        ''' unit u are joined to form it. Every label goes to GraphDrawing2.DrawDimension with the
        ''' same screen mapping (left, top, cut factor, projectInfo), so the lines line up with the
        ''' other drawings. Types 5 and 6 draw nothing.
        ''' </summary>
        Public Sub DrawDimensions(ByRef g As Graphics, ByRef backgroundImageLeft As Integer, ByRef backgroundImageTop As Integer, _
                                   ByRef backgroundImageCutFactor As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)

            ' R sets the font size and is also passed to every DrawDimension call. The offsets are
            ' built from it, as multiples of R or as a constant minus R. Changing R therefore
            ' moves the dimension lines as well as resizing the text.
            Dim R As Integer = BinaryResources.GetInt(19)
            Dim fnt As New Font(TextDecoder.Decode("", 62255), R)


            Dim ls As String
            ' Each measured length is multiplied by l before rounding. For example, nodes at X =
            ' 2.3 and X = 1.9 give Abs(0.4), then 0.4 * l is rounded to the digit count read from
            ' resource index 2.
            Dim l As Double = BinaryResources.GetDouble(9)
            ' u is taken once from the country settings and appended to every label in this call.
            Dim u As String = CountryLookup.GeneralInfo().DimensionUnit
            ' nd1 and nd2 serve as synthetic endpoints. They exist before the Select so cases 1 to
            ' 3 can set X and Y on nd2 without needing armax or armin.
            Dim nd1 As New sNodeCl
            Dim nd2 As New sNodeCl
            ' Cases 0 to 3 all start with the same two measurements on the first contour. These
            ' are the X distance between the nodes at resource indices 0 and 3, and the Y distance
            ' between the nodes at indices 3 and 2. The cases differ in label prefixes, offsets,
            ' endpoint order and the extra dimensions they add.
            Select Case Type
                Case 0
                    ' Abs makes the label independent of which node lies further right, so the
                    ' endpoint order passed to DrawDimension affects only the drawing.
                    ls = TextDecoder.Decode("", 58526) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).X - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).X) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    ' The offset argument is a resource multiple of R, which places this
                    ' horizontal dimension apart from the vertical one drawn next.
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), R, BinaryResources.GetInt(176) * R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ' Height label: the Y difference between the same corner node and the next
                    ' node along.
                    ls = TextDecoder.Decode("", 63204) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).Y - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)).Y) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    ' This offset is a resource constant minus R, unlike the width's multiple of
                    ' R. A larger R therefore pulls this dimension in while pushing the width
                    ' dimension out.
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)), R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                Case 4, 7, 8
                    ' For these types the endpoints are the nodes returned by Slice.armax and
                    ' Slice.armin over the contour nodes, replacing the fresh nodes.
                    nd1 = Slice.armax(Slice.Contours(BinaryResources.GetInt(0)).Nodes)
                    nd2 = Slice.armin(Slice.Contours(BinaryResources.GetInt(0)).Nodes)

                    ' dx keeps its sign; Abs is applied after multiplying by l, so the label is
                    ' positive either way.
                    Dim dx As Double = nd1.X - nd2.X
                    ls = TextDecoder.Decode("", 57788) & CStr(Math.Round(Abs(dx * l), BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u

                    ' Giving nd2 the Y of nd1 puts both endpoints at one height, so the dimension
                    ' is drawn horizontally even when the two extreme nodes sit at different
                    ' heights.
                    nd2.Y = nd1.Y
                    Call GraphDrawing2.DrawDimension(g, nd2, nd1, R, BinaryResources.GetInt(176) * R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                Case 1
                    ls = TextDecoder.Decode("", 58074) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).X - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).X) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), R, BinaryResources.GetInt(176) * R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ls = TextDecoder.Decode("", 63513) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).Y - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)).Y) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)), R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ' Case 1 adds a third measurement, the X distance between the nodes at
                    ' resource indices 16 and 17, offset by its own multiple of R.
                    ls = TextDecoder.Decode("", 61473) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(16)).X - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).X) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(16)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)), R, BinaryResources.GetInt(175) * R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ' nd2 is built at node 0's X and node 17's Y. The last dimension then runs
                    ' straight along node 0's X down to node 17's level. The label uses the same Y
                    ' difference.
                    nd2.Y = Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).Y : nd2.X = Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).X
                    ls = TextDecoder.Decode("", 63204) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).Y - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).Y) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, nd2, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)), R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                Case 2
                    ls = TextDecoder.Decode("", 58074) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).X - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).X) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    ' Case 2 uses a different multiple of R for the width. It also passes the
                    ' height, flange and final dimensions with their endpoints in the reverse
                    ' order from case 1.
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), R, BinaryResources.GetInt(3) * R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ls = TextDecoder.Decode("", 63513) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).Y - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)).Y) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ls = TextDecoder.Decode("", 61473) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(16)).X - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).X) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(16)), R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    nd2.Y = Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).Y : nd2.X = Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).X
                    ls = TextDecoder.Decode("", 63204) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).Y - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).Y) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)), nd2, R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                Case 3

                    ls = TextDecoder.Decode("", 58074) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).X - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).X) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), R, BinaryResources.GetInt(176) * R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ls = TextDecoder.Decode("", 63513) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)).Y - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)).Y) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(3)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(2)), R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                    ls = TextDecoder.Decode("", 61473) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(16)).X - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).X) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    ' In case 3 the flange dimension's offset is R itself rather than a derived
                    ' value.
                    Call GraphDrawing2.DrawDimension(g, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)), Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(16)), R, R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)


                    nd2.Y = Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).Y : nd2.X = Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).X
                    ls = TextDecoder.Decode("", 63204) & CStr(Math.Round(Abs(Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)).Y - Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(17)).Y) * l, BinaryResources.GetInt(2))) & TextDecoder.Decode("", 63437) & u
                    Call GraphDrawing2.DrawDimension(g, nd2, Slice.Contours(BinaryResources.GetInt(0)).Nodes(BinaryResources.GetInt(0)), R, BinaryResources.GetInt(1) - R, ls, Color.Black, fnt, backgroundImageLeft, backgroundImageTop, backgroundImageCutFactor, projectInfo)

                Case 5

                Case 6

            End Select
        End Sub


        ''' <summary>
        ''' Sets the back colours of the slices from their stresses.
        ''' </summary>
        Public Sub SetBackColorsToSlices()
            ' cls holds the colour stops passed to interpolatedColor; its length comes from a
            ' resource. The four entries assigned below are the named stops.
            Dim cls(BinaryResources.GetInt(15) - 1) As Color

            Dim MaxBending As Double
            ' First pass: MaxBending starts at 0 (the VB default for Double), so it ends as the
            ' largest absolute stress over all sliced contours.
            For i = BinaryResources.GetInt(0) To Slice.SlicedContours.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                MaxBending = Math.Max(Math.Abs(Slice.SlicedContours(i).Style.Stress), MaxBending)
            Next
            ' When the maximum equals this resource value, the method returns before the second
            ' loop. Every FillColor stays as it was.
            If MaxBending = BinaryResources.GetDouble(8) Then Exit Sub


            cls(BinaryResources.GetInt(1)) = Color.LightGray
            cls(BinaryResources.GetInt(0)) = Color.Blue
            cls(BinaryResources.GetInt(3)) = Color.Green
            cls(BinaryResources.GetInt(2)) = Color.Red

            Dim dt As Double
            For i = BinaryResources.GetInt(0) To Slice.SlicedContours.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' dt is the stress's share of the largest absolute stress, so it lies between 0
                ' and 1. For example, with stresses -12, -3 and 6, MaxBending is 12; -3 gives 0.25
                ' and -12 gives 1.
                dt = Math.Abs(Slice.SlicedContours(i).Style.Stress / MaxBending)
                Slice.SlicedContours(i).FillColor = UnitConversions.interpolatedColor(dt, cls)

                ' Slices whose stress is at or above the resource threshold lose the gradient
                ' colour and are filled LightGray. Only the remaining slices show the interpolated
                ' scale.
                If Slice.SlicedContours(i).Style.Stress >= BinaryResources.GetDouble(8) Then
                    Slice.SlicedContours(i).FillColor = cls(BinaryResources.GetInt(1))
                End If

            Next i
        End Sub

        ''' <summary>
        ''' Sets the back colours of the rebars from their stresses.
        ''' </summary>
        Public Sub SetBackColorsToRebars()
            ' Rebar tints are scaled over the range of Shift values rather than over absolute
            ' stress as for slices.
            Dim cls(BinaryResources.GetInt(2) - 1) As Color
            Dim MaxBending As Double
            Dim MinBending As Double
            Dim dt As Double

            ' With no rebar array, every tint is left as it was.
            If Rebars Is Nothing Then Exit Sub
            ' MaxBending and MinBending both start at 0, so the range always includes 0. For
            ' example, shifts 2 and 5 give a minimum of 0 and a maximum of 5.
            For i = BinaryResources.GetInt(1) To Rebars.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                MaxBending = Math.Max(Rebars(i).Shift, MaxBending)
                MinBending = Math.Min(Rebars(i).Shift, MinBending)
            Next

            cls(BinaryResources.GetInt(1)) = Color.Yellow
            cls(BinaryResources.GetInt(0)) = Color.Black
            cls(BinaryResources.GetInt(3)) = Color.Violet

            ' TType is the spread of Shift values. In the example above it is 5, so a shift of 2
            ' maps to dt = 0.4.
            Dim TType As Double = MaxBending - MinBending
            For i = BinaryResources.GetInt(1) To Rebars.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                ' When the spread equals the resource threshold, there is no range to divide by.
                ' Every rebar gets the single stop at resource index 0.
                If TType <> BinaryResources.GetDouble(8) Then
                    dt = Math.Abs((Rebars(i).Shift - MinBending) / TType)
                    Rebars(i).Tint = UnitConversions.interpolatedColor(dt, cls)
                Else
                    Rebars(i).Tint = cls(BinaryResources.GetInt(0))
                End If


            Next i
        End Sub


        ''' <summary>
        ''' Draws Shear Links Shapes from Shear Reinforcement
        ''' </summary>
        Public Sub DrawShearRebar(ByRef g As Graphics, ByRef ShearReinf As SliceGroup, ByRef Border As Boolean, ByRef backgroundImageLeft As Integer, ByRef backgroundImageTop As Integer, _
                                  ByRef backgroundImageCutFactor As Double, ByRef Scaling As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)

            ' The Boundary path is rebuilt on every call from the POS points, using the same
            ' model-to-screen mapping as the other drawings. screenX = left + (X -
            ' projectInfo.Left) * cut, and screenY = top + (projectInfo.Top - Y) * cut, so model Y
            ' grows upwards. For example, Left 0, Top 10, cut 2, left 5, top 5 and point (3, 4)
            ' give (11, 17).
            Dim x As Integer
            Dim oldX As Integer
            Dim y As Integer
            Dim oldY As Integer

            ' The path is created on first use. Reset then clears the figure from any earlier
            ' call, so segments do not build up across redraws.
            If ShearReinf.Boundary Is Nothing Then ShearReinf.Boundary = New Drawing2D.GraphicsPath

            ShearReinf.Boundary.Reset()

            ' The previous point is seeded with POS(0) so the first AddLine starts at the first
            ' stored point.
            oldX = CInt(backgroundImageLeft + (ShearReinf.POS(0).X - projectInfo.Left) * backgroundImageCutFactor)
            oldY = CInt(backgroundImageTop + (projectInfo.Top - ShearReinf.POS(0).Y) * backgroundImageCutFactor)

            For j = BinaryResources.GetInt(0) To ShearReinf.POS.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                x = CInt(backgroundImageLeft + (ShearReinf.POS(j).X - projectInfo.Left) * backgroundImageCutFactor)
                y = CInt(backgroundImageTop + (projectInfo.Top - ShearReinf.POS(j).Y) * backgroundImageCutFactor)

                ' Each step adds a segment from the previous screen point to the current one, then
                ' advances the previous point.
                ShearReinf.Boundary.AddLine(oldX, oldY, x, y)
                oldX = x : oldY = y
            Next j
            ' CloseFigure joins the last point back to the first, so the link outline is a closed
            ' loop.
            ShearReinf.Boundary.CloseFigure()

            Dim Pen As Pen = New Pen(Color.DarkGray)
            ' The pen width is the bar diameter times Scaling, but never less than the resource
            ' minimum, so thin links stay visible at small zoom.
            Pen.Width = CSng(Max(BinaryResources.GetDouble(9), ShearReinf.Material.Diameter * Scaling))
            g.DrawPath(Pen, ShearReinf.Boundary)

        End Sub

        ''' <summary>
        ''' Draws Shear Links Shapes from Shear Reinforcement given Angle At Ref Point 
        ''' </summary>
        Public Sub DrawShearRebarAtRefPoint(ByRef g As Graphics, ByRef ShearReinf As SliceGroup, ByRef Border As Boolean, ByRef backgroundImageLeft As Integer, ByRef backgroundImageTop As Integer, _
                                  ByRef backgroundImageCutFactor As Double, ByRef Scaling As Double, ByRef Angle As Double)

            ' Unlike DrawShearRebar, this version ignores projectInfo. Points are taken relative
            ' to a reference point at backgroundImageLeft/Top, scaled by Scaling, with Y negated
            ' for screen orientation.
            If ShearReinf.Boundary Is Nothing Then ShearReinf.Boundary = New Drawing2D.GraphicsPath

            ShearReinf.Boundary.Reset()
            Dim oldX As Integer
            Dim x As Integer
            Dim oldY As Integer
            Dim y As Integer
            ' When Angle equals the resource value, the points are drawn unrotated. Otherwise each
            ' point goes through GeometryHelpers.Rotate_Coordinates first.
            If Angle = BinaryResources.GetDouble(8) Then
                oldX = CInt(backgroundImageLeft + ShearReinf.POS(0).X * Scaling)
                oldY = CInt(backgroundImageTop + (-ShearReinf.POS(0).Y) * Scaling)

                For j = BinaryResources.GetInt(0) To ShearReinf.POS.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    x = CInt(backgroundImageLeft + ShearReinf.POS(j).X * Scaling)
                    y = CInt(backgroundImageTop + (-ShearReinf.POS(j).Y) * Scaling)
                    ShearReinf.Boundary.AddLine(oldX, oldY, x, y)
                    oldX = x : oldY = y
                Next j
            Else
                ' The first point is rotated separately to seed the previous screen point. The
                ' code relies on the call having updated wx and wy.
                Dim wx As Double = ShearReinf.POS(0).X
                Dim wy As Double = ShearReinf.POS(0).Y
                Dim wx0 As Double = BinaryResources.GetDouble(8)
                Dim wy0 As Double = BinaryResources.GetDouble(8)
                GeometryHelpers.Rotate_Coordinates(wx, wy, wx0, wy0, Angle)

                oldX = CInt(backgroundImageLeft + wx * Scaling)
                oldY = CInt(backgroundImageTop + (-wy) * Scaling)

                For j = BinaryResources.GetInt(0) To ShearReinf.POS.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    wx = ShearReinf.POS(j).X
                    wy = ShearReinf.POS(j).Y
                    ' The rotation-centre variables are reset before each call, so any change the
                    ' call makes to them does not carry over to the next point.
                    wy0 = BinaryResources.GetDouble(8)
                    wx0 = BinaryResources.GetDouble(8)

                    GeometryHelpers.Rotate_Coordinates(wx, wy, wy0, wx0, Angle)

                    x = CInt(backgroundImageLeft + wx * Scaling)
                    y = CInt(backgroundImageTop + (-wy) * Scaling)
                    ShearReinf.Boundary.AddLine(oldX, oldY, x, y)
                    oldX = x : oldY = y
                Next j
            End If

            ShearReinf.Boundary.CloseFigure()

            Dim Pen = New Pen(Color.DarkGray)
            ' The same minimum pen width applies as in DrawShearRebar.
            Pen.Width = CSng(Max(BinaryResources.GetDouble(9), ShearReinf.Material.Diameter * Scaling))
            g.DrawPath(Pen, ShearReinf.Boundary)

        End Sub

        ''' <summary>
        ''' Draws two leaders from the screen position of the first contour's centroid: a red one,
        ''' then a dark blue one with another dash style. Both take Me.Area as their direction
        ''' value, the second with a resource offset subtracted. When that value is not the resource
        ''' threshold, it also draws an angle arc with a numeric label and a short horizontal
        ''' baseline.
        ''' </summary>
        Public Sub DrawMomentAxis(ByRef g As Graphics, ByRef backgroundImageCutFactor As Double, _
                                  ByRef backgroundImageLeft As Integer, ByRef backgroundImageTop As Integer, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)

            ' nx is read from Me.Area and treated as an angle by the leader, arc and label below.
            Dim nx As Double = Me.Area

            Dim pox As Single = CSng(backgroundImageLeft + (Me.Slice.Contours(BinaryResources.GetInt(0)).Centroid.X - projectInfo.Left) * backgroundImageCutFactor)
            Dim poy As Single = CSng(backgroundImageTop + (projectInfo.Top - Me.Slice.Contours(BinaryResources.GetInt(0)).Centroid.Y) * backgroundImageCutFactor)

            Dim pst As New Pen(Color.Red, BinaryResources.GetFloat(2))
            ' The dash style is cast from a resource integer. The second leader reuses the same
            ' pen after switching its colour and dash style.
            pst.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)

            Call GraphDrawing2.DrawLeaderFrom(g, pox,
                                                poy,
                                                BinaryResources.GetDouble(88), _
                                                nx, _
                                                BinaryResources.GetDouble(11), _
                                                BinaryResources.GetDouble(8), _
                                                TextDecoder.Decode("", 59161), _
                                                pst, UnitConversions.LabelFont, BinaryResources.GetDouble(88))

            pst.Color = Color.DarkBlue
            pst.DashStyle = CType(BinaryResources.GetInt(1), Drawing2D.DashStyle)
            Call GraphDrawing2.DrawLeaderFrom(g, pox,
                                                poy, _
                                                BinaryResources.GetDouble(359), _
                                                nx - BinaryResources.GetDouble(12), _
                                                BinaryResources.GetDouble(97), _
                                                BinaryResources.GetDouble(8), _
                                                TextDecoder.Decode("", 57669), _
                                                pst, UnitConversions.LabelFont, BinaryResources.GetDouble(8))

            ' The angle annotation is drawn only when nx differs from the resource threshold.
            If nx <> BinaryResources.GetDouble(8) Then
                ' Values above the resource limit are reduced by that limit before drawing. For
                ' example, a value 0.2 above it becomes 0.2, so the arc and label use the reduced
                ' angle.
                If nx > BinaryResources.GetDouble(10) Then nx -= BinaryResources.GetDouble(10)

                ' The label is nx scaled by the ratio of two resource constants and rounded, the
                ' same scaling DrawNA_Axis uses for its pie angles.
                GraphDrawing2.DrawLeaderAngle(g, CDbl(pox), CDbl(poy), _
                                        BinaryResources.GetDouble(397), _
                                        BinaryResources.GetDouble(397) - nx, _
                                        BinaryResources.GetInt(0), _
                                        BinaryResources.GetDouble(15), BinaryResources.GetDouble(359), _
                                        CStr(Math.Round(nx * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(0))) & TextDecoder.Decode("", 61220), Color.DarkBlue, UnitConversions.LabelFont)
                ' A short horizontal line from the centroid serves as the baseline the angle arc
                ' is measured from.
                g.DrawLine(Pens.DarkBlue, pox, poy, pox + BinaryResources.GetFloat(15), poy)
            End If

        End Sub

#Region "Drawing Normals"
        ''' <summary>
        ''' Draws Neutral Axis given angle
        ''' </summary>
        ''' <param name="g">The graphics object upon which to draw the neutral axis</param>
        ''' <param name="backgroundImageLeft">the current left of the background image</param>
        ''' <param name="backgroundImageTop">the current top of the background image</param>
        ''' <param name="backgroundImageCutFactor">the current cutfactor for the background image</param>
        Public Sub DrawNA_Axis(ByRef g As Graphics, ByRef backgroundImageLeft As Integer, ByRef backgroundImageTop As Integer, ByRef backgroundImageCutFactor As Double, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef Neutro As sNodeCl, _
                               ByRef plastNA As Integer, ByRef Clr As Color, ByRef Clr1 As Color)


            ' A plastNA of 0 is replaced by a resource value. Because the parameter is ByRef, the
            ' caller's variable changes too.
            If plastNA = 0 Then plastNA = BinaryResources.GetInt(0)
            Dim plastNAS As Integer = plastNA

            Dim NAbr As New SolidBrush(Clr)
            Dim NAbr1 As New SolidBrush(Clr1)

            ' Neutro is mapped to screen coordinates with the same left/top/cut-factor formula as
            ' the other drawing methods.
            Dim Nnx As Single = CSng(backgroundImageLeft + (Neutro.X - projectInfo.Left) * backgroundImageCutFactor)
            Dim Nny As Single = CSng(backgroundImageTop + (projectInfo.Top - Neutro.Y) * backgroundImageCutFactor)
            Dim nx As Double = Me.Area
            ' nx from Me.Area is used in radians by Math.Cos and Math.Sin below. angl is nx scaled
            ' for FillPie, whose angle arguments are in degrees.
            Dim angl As Double = nx * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10)

            ' The Clr1 disc is filled first so the two Clr wedges paint over it. Its bounding
            ' square starts plastNAS to the left of and above the neutral-axis point.
            g.FillEllipse(NAbr1, Nnx - plastNAS, Nny - plastNAS, CSng(BinaryResources.GetInt(3) * plastNAS), CSng(BinaryResources.GetInt(3) * plastNAS))

            ' Both wedges have their start angle offset by angl, so the marker pattern turns with
            ' the axis angle.
            g.FillPie(NAbr, Nnx - plastNAS, Nny - plastNAS, CSng(BinaryResources.GetInt(3) * plastNAS), CSng(BinaryResources.GetInt(3) * plastNAS), CSng(BinaryResources.GetDouble(8) + angl), CSng(BinaryResources.GetDouble(198) + angl))
            g.FillPie(NAbr, Nnx - plastNAS, Nny - plastNAS, CSng(BinaryResources.GetInt(3) * plastNAS), CSng(BinaryResources.GetInt(3) * plastNAS), CSng(BinaryResources.GetDouble(90) + angl), CSng(BinaryResources.GetDouble(198) + angl))
            Dim pDwg As Pen = New Pen(Clr)
            ' The long axis line runs through the point along (cos nx, -sin nx). The sign on Y
            ' follows screen Y growing downwards. Its half-length on each side is a resource
            ' value.
            g.DrawLine(pDwg, _
                                      CSng(Nnx + BinaryResources.GetDouble(91) * Math.Cos(nx)), _
                                      CSng(Nny - BinaryResources.GetDouble(91) * Math.Sin(nx)), _
                                      CSng(Nnx - BinaryResources.GetDouble(91) * Math.Cos(nx)), _
                                      CSng(Nny + BinaryResources.GetDouble(91) * Math.Sin(nx)))

            ' The second line runs along (sin nx, cos nx), perpendicular to the first. Its
            ' half-length is a resource multiple of plastNA, so it scales with the marker.
            g.DrawLine(pDwg, _
                                      CSng(Nnx + BinaryResources.GetInt(2) * plastNA * Math.Sin(nx)), _
                                      CSng(Nny + BinaryResources.GetInt(2) * plastNA * Math.Cos(nx)), _
                                      CSng(Nnx - BinaryResources.GetInt(2) * plastNA * Math.Sin(nx)), _
                                      CSng(Nny - BinaryResources.GetInt(2) * plastNA * Math.Cos(nx)))

        End Sub

#End Region

        ''' <summary>
        ''' Builds one text entry per fixed rebar and per visible shear rebar. Each entry is the
        ''' caption, a separator, the position i plus a resource offset, another separator, the
        ''' material name and a terminator. rb starts as Nothing; VB's &amp;= treats it as an empty
        ''' string on the first append.
        ''' </summary>
        Public Function ReturnRebarDetectionString() As String
            Dim rb As String = Nothing
            If Rebars IsNot Nothing Then
                For i = BinaryResources.GetInt(1) To Rebars.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    If Rebars(i).IsFixed Then
                        rb &= Rebars(i).Caption & TextDecoder.Decode("", 62873) & CStr(i + BinaryResources.GetInt(0)) & TextDecoder.Decode("", 61228) & Rebars(i).NodeMaterial.Name & TextDecoder.Decode("", 63452)
                    End If
                Next
            End If

            ' Shear rebars are read through Count rather than GetUpperBound, and the loop is
            ' skipped entirely when the collection is empty.
            If ShearRebars.Count <> 0 Then
                For i = BinaryResources.GetInt(1) To ShearRebars.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If ShearRebars(i).IsVisible Then
                        rb &= ShearRebars(i).Title & TextDecoder.Decode("", 62873) & CStr(i + BinaryResources.GetInt(0)) & TextDecoder.Decode("", 61228) & ShearRebars(i).Material.Name & TextDecoder.Decode("", 63452)
                    End If
                Next
            End If

            ' VB treats Nothing as equal to "". When no entry was added, including when there are
            ' no rebars at all, the configured fallback text is returned instead.
            If rb = "" Then rb = ReportModule.SelectConfigTextByIndex(BinaryResources.GetInt(342))

            Return rb

        End Function
#Region "Summing up and Plastic Centroid"
        ''' <summary>
        ''' Returns a force-weighted centroid. The first contour contributes its area times Fcd at
        ''' its centroid. Each bar contributes an effective area A = SteelArea * dia2 weighted by
        ''' (Fyd - Fcd) at its position. For example, a concrete area of 1000 at x = 0 with Fcd 20,
        ''' plus one bar with A = 10 at x = 100 and Fyd 400, gives X = 380000 / (20000 + 3800) ≈
        ''' 15.97.
        ''' </summary>
        Public Function ReturnPlasticCentroid(ByRef Fcd As Double, ByRef Fyd As Double) As sNodeCl

            Dim sAc As Double = Slice.Contours(BinaryResources.GetInt(0)).area
            Dim Cmx As Double
            Dim Cmy As Double
            Cmx = Slice.Contours(BinaryResources.GetInt(0)).Centroid.X * sAc * Fcd
            Cmy = Slice.Contours(BinaryResources.GetInt(0)).Centroid.Y * sAc * Fcd

            Dim FC As Double = BinaryResources.GetDouble(8)
            Dim Fx As Double = BinaryResources.GetDouble(8)
            Dim Fy As Double = BinaryResources.GetDouble(8)
            ' dia2 is set only when rebars exist. Without rebars, FC, Fx and Fy keep their initial
            ' resource value.
            Dim dia2 As Double

            If Rebars IsNot Nothing Then
                dia2 = BinaryResources.GetDouble(9)
                For i = BinaryResources.GetInt(1) To Rebars.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                    ' FC collects the total effective bar area, which the denominator multiplies
                    ' by (Fyd - Fcd) just as Fx and Fy do.
                    FC += Rebars(i).NodeMaterial.SteelArea * (dia2)
                    Fx += Rebars(i).NodeMaterial.SteelArea * (dia2) * Rebars(i).X * (Fyd - Fcd)
                    Fy += Rebars(i).NodeMaterial.SteelArea * (dia2) * Rebars(i).Y * (Fyd - Fcd)
                Next
            End If

            ' Both coordinates share one denominator and are rounded to a resource digit count. If
            ' the denominator is zero, Double division gives infinity or NaN rather than throwing.
            Dim plasticPos As New sNodeCl With {.X = Math.Round((Cmx + Fx) / (sAc * Fcd + FC * (Fyd - Fcd)), BinaryResources.GetInt(17)),
                                                .Y = Math.Round((Cmy + Fy) / (sAc * Fcd + FC * (Fyd - Fcd)), BinaryResources.GetInt(17))}
            Return plasticPos

        End Function
#End Region

        ''' <summary>
        ''' Generates EnvelopeData
        ''' </summary>
        Public Sub GenerateEnvelope(ByRef REbarMat As MaterialRoutines.Material(), _
                                    ByRef Concmat As MaterialRoutines.Material(), _
                                    ByRef concreteSection As SectionModule.ConcreteSection, _
                                    ByRef Fm As ConcreteCodeDefaults.ConcreteCode, _
                                    ByRef spr As Double, _
                                    ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, Optional ByVal OverideStrain As Boolean = False, _
                                    Optional ByVal OvrStrnVal As Boolean = False, _
                                    Optional ByVal eru As Double = 0)

            'initialize to REbar:
            Dim rebareru As Double = REbarMat(RebarMatIndex).UltimateStrain
            ' The rebar strain passed on comes from Fm.MaxStrain divided by a resource constant. A
            ' resource fallback is used when that result equals the threshold.
            rebareru = Fm.MaxStrain / BinaryResources.GetDouble(86)
            If rebareru = BinaryResources.GetDouble(8) Then rebareru = BinaryResources.GetDouble(1840)
            ' gamm and Ga0shk are both derived from resource integers. Ga0shk keeps only the low
            ' byte before testing it against zero.
            Dim gamm As Boolean = BinaryResources.GetInt(1) <> 0
            Dim ConcEru As Double = Concmat(ConcMatIndex).UltimateStrain
            If ConcEru = BinaryResources.GetDouble(8) Then ConcEru = BinaryResources.GetDouble(1841)
            ' The code checks override the material's concrete strain in order. If both IsACI and
            ' IsEC2 are true, the EC2 value wins because it is assigned last.
            If Fm.IsACI Then ConcEru = BinaryResources.GetDouble(1841)
            If Fm.IsEC2 Then ConcEru = BinaryResources.GetDouble(1688)

            ' sprx starts from Me.Area and is replaced by eru only when OvrStrnVal is set.
            Dim sprx As Double = Me.Area

            If OvrStrnVal Then sprx = eru
            Dim Ga0shk As Boolean = (BinaryResources.GetInt(1) And &HFF) <> 0
            Dim SteelMat As MaterialRoutines.Material
            ' Steel-beam sections go to IterateStrainsWithSteelSections. That call passes Me.Area
            ' directly, so OvrStrnVal does not affect this branch. Other sections go to the GFRP
            ' routine when UseGFRP is set, or else to the progressive or plain iteration depending
            ' on Ga0shk. The concrete strain is always passed negated.
            If concreteSection.HasSteelBeams Then

                MaterialRoutines.Copy_Material(Concmat(ConcMatIndex), SteelMat)
                ' With OverideStrain, both strength fields of SteelMat are set to the same
                ' resource value before the iteration.
                If OverideStrain Then SteelMat.CompressiveStrength = BinaryResources.GetDouble(240)
                If OverideStrain Then SteelMat.fckcube = BinaryResources.GetDouble(240)
                IterateStrainsWithSteelSections(Me.Area, -ConcEru, rebareru, SteelMat, REbarMat(RebarMatIndex), Fm, gamm, concreteSection, SteelMat, projectInfo)
            Else
                If Not concreteSection.UseGFRP Then
                    If Ga0shk Then
                        IterateStrainsProgressive(sprx, -ConcEru, rebareru, Concmat(ConcMatIndex), REbarMat(RebarMatIndex), Fm, gamm, concreteSection, Concmat, REbarMat, projectInfo)
                    Else
                        IterateStrains(sprx, -ConcEru, rebareru, Concmat(ConcMatIndex), REbarMat(RebarMatIndex), Fm, gamm, concreteSection, Concmat, REbarMat, projectInfo)
                    End If
                Else
                    IterateStrainsGFRP(sprx, -ConcEru, Concmat(ConcMatIndex), CountryLookup.Project3D.GFRP_Materials(concreteSection.GFRPmatIndex), Fm, gamm, concreteSection, spr)
                End If
            End If

            ' After iterating, a first or last capacity equal to the threshold is filled from the
            ' opposite end. For example, a first entry equal to the threshold and a last entry of
            ' 50 both end as 50. If both ends equal the threshold, both stay unchanged.
            If Capacities IsNot Nothing Then
                Dim u As Integer = Me.Capacities.GetUpperBound(BinaryResources.GetInt(1))
                If Capacities(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8) Then Capacities(BinaryResources.GetInt(1)) = Capacities(u)
                If Capacities(u) = BinaryResources.GetDouble(8) Then Capacities(u) = Capacities(BinaryResources.GetInt(1))
            End If

        End Sub

        ''' <summary>
        ''' Generates Envelope Data for the given concrete and rebar materials
        ''' </summary>
        Public Sub GenerateEnvelope(ByRef Concmat As MaterialRoutines.Material, _
                                    ByRef REbarMat As MaterialRoutines.Material, _
                                    ByRef spr As Double, _
                                   ByRef Fm As ConcreteCodeDefaults.ConcreteCode, _
                                   ByRef gamm As Boolean, _
                                   ByRef concreteSection As SectionModule.ConcreteSection, _
                                   ByRef Refrebar As MaterialRoutines.Material(), ByRef Refmat As MaterialRoutines.Material(), _
                                   ByRef projectInfo As ProjectInfoHelper.ProjectInfo2)

            ' This overload skips all strain fallbacks and code overrides. It feeds the materials'
            ' own ultimate strains straight to IterateStrains, with the concrete strain negated.
            ' It passes Refmat before Refrebar, matching the concrete-then-rebar order used by the
            ' other overload.
            Call IterateStrains(spr, -Concmat.UltimateStrain, REbarMat.UltimateStrain, _
                                   Concmat, REbarMat, Fm, gamm, concreteSection, Refmat, Refrebar, projectInfo)

        End Sub

    End Class

End Module
