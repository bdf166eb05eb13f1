Partial Friend Module CylinderDrawings

    Partial Public Class PileRenderer

        ''' <summary>
        ''' Writes one label for pile i: the shaft capacity, placed beside the midpoint between the
        ''' point Lfree back from the pile head and the last plate counted in the cylinder. TypeEST1
        ''' chooses the cylinder arrays over FXshaftGEO. When TypeEST1 is set, shpSingle further
        ''' swaps the cylinder compression value for its tension value.
        ''' </summary>
        Public Sub DrawShaftCapNoteGEO(ByRef g2D As Graphics, i As Integer, midX As Integer, midY As Integer, ByRef oDER As GraphDrawing2.GraphSettings, ul As ProjectInfoHelper.ProjectInfo2, ByRef f2 As Font, ByRef muESt As Double, ww As Integer, ByRef shpSingle As Boolean, ByRef pp As MOD_Helical.Helical_Anchor, ByVal TypeEST1 As Boolean)

            Dim esValue As Double = If(TypeEST1, Results.FXshaftCylinderGEO(i), Results.FXshaftGEO(i))
            If shpSingle Then
                esValue = If(TypeEST1, Results.FXshaftCylinderGEOtension(i), Results.FXshaftGEO(i))
            End If

            ' If the value, rounded to a BinaryResources digit count, is at or below a
            ' BinaryResources threshold, nothing is drawn.
            If Math.Round(esValue, BinaryResources.GetInt(2)) <= BinaryResources.GetDouble(8) Then Return
            Dim wP As New Pen(Color.DimGray) : Dim sP As New SolidBrush(Color.Black)
            Dim k1 As Double, k2 As Double, Xpix1 As Integer, Ypix1 As Integer
            Dim Xpix2 As Integer, Ypix2 As Integer, Xm1 As Double, Ym1 As Double, Xm2 As Double, Ym2 As Double
            k1 = oDER.XScale : k2 = oDER.YScale : Dim xS As Integer, yS As Integer, xM As Double, yM As Double
            ' Pixel = mid + (world - origin) × sign × scale. A reversed X axis uses origin Xmax
            ' and sign -1; otherwise the origin is Xmin and the sign comes from BinaryResources.
            ' DrawCurve switches Y the same way. Example: with Xmax 10, X 7, XScale 20 and midX
            ' 100, the pixel is 100 + (7-10)(-1)(20) = 160.
            If Not oDER.ReverseXAxis Then xS = BinaryResources.GetInt(0) : xM = oDER.Xmin Else xS = -1 : xM = oDER.Xmax
            If Not oDER.DrawCurve Then yS = BinaryResources.GetInt(0) : yM = oDER.Ymin Else yS = -1 : yM = oDER.Ymax
            Dim tmp As String, B0 As Integer, B3 As Integer
            Dim fi As Integer
            ' Moves the pile head Lfree along the axis: X uses Cos and Y uses Sin of the angle,
            ' scaled by a ratio of two BinaryResources values.
            Xpix1 = CType(midX + (Pile.X - Pile.Lfree * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - xM) * xS * k1, Integer)
            Ypix1 = CType(midY + (Pile.Z - Pile.Lfree * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - yM) * yS * k2, Integer)
            Dim GetUB = Results.MyPlates.GetUpperBound(BinaryResources.GetInt(1))
            ' If the last plate is flagged DoNotConsiderInCylinder and its index exceeds a
            ' BinaryResources bound, the previous plate becomes the end point.
            If Results.MyPlates(GetUB).DoNotConsiderInCylinder AndAlso GetUB > BinaryResources.GetInt(1) Then GetUB -= 1
            Xpix2 = CType(midX + (Results.MyPlates(GetUB).X - xM) * xS * k1, Integer)
            Ypix2 = CType(midY + (Results.MyPlates(GetUB).Z - yM) * yS * k2, Integer)
            ' The label anchor is the sum of the two pixel coordinates divided by a
            ' BinaryResources value, with the vertical position shifted by a further constant.
            ' Implicit conversion rounds the Doubles into Integers.
            fi = CInt(Xpix2 + (Xpix1)) / BinaryResources.GetDouble(11)
            B3 = CInt(Ypix2 + (Ypix1)) / BinaryResources.GetDouble(11) - BinaryResources.GetDouble(60)

            ' The offset uses the larger of the plate width in pixels (floored at a
            ' BinaryResources minimum) and the grout diameter in pixels, so the text clears the
            ' widest drawn part.
            Dim ws As Integer = Math.Max(pp.Dp * ul.Span * k1, BinaryResources.GetDouble(11))
            Dim dd As Integer = Pile.ShaftGroutDiameter * ul.Span * k1
            fi += Math.Max(ws, dd) / BinaryResources.GetDouble(11) + BinaryResources.GetDouble(85)
            ' The text is a decoded prefix, the value rounded to RoundingDigits, and the unit
            ' suffix GeneralInfo().b.
            tmp = TextDecoder.Decode("", 61005) & Math.Round(esValue, CountryLookup.Project3D.GeneralInfo.RoundingDigits) & CountryLookup.GeneralInfo().b : B0 = fi
            g2D.DrawString(tmp, f2, Brushes.Black, B0, B3)
        End Sub

        ''' <summary>
        ''' Outlines a band around pile i, from its head to Lfree + Lfix along the axis, in a dashed
        ''' red pen. It draws only if the pile is active, has results, and TlossSteel exceeds a
        ''' BinaryResources threshold.
        ''' </summary>
        Public Sub DrawCorrosion(ByRef g2D As Graphics, ByVal pp As MOD_Helical.Helical_Anchor, ByVal i As Integer, ByVal midX As Integer, ByVal midY As Integer, ByRef oDER As GraphDrawing2.GraphSettings, ul As ProjectInfoHelper.ProjectInfo2, ByRef bIsColored As Boolean, ByRef gr As Integer, ByRef FolStatus As Boolean, ByRef Omega As Integer, ByRef f2 As Font)

            If Not Pile.IsActive(i) OrElse Not Results.ResultsExist(i) OrElse Results.TlossSteel(i) <= BinaryResources.GetDouble(8) Then Return
            Dim wP As New Pen(Color.DimGray) : Dim sP As New SolidBrush(Color.Black)
            Dim k1 As Double, k2 As Double, Xpix1 As Integer, Ypix1 As Integer
            Dim Xpix2 As Integer, Ypix2 As Integer, Xm1 As Double, Ym1 As Double, Xm2 As Double, Ym2 As Double
            k1 = oDER.XScale : k2 = oDER.YScale : Dim xS As Integer, yS As Integer, xM As Double, yM As Double
            If Not oDER.ReverseXAxis Then xS = BinaryResources.GetInt(0) : xM = oDER.Xmin Else xS = -1 : xM = oDER.Xmax
            If Not oDER.DrawCurve Then yS = BinaryResources.GetInt(0) : yM = oDER.Ymin Else yS = -1 : yM = oDER.Ymax
            ' Three axis points share the same pixel mapping: the head (ww, z), the end of the
            ' free length (dix, h), and the end of the free plus fixed length (i1, h1).
            Dim ww As Integer = midX + (Pile.X - xM) * xS * k1, z As Integer = midY + (Pile.Z - yM) * yS * k2
            Dim dix As Integer = midX + (Pile.X - Pile.Lfree * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - xM) * xS * k1, h As Integer = midY + (Pile.Z - Pile.Lfree * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - yM) * yS * k2
            Dim i1 As Integer = midX + (Pile.X - (Pile.Lfree + Pile.Lfix) * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - xM) * xS * k1, h1 As Integer = midY + (Pile.Z - (Pile.Lfree + Pile.Lfix) * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - yM) * yS * k2
            ' The band width comes from the plate diameter, floored at a BinaryResources minimum
            ' so the outline stays visible at small scales.
            Dim ss As Integer = Math.Max(pp.Dp * ul.Span * k1, BinaryResources.GetDouble(11))
            Dim sst As Integer = Pile.ShaftGroutDiameter * ul.Span * k1
            Dim gPath As New Drawing2D.GraphicsPath : Dim i00 As PointF, i0U As PointF, i0A As PointF, i0M As PointF, iUM As PointF, iMM As PointF
            wP.DashStyle = CType(BinaryResources.GetInt(2), Drawing2D.DashStyle)
            wP.Color = Color.Red : wP.Width = BinaryResources.GetFloat(0)
            ' In colored mode the pen keeps its red and takes alpha gr.
            If bIsColored Then wP.Color = Color.FromArgb(gr, wP.Color.R, wP.Color.G, wP.Color.B)

            ' Each corner offsets an axis point across the pile, X by ss·Sin and Y by ss·Cos
            ' divided by a constant; the minus and plus pairs form the two long sides.
            iMM.X = CSng(ww - ss * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)) : iMM.Y = CSng(z - ss * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
            iUM.X = CSng(ww + ss * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)) : iUM.Y = CSng(z + ss * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
            i00.X = CSng(dix - ss * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)) : i00.Y = CSng(h - ss * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
            i0U.X = CSng(dix + ss * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)) : i0U.Y = CSng(h + ss * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
            i0A.X = CSng(i1 - ss * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)) : i0A.Y = CSng(h1 - ss * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
            i0M.X = CSng(i1 + ss * Math.Sin(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11)) : i0M.Y = CSng(h1 + ss * Math.Cos(Pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))

            ' The path runs head-minus, head-plus, far-plus, far-minus and closes back to the
            ' start, giving a four-sided outline.
            gPath.AddLine(iMM, iUM) : gPath.AddLine(iUM, i0M) : gPath.AddLine(i0M, i0A) : gPath.CloseFigure() : g2D.DrawPath(wP, gPath)
        End Sub

        ''' <summary>
        ''' Returns without drawing if ResultsExist is Nothing, the section is not calculated, or i
        ''' is past the upper bound. The note is gated by dr1 from BinaryResources and by a test of
        ''' IsCalculated and ResultsExist(i) against a constant.
        ''' </summary>
        Public Sub ControlResultDrawingsCylinderNH(ByRef g2D As Graphics, ByVal codes As MOD_Helical.Helical_Anchor, ByVal i As Integer, ByVal midX As Integer, ByVal midY As Integer, ByRef sM1 As GraphDrawing2.GraphSettings, ul As ProjectInfoHelper.ProjectInfo2, ByRef bIsColored As Boolean, ByRef gr As Integer, ByRef FolStatus As Boolean, ByRef f2 As Font, ByRef muESt As Double, ByRef cout As SummaryTableBuilder.DesignSection, ByRef allTypes As Boolean, ByRef dr As Boolean, ByRef off As Boolean)
            If Results.ResultsExist Is Nothing Then Return
            Dim allTypesK = allTypes, dr1 = CBool(BinaryResources.GetInt(0)) : Dim drawSh As Boolean
            If Not cout.IsCalculated OrElse Results.ResultsExist.GetUpperBound(BinaryResources.GetInt(1)) < i Then Return
            ' In a single-line If, every statement after Then belongs to the true branch, so
            ' drawSh and allTypesK change only when results exist for i. allTypesK then follows
            ' StressCheckGEOcomp(i) ≥ m(i), and only while the pile is visible.
            If Results.ResultsExist(i) Then drawSh = BinaryResources.GetInt(1) : If CodeTables.IsPileVisible Then If Results.StressCheckGEOcomp(i) >= Results.m(i) Then allTypesK = BinaryResources.GetInt(1) Else allTypesK = BinaryResources.GetInt(0)
            If dr1 AndAlso Not (If(cout.IsCalculated, 1, 0) = BinaryResources.GetInt(1) Or If(Results.ResultsExist(i), 1, 0) = BinaryResources.GetInt(1)) Then
                ' Helical piles get DrawShaftCapNoteGEO and return; all others get
                ' DrawShaftCapNoteGEOnh.
                If IsHelical() Then DrawShaftCapNoteGEO(g2D, i, midX, midY, sM1, ul, f2, muESt, gr, allTypesK, codes, drawSh) : Return
                DrawShaftCapNoteGEOnh(g2D, i, midX, midY, sM1, ul, f2, muESt, gr, allTypesK, codes, drawSh)
            End If
        End Sub

        ''' <summary>
        ''' Chooses the cylinder plus one plate (elSlen) or every plate's own result (elSMlen). The
        ''' caller's dr and off are the defaults, and a visible pile overrides them. Example, when
        ''' StressCheckGEOcomp(i) &lt; m(i): FXcylinderMethod 120 against FXindividualPlate 150
        ''' gives elSMlen, while 160 against 150 gives elSlen. Otherwise the tension arrays are
        ''' compared, under a further test of allTypesK against a constant.
        ''' </summary>
        Public Sub ControlResultDrawingsCylinder(ByRef g2D As Graphics, ByVal codes As MOD_Helical.Helical_Anchor, ByVal i As Integer, ByVal midX As Integer, ByVal midY As Integer, ByRef sM1 As GraphDrawing2.GraphSettings, ul As ProjectInfoHelper.ProjectInfo2, ByRef bIsColored As Boolean, ByRef gr As Integer, ByRef FolStatus As Boolean, ByRef f2 As Font, ByRef muESt As Double, ByRef cout As SummaryTableBuilder.DesignSection, ByRef allTypes As Boolean, ByRef dr As Boolean, ByRef off As Boolean)
            If Results.ResultsExist Is Nothing Then Return
            Dim allTypesK = allTypes, redPile = CBool(BinaryResources.GetInt(0)), elSlen As Boolean, elSMlen As Boolean
            If Not cout.IsCalculated OrElse Results.ResultsExist.GetUpperBound(BinaryResources.GetInt(1)) < i Then Return

            If cout.IsCalculated And Results.ResultsExist(i) Then
                elSlen = dr
                elSMlen = off
                If CodeTables.IsPileVisible Then
                    If Results.StressCheckGEOcomp(i) >= Results.m(i) Then
                        allTypesK = BinaryResources.GetInt(1)
                    Else
                        allTypesK = BinaryResources.GetInt(0)
                    End If
                    If allTypesK Then
                        If If(allTypesK, 1, 0) = BinaryResources.GetInt(0) Then
                            If Results.FXcylinderMethod_Tension(i) < Results.FXindividualPlateTension(i) Then
                                elSMlen = BinaryResources.GetInt(1)
                                elSlen = BinaryResources.GetInt(0)
                            Else
                                elSMlen = BinaryResources.GetInt(0)
                                elSlen = BinaryResources.GetInt(1)
                            End If
                        End If
                    ElseIf Results.FXcylinderMethod(i) < Results.FXindividualPlate(i) Then
                        elSMlen = BinaryResources.GetInt(1)
                        elSlen = BinaryResources.GetInt(0)
                    Else
                        elSMlen = BinaryResources.GetInt(0)
                        elSlen = BinaryResources.GetInt(1)
                    End If
                End If
            End If
            Dim allTypesp As Integer, increasePos As Integer
            ' The cylinder is drawn only for helical piles in elSlen mode.
            If elSlen AndAlso IsHelical() Then DrawCylinder(g2D, i, midX, midY, sM1, ul, f2, muESt, gr, allTypesK)
            If elSMlen Then
                ' Walks the plates from a BinaryResources start index to the last one, stepping by
                ' another BinaryResources value.
                allTypesp = Results.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) : increasePos = BinaryResources.GetInt(1)
                While increasePos <= allTypesp
                    Results.MyPlates(increasePos).DrawResult(i, g2D, Pile, midX, midY, sM1, ul, Pens.Red, muESt, BinaryResources.GetInt(1), allTypesK, BinaryResources.GetInt(1), f2)
                    increasePos += BinaryResources.GetInt(0)
                End While
            ElseIf elSlen Then
                Dim allTypesII As Integer = Results.MyPlates.GetUpperBound(BinaryResources.GetInt(1)), startPos As Integer = -1
                ' A last plate flagged DoNotConsiderInCylinder is set aside in startPos and
                ' dropped from the range. The first counted or the last remaining plate is then
                ' drawn, depending on allTypesK. startPos -1 means no plate was set aside.
                If Results.MyPlates(allTypesII).DoNotConsiderInCylinder = True Then startPos = allTypesII : allTypesII -= BinaryResources.GetInt(0)

                If Not CBool(allTypesK) Then increasePos = BinaryResources.GetInt(1) Else increasePos = allTypesII
                Results.MyPlates(increasePos).DrawResult(i, g2D, Pile, midX, midY, sM1, ul, Pens.Red, muESt, BinaryResources.GetInt(1), allTypesK, BinaryResources.GetInt(1), f2)

                If startPos >= BinaryResources.GetInt(1) Then
                    Results.MyPlates(startPos).DrawResult(i, g2D, Pile, midX, midY, sM1, ul, Pens.Red, muESt, BinaryResources.GetInt(1), allTypesK, BinaryResources.GetInt(1), f2)
                End If

            End If
            ' Same gate as the NH variant, plus a test that both mode flags are not at the
            ' BinaryResources value.
            If redPile AndAlso Not (If(cout.IsCalculated, 1, 0) = BinaryResources.GetInt(1) Or If(Results.ResultsExist(i), 1, 0) = BinaryResources.GetInt(1)) AndAlso Not (If(elSMlen, 1, 0) = BinaryResources.GetInt(1) And If(elSlen, 1, 0) = BinaryResources.GetInt(1)) Then
                If IsHelical() Then DrawShaftCapNoteGEO(g2D, i, midX, midY, sM1, ul, f2, muESt, gr, allTypesK, codes, elSlen) : Return
                DrawShaftCapNoteGEOnh(g2D, i, midX, midY, sM1, ul, f2, muESt, gr, allTypesK, codes, elSlen)
            End If
        End Sub

        ''' <summary>
        ''' The tip plate is drawn in orange-red when results exist, the tip's CAPGEO(i) exceeds a
        ''' threshold, and alltypesp (the StressCheckGEOcomp ≥ m result) matches a constant. Side
        ''' arrows depend on allTypesI, which comes from BinaryResources.
        ''' </summary>
        Public Sub ControlResultDrawingsPlatesNH(ByRef g2D As Graphics, ByVal codes As MOD_Helical.Helical_Anchor, ByVal i As Integer, ByVal midX As Integer, ByVal midY As Integer, ByRef sM As GraphDrawing2.GraphSettings, ef As ProjectInfoHelper.ProjectInfo2, ByRef bIsColored As Boolean, ByRef gr As Integer, ByRef FolStatus As Boolean, ByRef f2 As Font, ByRef muESt As Double, ByRef cout As SummaryTableBuilder.DesignSection, ByRef allTypes As Boolean, ByRef dr As Boolean, ByRef off As Boolean)
            Dim alltypesp = allTypes, allTypesI = CBool(BinaryResources.GetInt(0)) : Dim alltypesk As Boolean
            If Not cout.IsCalculated OrElse Results.ResultsExist.GetUpperBound(BinaryResources.GetInt(1)) < i Then Return
            If cout.IsCalculated And Results.ResultsExist(i) AndAlso CodeTables.IsPileVisible Then
                If Results.StressCheckGEOcomp(i) >= Results.m(i) Then alltypesp = BinaryResources.GetInt(1) Else alltypesp = BinaryResources.GetInt(0)
            End If
            If cout.IsCalculated And Results.ResultsExist(i) AndAlso (Results.MyTipPlate.CAPGEO(i) > BinaryResources.GetDouble(8) And If(alltypesp, 1, 0) = BinaryResources.GetInt(1)) Then Results.MyTipPlate.DrawResult(i, g2D, Pile, midX, midY, sM, ef, Pens.OrangeRed, muESt, BinaryResources.GetInt(1), CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(0)), f2)
            alltypesk = BinaryResources.GetInt(1)
            If allTypesI Then
                ' Helical piles get DrawSideArrow and return; the others get DrawSideArrowNH. Each
                ' is passed the stage's IncludeShaftFriction.
                If IsHelical() Then Pile.DrawSideArrow(g2D, codes, i, midX, midY, sM, ef, bIsColored, gr, FolStatus, alltypesk, f2, cout.Stages(i).GeneralInfo.IncludeShaftFriction, alltypesp) : Return
                Pile.DrawSideArrowNH(g2D, codes, i, midX, midY, sM, ef, bIsColored, gr, FolStatus, alltypesk, f2, cout.Stages(i).GeneralInfo.IncludeShaftFriction, alltypesp)
            End If
        End Sub

        ''' <summary>
        ''' Same mode choice as ControlResultDrawingsCylinder, but without the cylinder or the
        ''' DoNotConsiderInCylinder handling. In elSlen mode it draws the last plate when allTypesK
        ''' is set, and otherwise the plate at the BinaryResources index.
        ''' </summary>
        Public Sub ControlResultDrawingsPlates(ByRef g2D As Graphics, ByVal codes As MOD_Helical.Helical_Anchor, ByVal i As Integer, ByVal midX As Integer, ByVal midY As Integer, ByRef sM As GraphDrawing2.GraphSettings, ef As ProjectInfoHelper.ProjectInfo2, ByRef bIsColored As Boolean, ByRef gr As Integer, ByRef FolStatus As Boolean, ByRef f2 As Font, ByRef muESt As Double, ByRef cout As SummaryTableBuilder.DesignSection, ByRef allTypes As Boolean, ByRef dr As Boolean, ByRef off As Boolean)
            Dim allTypesK = allTypes, elSlen As Boolean, elSMlen As Boolean
            Dim allTypesI As Boolean, allTypesh As Integer, allTypesp As Integer, radK = CBool(BinaryResources.GetInt(0))
            If Not cout.IsCalculated OrElse Results.ResultsExist.GetUpperBound(BinaryResources.GetInt(1)) < i Then Return
            If cout.IsCalculated And Results.ResultsExist(i) Then
                elSlen = dr
                elSMlen = off
                If CodeTables.IsPileVisible Then
                    If Results.StressCheckGEOcomp(i) >= Results.m(i) Then
                        allTypesK = BinaryResources.GetInt(1)
                    Else
                        allTypesK = BinaryResources.GetInt(0)
                    End If
                    If allTypesK Then
                        If If(allTypesK, 1, 0) = BinaryResources.GetInt(0) Then
                            If Results.FXcylinderMethod_Tension(i) < Results.FXindividualPlateTension(i) Then
                                elSMlen = BinaryResources.GetInt(1)
                                elSlen = BinaryResources.GetInt(0)
                            Else
                                elSMlen = BinaryResources.GetInt(0)
                                elSlen = BinaryResources.GetInt(1)
                            End If
                        End If
                    ElseIf Results.FXcylinderMethod(i) < Results.FXindividualPlate(i) Then
                        elSMlen = BinaryResources.GetInt(1)
                        elSlen = BinaryResources.GetInt(0)
                    Else
                        elSMlen = BinaryResources.GetInt(0)
                        elSlen = BinaryResources.GetInt(1)
                    End If
                End If
            End If
            If elSMlen Then
                allTypesh = Results.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) : allTypesp = BinaryResources.GetInt(1)
                While allTypesp <= allTypesh
                    Results.MyPlates(allTypesp).DrawResult(i, g2D, Pile, midX, midY, sM, ef, Pens.Red, muESt, BinaryResources.GetInt(1), allTypesK, BinaryResources.GetInt(1), f2)
                    allTypesp += BinaryResources.GetInt(0)
                End While
            ElseIf elSlen Then
                If allTypesK Then
                    allTypesp = Results.MyPlates.GetUpperBound(BinaryResources.GetInt(1))
                Else
                    allTypesp = BinaryResources.GetInt(1)
                End If
                Results.MyPlates(allTypesp).DrawResult(i, g2D, Pile, midX, midY, sM, ef, Pens.Red, muESt, BinaryResources.GetInt(1), allTypesK, BinaryResources.GetInt(1), f2)
            End If
            ' The tip result is drawn only after a plate mode was chosen.
            If elSMlen OrElse elSlen Then
                If Results.MyTipPlate.CAPGEO(i) > BinaryResources.GetDouble(8) And If(allTypesK, 1, 0) = BinaryResources.GetInt(1) Then Results.MyTipPlate.DrawResult(i, g2D, Pile, midX, midY, sM, ef, Pens.OrangeRed, muESt, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(0), f2)
            End If
            allTypesI = BinaryResources.GetInt(1)
            If radK Then
                ' Gated by radK from BinaryResources. If the calculated or results test matches,
                ' one arrow is drawn and the method ends. Otherwise a helical pile gets
                ' DrawSideArrow when either mode is set and DrawSideArrowBeyondPlates when neither
                ' is; a non-helical pile gets none.
                If If(cout.IsCalculated, 1, 0) = BinaryResources.GetInt(1) Or If(Results.ResultsExist(i), 1, 0) = BinaryResources.GetInt(1) Then
                    If IsHelical() Then Pile.DrawSideArrow(g2D, codes, i, midX, midY, sM, ef, bIsColored, gr, FolStatus, allTypesI, f2, cout.Stages(i).GeneralInfo.IncludeShaftFriction, allTypesK) : Return
                    Pile.DrawSideArrowNH(g2D, codes, i, midX, midY, sM, ef, bIsColored, gr, FolStatus, allTypesI, f2, cout.Stages(i).GeneralInfo.IncludeShaftFriction, allTypesK)
                    Return

                End If
                If elSMlen Or If(elSlen, 1, 0) = BinaryResources.GetInt(1) Then
                    If IsHelical() Then Pile.DrawSideArrow(g2D, codes, i, midX, midY, sM, ef, bIsColored, gr, FolStatus, allTypesI, f2, cout.Stages(i).GeneralInfo.IncludeShaftFriction, allTypesK) : Return
                ElseIf IsHelical() Then
                    Pile.DrawSideArrowBeyondPlates(g2D, codes, i, midX, midY, sM, ef, bIsColored, gr, FolStatus, allTypesI, f2, cout.Stages(i).GeneralInfo.IncludeShaftFriction, allTypesK)
                End If
            End If
        End Sub

    End Class
End Module
