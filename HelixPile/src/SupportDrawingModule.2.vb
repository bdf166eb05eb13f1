' Draws one support of a design section onto a GDI+ Graphics surface: the strut body, bracing
' marks, and text labels for prestress and capacity results. Every method maps model coordinates
' to pixels in the same way. It starts from a face or insertion point, subtracts the axis minimum
' (or the axis maximum when that axis is flipped), applies a sign, and multiplies by the graph
' scale from GraphSettings. DrawSupportStressCheck only adds labels. The two DrawStrut overloads
' draw the strut itself, one for a StrutSection and one for a TimberSection, and otherwise run the
' same steps in the same order. Numeric constants come from BinaryResources and label text from
' TextDecoder, while the UnitConversions flags choose which result values are printed.
Imports System.Math

Partial Friend Module SupportDrawingModule

    Partial Public Class BoringSectionRenderer

        ''' <summary>
        ''' Writes text only and draws no lines. It prints a prestress label near the strut when
        ''' support i is prestressed and active, and a two-value result label at the far end of the
        ''' fixed part when i is active, DrawCapacity is set and UnitConversions.ShowMeshLines is
        ''' true. Positions are derived from the support's base offset, elevation, angle, free
        ''' length and fixed length. The parameters DrawStressCheck, TransparencyStressCheck,
        ''' namecapacitylen and DrawLoadComb are accepted but not read here.
        ''' </summary>
        Public Shared Sub DrawSupportStressCheck(ByRef g As Graphics, ByRef s As SoilReinforcement.Support, ByVal i As Integer, ByVal xface As Integer, ByVal zface As Integer, ByRef j As GraphDrawing2.GraphSettings, ByVal y As ProjectInfoHelper.ProjectInfo2, ByRef DrawStressCheck As Boolean, ByRef TransparencyStressCheck As Integer, ByRef DrawCapacity As Boolean, ByRef namecapacitylen As Integer, ByRef myfont As Font, ByRef DrawLoadComb As Boolean, ByRef otmpShape As SummaryTableBuilder.DesignSection)
            Dim NullPen As New Pen(Color.DimGray)

            Dim tmplRight As Single
            Dim tmpUpper As Single

            Dim mybrush = New SolidBrush(Color.Black)

            ' These scales multiply every model distance into pixels, so a wrong scale shifts and
            ' stretches all labels together.
            Dim myScalingX As Double = j.XScale
            Dim myScalingY As Double = j.YScale

            Dim tmpXminimum As Double
            Dim tmpYminimum As Double
            Dim tmpmultX As Integer
            Dim tmpmultY As Integer
            ' Without reversal, x grows from Xmin. With reversal, x is measured from Xmax and the
            ' sign is negated. For example, xface 100, BaseOffset 2, Xmax 10 and XScale 50 give
            ' 100 + (2 - 10) * (-1) * 50 = 500.
            If j.ReverseXAxis = False Then
                tmpmultX = BinaryResources.GetInt(0)
                tmpXminimum = j.Xmin
            Else
                tmpmultX = -1
                tmpXminimum = j.Xmax
            End If

            ' The DrawCurve flag, not a Y-reverse setting, decides whether the vertical axis is
            ' measured from Ymax with a negated sign, mirroring the X branch above.
            If j.DrawCurve = False Then
                tmpmultY = BinaryResources.GetInt(0)
                tmpYminimum = j.Ymin
            Else
                tmpmultY = -1
                tmpYminimum = j.Ymax
            End If

            ' Pixel position of the support's base point, where the strut meets the face.
            Dim XfacePoint As Integer = CInt(xface + (s.BaseOffset - tmpXminimum) * tmpmultX * myScalingX)
            Dim ZfacePoint As Integer = CInt(zface + (s.Elevation - tmpYminimum) * tmpmultY * myScalingY)
            '_____Normal Struts _________________________________
            Dim Xstrut As Integer = CInt(xface + (s.BaseOffset - s.Lfree * Cos(s.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tmpXminimum) * tmpmultX * myScalingX)
            Dim Zstrut As Integer = CInt(zface + (s.Elevation - s.Lfree * Sin(s.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tmpYminimum) * tmpmultY * myScalingY)
            '_______ Struts with fixed part______________
            Dim XstrutFixed As Integer = CInt(xface + (s.BaseOffset - (s.Lfree + s.Lfix) * Cos(s.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tmpXminimum) * tmpmultX * myScalingX)
            Dim ZstrutFixed As Integer = CInt(zface + (s.Elevation - (s.Lfree + s.Lfix) * Sin(s.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - tmpYminimum) * tmpmultY * myScalingY)

            ''DRAW Prestress
            Dim StrStress As String
            ' The And operator evaluates both IsPrestressed(i) and IsActive(i) even when the first
            ' is false, so both must accept index i.
            If s.IsPrestressed(i) = True And s.IsActive(i) = True Then
                ' For the shape type matching the resource value, the prestress per spacing is
                ' reduced by the cosine of AnglePlane. Other shapes print the raw prestress
                ' divided by Spacing, rounded to a whole number. A Spacing of zero would produce
                ' an infinite or NaN value in the text.
                If otmpShape.ShapeType <> BinaryResources.GetInt(2) Then
                    StrStress = TextDecoder.Decode("", 61093) & Math.Round((s.Prestress(i) / s.Spacing)) & TextDecoder.Decode("", 57782) & y.Material & TextDecoder.Decode("", 57422) & y.Panel
                Else
                    StrStress = TextDecoder.Decode("", 61093) & Math.Round((Cos(s.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * s.Prestress(i) / s.Spacing)) & TextDecoder.Decode("", 57782) & y.Material & TextDecoder.Decode("", 57422) & y.Panel
                End If
                ' The label is placed from the sum of the two strut-end pixel positions divided by
                ' a resource value. It is then shifted left by a fixed amount per character, so
                ' longer strings start further left.
                tmplRight = CInt(XstrutFixed + Xstrut) / BinaryResources.GetDouble(11) - (StrStress.Length * BinaryResources.GetInt(16))
                ' The vertical position uses the same sum-and-divide rule, raised by a fixed
                ' resource offset.
                tmpUpper = CInt(ZstrutFixed + Zstrut) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(92)
                g.DrawString(StrStress, myfont, mybrush, tmplRight, tmpUpper)
            End If

            ' Math.Round returns a Double that is converted implicitly to String here, so the
            ' printed format follows the current culture. The three assignments are ordered so
            ' that IsSolving overrides IsMetric, which in turn overrides the default
            ' SubgradeReactions value.
            If s.IsActive(i) = True And DrawCapacity = True And UnitConversions.ShowMeshLines Then
                Dim dummast As String = Math.Round(s.SubgradeReactions(i), BinaryResources.GetInt(2))
                If UnitConversions.IsMetric Then dummast = Math.Round(s.StressLimitB, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then dummast = Math.Round(s.ForceFactorC, BinaryResources.GetInt(2))
                dummast = "M:" & dummast
                Dim dumNav As String
                ' The second value follows the same override order as the first: UtilizationStr(i)
                ' by default, LoadFactor when IsMetric, and ForceFactorB when IsSolving.
                dumNav = Math.Round(s.UtilizationStr(i), BinaryResources.GetInt(2))
                If UnitConversions.IsMetric Then dumNav = Math.Round(s.LoadFactor, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then dumNav = Math.Round(s.ForceFactorB, BinaryResources.GetInt(2))
                dumNav = "N:" & dumNav
                ' Joins the M and N parts with a separator built from a fixed UTF-8 byte sequence.
                Dim mycom As String = dummast & " " & System.Text.Encoding.UTF8.GetChars({194, 182, 0}) & " " & dumNav
                ' Dividing the cosine by its absolute value yields +1 or -1, the horizontal
                ' direction of the strut. The next line raises it to at least a resource value, so
                ' the label offset never falls below that floor.
                Dim ang As Double = Cos(s.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / Abs(Cos(s.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)))
                If ang < BinaryResources.GetDouble(8) Then ang = BinaryResources.GetDouble(8)
                ' The label is shifted left from the fixed-end point by its measured width times
                ' the direction factor. MeasureString wraps at a resource layout width, so a long
                ' string may be measured on more than one line.
                tmplRight = XstrutFixed - g.MeasureString(mycom, myfont, BinaryResources.GetInt(41)).ToSize.Width * ang
                ' The label is raised above the fixed-end point by a resource multiple of its
                ' measured height.
                tmpUpper = ZstrutFixed - (BinaryResources.GetDouble(17) * g.MeasureString(mycom, myfont, BinaryResources.GetInt(41)).ToSize.Height)
                g.DrawString(mycom, myfont, mybrush, tmplRight, tmpUpper)
            End If

        End Sub

        ''' <summary>
        ''' Draws strut i of a StrutSection as a horizontal line at the support's elevation. It
        ''' draws a wide outline when active, then a narrower fill, then a thin white centre line.
        ''' If custom unbraced lengths are set, it adds bracing symbols. The prestress and capacity
        ''' labels come last, so they are painted over the strut.
        ''' </summary>
        Public Shared Sub DrawStrut(ByRef ga As Graphics, ByVal s As SoilReinforcement.Support, ByVal objBM As StrutFunctions.StrutSection, ByVal i As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByRef j As GraphDrawing2.GraphSettings, ByVal k As ProjectInfoHelper.ProjectInfo2, ByRef DrawStressCheck As Boolean, ByRef TransparencyStressCheck As Integer, ByRef DrawCapacity As Boolean, ByRef namecapacitylen As Integer, ByRef myfont As Font, ByRef otmpShape As SummaryTableBuilder.DesignSection)
            '' i is strut index
            '' x0, y0 is insertion Point
            Dim NullPen As New Pen(Color.DimGray)
            Dim myScalingX As Double = j.XScale
            Dim myScalingY As Double = j.YScale
            Dim tmpXminimum As Double
            Dim tmpYminimum As Double
            Dim tmpmultX As Integer
            Dim tmpmultY As Integer
            If j.ReverseXAxis = False Then
                tmpmultX = BinaryResources.GetInt(0)
                tmpXminimum = j.Xmin
            Else
                tmpmultX = -1
                tmpXminimum = j.Xmax
            End If

            If j.DrawCurve = False Then
                tmpmultY = BinaryResources.GetInt(0)
                tmpYminimum = j.Ymin
            Else
                tmpmultY = -1
                tmpYminimum = j.Ymax
            End If

            Dim stressstr As String
            Dim namecapacity As String
            Dim tmplRight As Single
            Dim tmpUpper As Single
            Dim mybrush = New SolidBrush(Color.Black)

            Dim tmpXstr As Integer
            Dim tmpXend As Integer
            Dim tmpYstr As Integer
            Dim tmpYend As Integer
            Dim XstrutPos As Double
            Dim XstrutDimension As Double = 0
            ' The branch is chosen by comparing the support angle with a resource value. One
            ' branch runs the strut from BaseOffset forward by Lfree, and the other runs it from
            ' BaseOffset - Lfree up to BaseOffset.
            If s.Angle <> BinaryResources.GetDouble(8) Then
                XstrutPos = s.BaseOffset
                XstrutDimension = s.BaseOffset + s.Lfree
                Try
                    ' When a wale beam index is set, the start moves to that beam's face and the
                    ' end stays at BaseOffset + Lfree. For example, BaseOffset 3, Lfree 4 and face
                    ' 3.5 give a start of 3.5 and an end of 3.5 + 4 - 0.5 = 7. Any exception from
                    ' the beam lookup leaves the defaults unchanged.
                    If s.WaleBeamIndex >= BinaryResources.GetInt(1) Then
                        XstrutPos = otmpShape.Beams(s.WaleBeamIndex).tempXface
                        XstrutDimension = XstrutPos + s.Lfree - (otmpShape.Beams(s.WaleBeamIndex).tempXface - s.BaseOffset)
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' An end wale beam, when set, overrides the far end with that beam's face.
                    ' Because this block runs after the start block, it wins over the end value
                    ' computed there.
                    If s.WaleBeamIndexEnd >= BinaryResources.GetInt(1) Then
                        XstrutDimension = otmpShape.Beams(s.WaleBeamIndexEnd).tempXface
                    End If
                Catch ex As Exception
                End Try
                tmpXstr = CInt(x0 + (XstrutPos - tmpXminimum) * tmpmultX * myScalingX)
                tmpXend = CInt(x0 + (XstrutDimension - tmpXminimum) * tmpmultX * myScalingX)
            Else
                XstrutPos = s.BaseOffset - s.Lfree
                XstrutDimension = s.BaseOffset
                Try
                    ' In this direction the whole strut shifts by the gap between the beam face
                    ' and BaseOffset. For example, BaseOffset 3, Lfree 4 and face 2.5 move the end
                    ' from 3 to 2.5 and the start from -1 to -1.5, so the length stays the same.
                    If s.WaleBeamIndex >= BinaryResources.GetInt(1) Then
                        XstrutDimension = otmpShape.Beams(s.WaleBeamIndex).tempXface
                        XstrutPos -= s.BaseOffset - otmpShape.Beams(s.WaleBeamIndex).tempXface
                    End If
                Catch ex As Exception
                End Try
                Try
                    ' The end wale beam sets the start here, the mirror of the other branch, and
                    ' it is applied after the start-beam adjustment.
                    If s.WaleBeamIndexEnd >= BinaryResources.GetInt(1) Then
                        XstrutPos = otmpShape.Beams(s.WaleBeamIndexEnd).tempXface
                    End If
                Catch ex As Exception
                End Try
                tmpXstr = CInt(x0 + (XstrutPos - tmpXminimum) * tmpmultX * myScalingX)
                tmpXend = CInt(x0 + (XstrutDimension - tmpXminimum) * tmpmultX * myScalingX)
            End If
            ' The strut is drawn horizontally: both ends share the pixel row of the support
            ' elevation, whatever the angle.
            tmpYstr = CInt(y0 + (s.Elevation - tmpYminimum) * tmpmultY * myScalingY)
            tmpYend = tmpYstr
            Dim strwidth As Double
            ' An active strut's pen width is the larger of a resource minimum and the section size
            ' in pixels (dimension * YScale * k.Span). Inactive struts get a fixed resource width.
            If s.IsActive(i) = True Then
                strwidth = BinaryResources.GetDouble(93)

                ' The beam data type picks the dimension. The type equal to the resource value
                ' uses D. Other types use bf when flat and D otherwise.
                If objBM.BeamData.Type = BinaryResources.GetInt(0) Then
                    strwidth = Math.Max(strwidth, objBM.BeamData.D * myScalingY * k.Span)
                Else
                    If objBM.BeamData.IsFlat Then
                        strwidth = Math.Max(strwidth, objBM.BeamData.bf * myScalingY * k.Span)
                    Else
                        strwidth = Math.Max(strwidth, objBM.BeamData.D * myScalingY * k.Span)
                    End If
                End If
            Else
                strwidth = BinaryResources.GetDouble(94)
            End If
            '' very fine grey for the struts
            NullPen.Color = Color.DimGray
            ' The default pen is a thin grey line with a resource dash style. Only inactive struts
            ' are drawn with it unchanged.
            NullPen.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)
            NullPen.Width = BinaryResources.GetFloat(7)

            If s.IsActive(i) = True Then
                NullPen.DashStyle = CType(BinaryResources.GetInt(1), Drawing2D.DashStyle)
                NullPen.Color = Color.Black
                NullPen.Width = CSng(strwidth)
                ' DrawStressCheck keeps the RGB and replaces the alpha with
                ' TransparencyStressCheck. If DrawCapacity is also set, the next line replaces the
                ' whole colour, so the outline drawn right after uses the capacity colour as
                ' returned.
                If DrawStressCheck Then NullPen.Color = System.Drawing.Color.FromArgb(TransparencyStressCheck, NullPen.Color.R, NullPen.Color.G, NullPen.Color.B)
                If DrawCapacity Then NullPen.Color = SupportStressColor(s, i, BinaryResources.GetInt(1), namecapacitylen) '' color from the stress w.r.t. the maximum dimensioned stress
                ga.DrawLine(NullPen, tmpXstr, tmpYstr, tmpXend, tmpYend)
                ' After the outline, the pen becomes the section colour and narrower by a resource
                ' amount, so the next DrawLine leaves a border of the outline colour on both
                ' sides.
                NullPen.Color = objBM.MyColor
                If DrawCapacity Then NullPen.Color = SupportStressColor(s, i, BinaryResources.GetInt(1), namecapacitylen) '' color from the stress w.r.t. the maximum dimensioned stress
                NullPen.Width = CSng(strwidth - BinaryResources.GetDouble(11))
            End If

            ' Applies to both active and inactive struts. It fades whichever colour the pen holds
            ' at this point, including a capacity colour set above.
            If DrawStressCheck Then NullPen.Color = System.Drawing.Color.FromArgb(TransparencyStressCheck, NullPen.Color.R, NullPen.Color.G, NullPen.Color.B)
            ga.DrawLine(NullPen, tmpXstr, tmpYstr, tmpXend, tmpYend)

            If s.IsActive(i) = True Then
                ' A thin white line along the centre is drawn over the fill.
                NullPen.Width = BinaryResources.GetFloat(0)
                NullPen.Color = Color.White
                ga.DrawLine(NullPen, tmpXstr, tmpYstr, tmpXend, tmpYend)

                If s.UseCustomUnbraced Then
                    NullPen.Color = Color.Green
                    If DrawStressCheck Then NullPen.Color = System.Drawing.Color.FromArgb(TransparencyStressCheck, NullPen.Color.R, NullPen.Color.G, NullPen.Color.B)
                    NullPen.Width = BinaryResources.GetFloat(2)

                    Dim Slop As Double
                    Dim XSlope As Double

                    ' Spacing of the bracing marks in pixels, from the vertical and horizontal
                    ' unbraced lengths. For a left-to-right strut each is at least a resource
                    ' floor. For a right-to-left strut the values are negated, so the Max in the
                    ' loop steps below falls back to that floor.
                    If tmpXend > tmpXstr Then
                        Slop = Math.Max(s.LuV, BinaryResources.GetDouble(9)) * myScalingX
                        XSlope = Math.Max(s.LuH, BinaryResources.GetDouble(9)) * myScalingX
                    Else
                        Slop = -s.LuV * myScalingX
                        XSlope = -s.LuH * myScalingX
                    End If

                    Dim tmpYstrutBrace1 As Integer = tmpYstr - BinaryResources.GetInt(17)
                    Dim tmpYstrutBrace2 As Single = tmpYstr - BinaryResources.GetInt(3)
                    Dim tmpYstrutBrace4 As Single = tmpYstr + BinaryResources.GetInt(3)

                    Dim tmpYstrutBrace5 As Single = tmpYstr + BinaryResources.GetInt(17)

                    ' Bracing marks sit below the strut centre by its width divided by a resource
                    ' value, and their tick line sits one mark-size lower.
                    Dim tmpYstrutBrace6 As Single = tmpYstr + strwidth / BinaryResources.GetDouble(11)

                    Dim tmpYstrutBrace4x As Single = tmpYstrutBrace6 + BinaryResources.GetFloat(4)

                    ' Steps from the start pixel to the end pixel. A VB For loop with a positive
                    ' step does not run when the start is already past the end, so right-to-left
                    ' struts may get no marks.
                    For jcnt As Integer = tmpXstr To tmpXend Step CInt(Math.Max(Slop, BinaryResources.GetDouble(9)))
                        ga.DrawEllipse(NullPen, CSng(jcnt - BinaryResources.GetInt(2)), tmpYstrutBrace6, BinaryResources.GetFloat(4), BinaryResources.GetFloat(4))
                        ga.DrawLine(NullPen, CSng(jcnt - BinaryResources.GetInt(16)), tmpYstrutBrace4x, CSng(jcnt + BinaryResources.GetInt(16)), tmpYstrutBrace4x)
                        '' draw symbol for bracing
                    Next
                    ' Second row of symbols, drawn on the strut line itself and spaced by the
                    ' horizontal unbraced length.
                    For jcnt As Integer = tmpXstr To tmpXend Step CInt(Math.Max(XSlope, BinaryResources.GetDouble(9)))
                        ga.DrawEllipse(NullPen, jcnt - BinaryResources.GetInt(3), tmpYstr - BinaryResources.GetInt(3), BinaryResources.GetInt(15), BinaryResources.GetInt(15))
                        '' draw symbol for StructuralSystem
                    Next
                End If
            End If
            ' Same prestress label rule as in DrawSupportStressCheck, but centred on this strut's
            ' drawn ends and raised by a different resource offset.
            If s.IsPrestressed(i) = True And s.IsActive(i) = True Then
                If otmpShape.ShapeType <> BinaryResources.GetInt(2) Then
                    stressstr = TextDecoder.Decode("", 60490) & Math.Round(s.Prestress(i) / s.Spacing, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 59022) & k.Material & TextDecoder.Decode("", 60493) & k.Panel
                Else
                    stressstr = TextDecoder.Decode("", 60490) & Math.Round(Cos(s.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * s.Prestress(i) / s.Spacing, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 59022) & k.Material & TextDecoder.Decode("", 60493) & k.Panel
                End If
                tmplRight = CInt(tmpXstr + tmpXend) / BinaryResources.GetDouble(11) - (stressstr.Length * BinaryResources.GetInt(16))
                tmpUpper = CInt(tmpYstr + tmpYend) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(95)
                ga.DrawString(stressstr, myfont, mybrush, tmplRight, tmpUpper)
            End If
            ' The capacity text shows StressCheck(i) by default, StressCheckMax when IsMetric, and
            ' ForceFactorA when IsSolving, with the later check winning.
            If DrawCapacity = True And s.IsActive(i) = True Then
                namecapacity = "Check " & Math.Round(s.StressCheck(i), BinaryResources.GetInt(2))
                ' normalized utilization
                If UnitConversions.IsMetric Then namecapacity = "Check " & Math.Round(s.StressCheckMax, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then namecapacity = "Check " & Math.Round(s.ForceFactorA, BinaryResources.GetInt(2))

                ' The horizontal position subtracts the measured text width divided by a resource
                ' value from the strut-end position. The vertical position raises the text above
                ' the strut by its scaled width, a resource gap, and its own height, so a wider
                ' strut pushes the label higher.
                tmplRight = CInt(tmpXstr + tmpXend) / BinaryResources.GetDouble(11) - (ga.MeasureString(namecapacity, myfont, BinaryResources.GetInt(44)).ToSize.Width / BinaryResources.GetDouble(11))
                tmpUpper = CInt(tmpYstr + tmpYend) / BinaryResources.GetDouble(11) - (strwidth / BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(11) - (ga.MeasureString(namecapacity, myfont, BinaryResources.GetInt(44)).ToSize.Height)
                ga.DrawString(namecapacity, myfont, mybrush, tmplRight, tmpUpper)
            End If
        End Sub


        ''' <summary>
        ''' Timber version of DrawStrut. It uses the same geometry, wale-beam adjustment, drawing
        ''' order and labels. The pen width comes from the timber Depth, and the fill is BurlyWood
        ''' rather than the section colour.
        ''' </summary>
        Public Shared Sub DrawStrut(ByRef ga As Graphics, ByVal s As SoilReinforcement.Support, ByRef objBM As TimberSectionLibrary.TimberSection, ByVal i As Integer, ByVal x0 As Integer, ByVal y0 As Integer, ByRef j As GraphDrawing2.GraphSettings, ByVal k As ProjectInfoHelper.ProjectInfo2, ByRef DrawStressCheck As Boolean, ByRef TransparencyStressCheck As Integer, ByRef DrawCapacity As Boolean, ByRef namecapacitylen As Integer, ByRef myfont As Font, ByRef otmpShape As SummaryTableBuilder.DesignSection)
            '' i is strut index
            '' x0, y0 is insertion Point
            Dim NullPen As New Pen(Color.DimGray)
            Dim myScalingX As Double = j.XScale
            Dim myScalingY As Double = j.YScale
            Dim tmpXminimum As Double
            Dim tmpYminimum As Double
            Dim tmpmultX As Integer
            Dim tmpmultY As Integer
            If j.ReverseXAxis = False Then
                tmpmultX = BinaryResources.GetInt(0)
                tmpXminimum = j.Xmin
            Else
                tmpmultX = -1
                tmpXminimum = j.Xmax
            End If

            If j.DrawCurve = False Then
                tmpmultY = BinaryResources.GetInt(0)
                tmpYminimum = j.Ymin
            Else
                tmpmultY = -1
                tmpYminimum = j.Ymax
            End If

            Dim stressstr As String
            Dim namecapacity As String
            Dim tmplRight As Single
            Dim tmpUpper As Single
            Dim mybrush = New SolidBrush(Color.Black)

            Dim tmpXstr As Integer
            Dim tmpXend As Integer
            Dim tmpYstr As Integer
            Dim tmpYend As Integer
            Dim XstrutPos As Double
            Dim XstrutDimension As Double = 0
            ' Same two-direction strut extent and wale-beam overrides as the StrutSection
            ' overload, so any change here should be mirrored there to keep both section kinds
            ' aligned.
            If s.Angle <> BinaryResources.GetDouble(8) Then
                XstrutPos = s.BaseOffset
                XstrutDimension = s.BaseOffset + s.Lfree
                Try
                    If s.WaleBeamIndex >= BinaryResources.GetInt(1) Then
                        XstrutPos = otmpShape.Beams(s.WaleBeamIndex).tempXface
                        XstrutDimension = XstrutPos + s.Lfree - (otmpShape.Beams(s.WaleBeamIndex).tempXface - s.BaseOffset)
                    End If
                Catch ex As Exception
                End Try
                Try
                    If s.WaleBeamIndexEnd >= BinaryResources.GetInt(1) Then
                        XstrutDimension = otmpShape.Beams(s.WaleBeamIndexEnd).tempXface
                    End If
                Catch ex As Exception
                End Try
                tmpXstr = CInt(x0 + (XstrutPos - tmpXminimum) * tmpmultX * myScalingX)
                tmpXend = CInt(x0 + (XstrutDimension - tmpXminimum) * tmpmultX * myScalingX)
            Else
                XstrutPos = s.BaseOffset - s.Lfree
                XstrutDimension = s.BaseOffset
                Try
                    If s.WaleBeamIndex >= BinaryResources.GetInt(1) Then
                        XstrutDimension = otmpShape.Beams(s.WaleBeamIndex).tempXface
                        XstrutPos -= s.BaseOffset - otmpShape.Beams(s.WaleBeamIndex).tempXface
                    End If
                Catch ex As Exception
                End Try
                Try
                    If s.WaleBeamIndexEnd >= BinaryResources.GetInt(1) Then
                        XstrutPos = otmpShape.Beams(s.WaleBeamIndexEnd).tempXface
                    End If
                Catch ex As Exception
                End Try
                tmpXstr = CInt(x0 + (XstrutPos - tmpXminimum) * tmpmultX * myScalingX)
                tmpXend = CInt(x0 + (XstrutDimension - tmpXminimum) * tmpmultX * myScalingX)
            End If
            tmpYstr = CInt(y0 + (s.Elevation - tmpYminimum) * tmpmultY * myScalingY)
            tmpYend = tmpYstr
            Dim strwidth As Double
            If s.IsActive(i) = True Then
                strwidth = BinaryResources.GetDouble(93)

                ' Timber has no section-type switch, so Depth alone sets the scaled width, with
                ' the resource minimum as the lower bound.
                strwidth = Math.Max(strwidth, objBM.Depth * myScalingY * k.Span)

            Else
                strwidth = BinaryResources.GetDouble(94)
            End If
            '' very fine grey for the struts
            NullPen.Color = Color.DimGray
            NullPen.DashStyle = CType(BinaryResources.GetInt(0), Drawing2D.DashStyle)
            NullPen.Width = BinaryResources.GetFloat(7)

            If s.IsActive(i) = True Then
                NullPen.DashStyle = CType(BinaryResources.GetInt(1), Drawing2D.DashStyle)
                NullPen.Color = Color.Black
                NullPen.Width = CSng(strwidth)
                If DrawStressCheck Then NullPen.Color = System.Drawing.Color.FromArgb(TransparencyStressCheck, NullPen.Color.R, NullPen.Color.G, NullPen.Color.B)
                If DrawCapacity Then NullPen.Color = SupportStressColor(s, i, BinaryResources.GetInt(1), namecapacitylen) '' color from the stress w.r.t. the maximum dimensioned stress
                ga.DrawLine(NullPen, tmpXstr, tmpYstr, tmpXend, tmpYend)
                ' The fill colour is fixed to BurlyWood unless DrawCapacity replaces it with the
                ' stress colour.
                NullPen.Color = System.Drawing.Color.BurlyWood
                If DrawCapacity Then NullPen.Color = SupportStressColor(s, i, BinaryResources.GetInt(1), namecapacitylen) '' color from the stress w.r.t. the maximum dimensioned stress
                NullPen.Width = CSng(strwidth - BinaryResources.GetDouble(11))
            End If

            If DrawStressCheck Then NullPen.Color = System.Drawing.Color.FromArgb(TransparencyStressCheck, NullPen.Color.R, NullPen.Color.G, NullPen.Color.B)
            ga.DrawLine(NullPen, tmpXstr, tmpYstr, tmpXend, tmpYend)
            If s.IsActive(i) = True Then
                NullPen.Width = BinaryResources.GetFloat(0)
                NullPen.Color = Color.White
                ga.DrawLine(NullPen, tmpXstr, tmpYstr, tmpXend, tmpYend)

                If s.UseCustomUnbraced Then
                    NullPen.Color = Color.Green
                    If DrawStressCheck Then NullPen.Color = System.Drawing.Color.FromArgb(TransparencyStressCheck, NullPen.Color.R, NullPen.Color.G, NullPen.Color.B)
                    NullPen.Width = BinaryResources.GetFloat(2)

                    Dim Slop As Double
                    Dim XSlope As Double

                    ' Bracing spacing follows the same sign rule as the StrutSection overload, so
                    ' right-to-left struts fall back to the resource step.
                    If tmpXend > tmpXstr Then
                        Slop = Math.Max(s.LuV, BinaryResources.GetDouble(9)) * myScalingX
                        XSlope = Math.Max(s.LuH, BinaryResources.GetDouble(9)) * myScalingX
                    Else
                        Slop = -s.LuV * myScalingX
                        XSlope = -s.LuH * myScalingX
                    End If

                    Dim tmpYstrutBrace1 As Integer = tmpYstr - BinaryResources.GetInt(17)
                    Dim tmpYstrutBrace2 As Single = tmpYstr - BinaryResources.GetInt(3)
                    Dim tmpYstrutBrace4 As Single = tmpYstr + BinaryResources.GetInt(3)

                    Dim tmpYstrutBrace5 As Single = tmpYstr + BinaryResources.GetInt(17)

                    Dim tmpYstrutBrace6 As Single = tmpYstr + strwidth / BinaryResources.GetDouble(11)

                    Dim tmpYstrutBrace4x As Single = tmpYstrutBrace6 + BinaryResources.GetFloat(4)

                    For jcnt As Integer = tmpXstr To tmpXend Step CInt(Math.Max(Slop, BinaryResources.GetDouble(9)))
                        ga.DrawEllipse(NullPen, CSng(jcnt - BinaryResources.GetInt(2)), tmpYstrutBrace6, BinaryResources.GetFloat(4), BinaryResources.GetFloat(4))
                        ga.DrawLine(NullPen, CSng(jcnt - BinaryResources.GetInt(16)), tmpYstrutBrace4x, CSng(jcnt + BinaryResources.GetInt(16)), tmpYstrutBrace4x)
                        '' draw symbol for bracing
                    Next
                    For jcnt As Integer = tmpXstr To tmpXend Step CInt(Math.Max(XSlope, BinaryResources.GetDouble(9)))
                        ga.DrawEllipse(NullPen, jcnt - BinaryResources.GetInt(3), tmpYstr - BinaryResources.GetInt(3), BinaryResources.GetInt(15), BinaryResources.GetInt(15))
                        '' draw symbol for StructuralSystem
                    Next
                End If
            End If
            ' The prestress label is built as in the other overload, but its fixed text parts come
            ' from different TextDecoder entries.
            If s.IsPrestressed(i) = True And s.IsActive(i) = True Then
                If otmpShape.ShapeType <> BinaryResources.GetInt(2) Then
                    stressstr = TextDecoder.Decode("", 57893) & Math.Round(s.Prestress(i) / s.Spacing, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 58045) & k.Material & TextDecoder.Decode("", 61838) & k.Panel
                Else
                    stressstr = TextDecoder.Decode("", 57893) & Math.Round(Cos(s.AnglePlane * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * s.Prestress(i) / s.Spacing, BinaryResources.GetInt(0)) & TextDecoder.Decode("", 58045) & k.Material & TextDecoder.Decode("", 61838) & k.Panel
                End If
                tmplRight = CInt(tmpXstr + tmpXend) / BinaryResources.GetDouble(11) - (stressstr.Length * BinaryResources.GetInt(16))
                tmpUpper = CInt(tmpYstr + tmpYend) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(95)
                ga.DrawString(stressstr, myfont, mybrush, tmplRight, tmpUpper)
            End If
            ' The prefix text comes from TextDecoder rather than a literal, but the value
            ' selection and placement match the StrutSection overload.
            If DrawCapacity = True And s.IsActive(i) = True Then
                namecapacity = TextDecoder.Decode("", 61312) & Math.Round(s.StressCheck(i), BinaryResources.GetInt(2))
                ' normalized utilization
                If UnitConversions.IsMetric Then namecapacity = TextDecoder.Decode("", 61312) & Math.Round(s.StressCheckMax, BinaryResources.GetInt(2))
                If UnitConversions.IsSolving Then namecapacity = TextDecoder.Decode("", 61312) & Math.Round(s.ForceFactorA, BinaryResources.GetInt(2))

                tmplRight = CInt(tmpXstr + tmpXend) / BinaryResources.GetDouble(11) - (ga.MeasureString(namecapacity, myfont, BinaryResources.GetInt(44)).ToSize.Width / BinaryResources.GetDouble(11))
                tmpUpper = CInt(tmpYstr + tmpYend) / BinaryResources.GetDouble(11) - (strwidth / BinaryResources.GetDouble(11)) - BinaryResources.GetDouble(11) - (ga.MeasureString(namecapacity, myfont, BinaryResources.GetInt(44)).ToSize.Height)
                ga.DrawString(namecapacity, myfont, mybrush, tmplRight, tmpUpper)
            End If
        End Sub

    End Class

End Module
