Partial Module CodeTables
    Partial Public Class PileModel
        ''' <summary>
        ''' Draws parts of a pile model onto a GDI+ Graphics surface: section outlines for columns
        ''' filled with a hatch in their soil colour, stress-check segments filled by colour, and
        ''' dimension lines along the shaft and between helix plates. It also provides a
        ''' point-rotation helper and the cross-section area that shaft grout adds. Each drawing
        ''' method reads the per-axis scales and axis flags from a GraphSettings, picks an origin
        ''' and a sign, and maps model coordinates to pixels as offset + (coordinate - origin) *
        ''' sign * scale. They all share the instance state CoordX, CoordZ, Angle, AnglePlan, Lfree,
        ''' Lfix, Sections, HelixPlates and the shaft-grout fields. HelixPlates must hold at least
        ''' one plate before DrawDimensions runs, and the two section drawings only draw when
        ''' IsActive(prova) is true.
        ''' </summary>
        Public HelixPlates() As HelixPlate2
        Public Section As HelixPlate2
        ''' <summary>
        ''' Several of these constants share a value (2, 5 and 6 each appear more than once), so a
        ''' value read back cannot tell which named constant produced it.
        ''' </summary>
        Public Const CasingNone As Integer = 0
        Public Const CasingOther As Integer = 2
        Public Const PhaseOne As Integer = 1
        Public Const ExtraRowThree As Integer = 2
        Public Const PhaseThree As Integer = 3
        Public Const PhaseFour As Integer = 4
        Public Const LimitQ As Integer = 5
        Public Const DefaultSpacing As Integer = 2
        Public Const ColumnSeven As Integer = 7
        Public Const SeventeenthCode As Integer = 17
        Public Const PileSpacing As Integer = 6
        Public Const ColumnFiveAlt As Integer = 5
        Public Const LayerCount As Integer = 6
        Public Const NoneLabel As String = "None"

        ''' <summary>
        ''' draw stone column section of already installed foundations
        ''' </summary>
        Sub drawStoneColumn(ByRef g As Graphics, ByRef zz As List(Of StoneColumnCalculator.StoneColumn), prova As Integer, offsetX As Integer, offsetY As Integer, ByRef fontminiEXFtitle As GraphDrawing2.GraphSettings,
                       ByVal pr As ProjectInfoHelper.ProjectInfo2, ByRef SecondPage As Boolean, ByRef SecondPageX As Integer, ByRef FirstPage As Boolean, ByRef FirstPageY As Integer, ByRef myfont9 As Font,
                       Optional perimetri As Boolean = False, Optional ByRef bpReplaceLastSection As Boolean = False, Optional ByRef PreviousDp As Double = 0, Optional ByRef bpStartingpoint As Double = 0, Optional ByRef dp1 As Double = 0)

            Dim gPen As New Pen(Color.DimGray)
            Dim bBrush_GAB_NA As New SolidBrush(Color.Black)
            Dim D2x, D2y As Double
            ' AM and AN are the pixel-per-unit scales for X and Y, and every mapped coordinate
            ' below is multiplied by one of them.
            Dim AM As Double = fontminiEXFtitle.XScale
            Dim AN As Double = fontminiEXFtitle.YScale

            Dim BD As Integer
            Dim BE As Integer
            ' When the X axis is reversed the origin becomes Xmax and the sign BD is -1, so pixel
            ' X = offsetX + (Xmax - x) * AM and larger model X lands further left.
            If fontminiEXFtitle.ReverseXAxis = False Then
                BD = BinaryResources.GetInt(0)
                D2x = fontminiEXFtitle.Xmin
            Else
                BD = -1
                D2x = fontminiEXFtitle.Xmax
            End If
            ' DrawCurve flips Y the same way: with origin Ymax and BE = -1, Ymax = 10, z = 4, AN =
            ' 5 and offsetY = 20 give 20 + (4 - 10) * -1 * 5 = 50, so higher elevations get
            ' smaller pixel Y and appear higher on the page.
            If fontminiEXFtitle.DrawCurve = False Then
                BE = BinaryResources.GetInt(0)
                D2y = fontminiEXFtitle.Ymin
            Else
                BE = -1
                D2y = fontminiEXFtitle.Ymax
            End If
            Dim r1, s1, t1, t2, a3 As Integer
            Dim sectionIndex, Diam1, Diam2 As Single
            Dim Upper_Left_Corner, Upper_Right_Corner, Lower_Left_Corner, Lower_Right_Corner As PointF
            Dim zHatch As Drawing2D.HatchBrush
            Dim pppath As System.Drawing.Drawing2D.GraphicsPath
            Dim JJ As Integer
            Dim pppward As Double
            ' Nothing is drawn for an inactive stage. One GraphicsPath is created here and reset
            ' for each section instead of being allocated per iteration.
            If IsActive(prova) = True Then
                pppath = New System.Drawing.Drawing2D.GraphicsPath
                ' The loop runs up to Sections.Count and reads Sections(r1 minus a resource
                ' value), so the start, step and offset resources together must keep that index
                ' inside Sections.
                JJ = Sections.Count
                For r1 = BinaryResources.GetInt(0) To JJ Step BinaryResources.GetInt(0)
                    ' pppward shifts only the first end of a section along the axis and is reset
                    ' on every pass. Only when r1 is 0 and bpReplaceLastSection is set does it
                    ' become PreviousDp * pr.Span.
                    pppward = BinaryResources.GetDouble(8)
                    If r1 = 0 Then
                        If bpReplaceLastSection = True Then pppward = PreviousDp * pr.Span
                    End If
                    ' The first end (s1, t1) lies at distance LowerBound - pppward down the
                    ' inclined axis from the pile head. Horizontally that distance is projected
                    ' through cos of the scaled Angle and cos of the scaled AnglePlan, and
                    ' vertically through sin of the scaled Angle, before the axis mapping. The
                    ' second end (t2, a3) uses UpperBound the same way without the shift.
                    s1 = CInt(offsetX + (CoordX - (Sections(r1 - BinaryResources.GetInt(0)).LowerBound - pppward) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)) - D2x) * BD * AM)
                    t1 = CInt(offsetY + (CoordZ - (Sections(r1 - BinaryResources.GetInt(0)).LowerBound - pppward) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)
                    t2 = CInt(offsetX + (CoordX - Sections(r1 - BinaryResources.GetInt(0)).UpperBound * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)) - D2x) * BD * AM)
                    a3 = CInt(offsetY + (CoordZ - Sections(r1 - BinaryResources.GetInt(0)).UpperBound * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)

                    sectionIndex = r1 - BinaryResources.GetInt(0)
                    ' The section's IsTampered flag decides the width source. Tampered sections
                    ' take two possibly different end widths from the column's getDside or
                    ' getDsideWiz methods; other sections use one fixed width for both ends.
                    If Sections(CInt(sectionIndex)).IsTampered Then 'if I have an SC at the given depth I draw column
                        If perimetri = True Then

                            ' Diam1 is the end tied to PreviousSection and Diam2 the other end.
                            ' Each value is scaled by pr.Span and AM, then passed to a public
                            ' static Math method found by reflection under a decoded name.
                            ' InvokeMember throws at run time if no such method accepts these two
                            ' arguments.
                            Diam1 = CSng(GetType(Math).InvokeMember(TextDecoder.Decode("", 63189), Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static, Nothing, Nothing, New Object() {zz(Sections(CInt(sectionIndex)).NonHelicalIndex).getDsideWiz(zz, BinaryResources.GetFloat(20), Sections(CInt(sectionIndex)).PreviousSection, BinaryResources.GetInt(0) <> 0) * pr.Span * AM, BinaryResources.GetInt(3)}))
                            Diam2 = CSng(GetType(Math).InvokeMember(TextDecoder.Decode("", 63189), Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static, Nothing, Nothing, New Object() {zz(Sections(CInt(sectionIndex)).NonHelicalIndex).getDsideWiz(zz, BinaryResources.GetFloat(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0) * pr.Span * AM, BinaryResources.GetInt(3)}))

                        Else
                            Diam1 = CSng(GetType(Math).InvokeMember(TextDecoder.Decode("", 63189), Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static, Nothing, Nothing, New Object() {zz(Sections(CInt(sectionIndex)).NonHelicalIndex).getDside(BinaryResources.GetFloat(20), Sections(CInt(sectionIndex)).PreviousSection, BinaryResources.GetInt(0) <> 0) * pr.Span * AM, BinaryResources.GetInt(3)}))
                            Diam2 = CSng(GetType(Math).InvokeMember(TextDecoder.Decode("", 63189), Reflection.BindingFlags.InvokeMethod Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Static, Nothing, Nothing, New Object() {zz(Sections(CInt(sectionIndex)).NonHelicalIndex).getDside(BinaryResources.GetFloat(0), BinaryResources.GetInt(1), BinaryResources.GetInt(1) <> 0) * pr.Span * AM, BinaryResources.GetInt(3)}))

                        End If
                    Else
                        ' The plain width is the column Diameter scaled by AM, but never less than
                        ' a resource value, so a very thin column still gets a visible outline.
                        Diam1 = CSng(Math.Max(zz(Sections(CInt(sectionIndex)).NonHelicalIndex).Diameter * AM, BinaryResources.GetDouble(11)))
                        Diam2 = Diam1
                    End If
                    ' Each corner is pushed sideways from its end point by the width divided by a
                    ' resource value. The X offset is taken along sin of Angle and the Y offset
                    ' along cos of Angle and cos of AnglePlan, so the outline stays perpendicular
                    ' to the inclined axis. Unequal Diam1 and Diam2 turn the rectangle into a
                    ' trapezoid.
                    Upper_Left_Corner.X = CSng(s1 - Diam1 * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Upper_Left_Corner.Y = CSng(t1 - Diam1 * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
                    Upper_Right_Corner.X = CSng(s1 + Diam1 * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Upper_Right_Corner.Y = CSng(t1 + Diam1 * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
                    'bottom
                    Lower_Left_Corner.X = CSng(t2 - Diam2 * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Lower_Left_Corner.Y = CSng(a3 - Diam2 * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
                    Lower_Right_Corner.X = CSng(t2 + Diam2 * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Lower_Right_Corner.Y = CSng(a3 + Diam2 * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))

                    ' Reset clears the previous section's figure. The three lines plus CloseFigure
                    ' form the closed loop upper-left, upper-right, lower-right, lower-left and
                    ' back.
                    pppath.Reset()
                    pppath.AddLine(Upper_Left_Corner, Upper_Right_Corner)
                    pppath.AddLine(Upper_Right_Corner, Lower_Right_Corner)
                    pppath.AddLine(Lower_Right_Corner, Lower_Left_Corner)
                    pppath.CloseFigure()
                    ' These points hold bounding extremes of the quadrilateral. When AnglePlan
                    ' equals the resource value, both Y extremes are taken from Lower_Right_Corner
                    ' instead of a Min or Max.
                    Dim colUppery, colLowery As PointF
                    colUppery.X = Math.Min(Upper_Left_Corner.X, Lower_Left_Corner.X)
                    If AnglePlan <> BinaryResources.GetDouble(8) Then colUppery.Y = Math.Min(Upper_Left_Corner.Y, Lower_Left_Corner.Y) Else colUppery.Y = Lower_Right_Corner.Y
                    colLowery.X = Math.Max(Upper_Right_Corner.X, Lower_Right_Corner.X)
                    If AnglePlan <> BinaryResources.GetDouble(8) Then colLowery.Y = Math.Max(Upper_Right_Corner.Y, Lower_Right_Corner.Y) Else colLowery.Y = Lower_Right_Corner.Y
                    Dim colUpperx As PointF
                    colUpperx.X = Math.Max(Lower_Left_Corner.X, Lower_Right_Corner.X)
                    ' NonHelicalIndex indexes both the zz list and
                    ' CountryLookup.Project3D.StoneColumnSections, so both must hold the same
                    ' column at that index. The soil layer comes from Project3D.Sleeves at the
                    ' index that the column's zone returns for the given stage and depth.
                    Dim tt As StoneColumnCalculator.StoneColumn = CountryLookup.Project3D.StoneColumnSections(Sections(CInt(sectionIndex)).NonHelicalIndex)
                    Dim soilidx As EarthPressure.SoilLayer2 = CountryLookup.Project3D.Sleeves(tt.Zone.GetSoilIndexAtStage(BinaryResources.GetInt(1), BinaryResources.GetDouble(9)))
                    zHatch = New Drawing2D.HatchBrush(CType(BinaryResources.GetInt(259), Drawing2D.HatchStyle), soilidx.Color)
                    ' The outline is drawn after the fill so that neighbouring sections with the
                    ' same soil hatch still show a border between them.
                    g.FillPath(zHatch, pppath)
                    g.DrawPath(Pens.DarkGray, pppath)
                Next r1
            End If
        End Sub
        ''' <summary>
        ''' Draws the pile as one filled quadrilateral between each pair of consecutive stress
        ''' points, coloured by the stress-check value at the later point, and can label the point
        ''' with the largest value.
        ''' </summary>
        Sub drawStoneColumnStressCheck(ByRef g As Graphics, ByRef obj As PileResultCopier.PileAnalysis, prova As Integer, offsetX As Integer, offsetY As Integer, ByRef fontminiEXFtitle As GraphDrawing2.GraphSettings, ByRef myfont9 As Font)

            Dim gPen As New Pen(Color.DimGray)
            Dim bBrush_GAB_NA As New SolidBrush(Color.Black)
            Dim D2x, D2y As Double
            Dim AM As Double = fontminiEXFtitle.XScale
            Dim AN As Double = fontminiEXFtitle.YScale


            Dim BE As Integer
            ' Here the reversed X axis only moves the origin. No sign factor is applied to X, so
            ' pixel X is always offsetX + (x - origin) * AM, while Y still uses the BE sign.
            If fontminiEXFtitle.ReverseXAxis = False Then
                D2x = fontminiEXFtitle.Xmin
            Else
                D2x = fontminiEXFtitle.Xmax
            End If
            If fontminiEXFtitle.DrawCurve = False Then
                BE = BinaryResources.GetInt(0)
                D2y = fontminiEXFtitle.Ymin
            Else
                BE = -1
                D2y = fontminiEXFtitle.Ymax
            End If
            Dim r1, s1, t1, t2, a3 As Integer
            Dim Upper_Left_Corner, Upper_Right_Corner, Lower_Left_Corner, Lower_Right_Corner As PointF
            If IsActive(prova) = True Then
                Dim pppath As New System.Drawing.Drawing2D.GraphicsPath

                ' JJ is the upper bound of the Z array along a resource dimension. Each pass reads
                ' both point r1 and the point a resource step before it, joining a point to its
                ' predecessor.
                Dim JJ = obj.StressPoints(prova).Z.GetUpperBound(BinaryResources.GetInt(1))
                Dim idxMaxStressCheck As Integer = -1
                Dim maxSC As Double = BinaryResources.GetDouble(8)
                For r1 = BinaryResources.GetInt(0) To JJ Step BinaryResources.GetInt(0)
                    ' The widths come from the i values at the two points scaled by AM, so a
                    ' change of i between points makes the segment taper.
                    Dim dUP As Single = obj.StressPoints(prova).i(CInt(r1 - BinaryResources.GetInt(0))) * AM
                    Dim dDOWN As Single = obj.StressPoints(prova).i(r1) * AM
                    ' End positions come straight from each point's XCoord and Z rather than from
                    ' projecting depths along Angle. Only the sideways corner offsets still use
                    ' Angle and AnglePlan.
                    s1 = CInt(offsetX + (obj.StressPoints(prova).XCoord(CInt(r1 - BinaryResources.GetInt(0))) - D2x) * AM)
                    t1 = CInt(offsetY + (obj.StressPoints(prova).Z(CInt(r1 - BinaryResources.GetInt(0))) - D2y) * BE * AN)
                    t2 = CInt(offsetX + (obj.StressPoints(prova).XCoord(r1) - D2x) * AM)
                    a3 = CInt(offsetY + (obj.StressPoints(prova).Z(r1) - D2y) * BE * AN)


                    Upper_Left_Corner.X = CSng(s1 - dUP * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Upper_Left_Corner.Y = CSng(t1 - dUP * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
                    Upper_Right_Corner.X = CSng(s1 + dUP * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Upper_Right_Corner.Y = CSng(t1 + dUP * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
                    'bottom
                    Lower_Left_Corner.X = CSng(t2 - dDOWN * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Lower_Left_Corner.Y = CSng(a3 - dDOWN * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))
                    Lower_Right_Corner.X = CSng(t2 + dDOWN * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11))
                    Lower_Right_Corner.Y = CSng(a3 + dDOWN * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(11) * Math.Cos(AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10)))

                    pppath.Reset()
                    pppath.AddLine(Upper_Left_Corner, Upper_Right_Corner)
                    pppath.AddLine(Upper_Right_Corner, Lower_Right_Corner)
                    pppath.AddLine(Lower_Right_Corner, Lower_Left_Corner)
                    pppath.CloseFigure()

                    ' The fill colour is interpolated from the later point's StressCheckP. No
                    ' outline is drawn, so adjacent segments blend into one coloured band.
                    Dim cStress As Color = UnitConversions.interpolatedColor(obj.StressPoints(prova).PYpileRES(r1).StressCheckP)

                    ' The comparison is strictly greater, so on ties the first point wins. If no
                    ' value beats the resource starting value, the index stays at -1 and no label
                    ' is drawn.
                    If obj.StressPoints(prova).PYpileRES(r1).StressCheckP > maxSC Then
                        maxSC = obj.StressPoints(prova).PYpileRES(r1).StressCheckP
                        idxMaxStressCheck = r1
                    End If

                    Dim zHatch As Brush = New SolidBrush(cStress)
                    g.FillPath(zHatch, pppath)

                Next
                ' The label needs both a found maximum and ShowMeshLines. Its X is moved right by
                ' that point's i value before scaling, so the text sits beside the drawn band
                ' instead of over it.
                If idxMaxStressCheck >= BinaryResources.GetInt(1) Then
                    If UnitConversions.ShowMeshLines Then
                        r1 = idxMaxStressCheck
                        t2 = CInt(offsetX + (obj.StressPoints(prova).XCoord(r1) - D2x + obj.StressPoints(prova).i(r1)) * AM)
                        a3 = CInt(offsetY + (obj.StressPoints(prova).Z(r1) - D2y) * BE * AN)

                        Dim str = TextDecoder.Decode("", 60929) & Math.Round(maxSC, BinaryResources.GetInt(2))
                        g.DrawString(str, myfont9, Brushes.Black, t2, a3)
                    End If
                End If
            End If
        End Sub
        ''' <summary>
        ''' Rotates the point (x, y, z) with two PlotRenderer.rotatePoint calls: first by an angle
        ''' built from the negated difference between Angle and a resource value, then by AnglePlan
        ''' scaled by the same resource factors. The inclination step always runs before the plan
        ''' step.
        ''' </summary>
        Sub rotatePointPileAngles(ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef Px2 As Double,
                                           ByRef Py2 As Double, ByRef Pz2 As Double)
            PlotRenderer.rotatePoint(x, y, z, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), -(Angle - BinaryResources.GetDouble(198)) / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10), BinaryResources.GetInt(1))
            PlotRenderer.rotatePoint(x, y, z, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetInt(1), AnglePlan / BinaryResources.GetDouble(719) * BinaryResources.GetDouble(11) * BinaryResources.GetDouble(10))

        End Sub
        ''' <summary>
        ''' Draws the free-length and fixed-length dimension lines for a pile built from non-helical
        ''' sections, offset sideways from the shaft by its widest section.
        ''' </summary>
        Sub drawdimensionsNH(ByRef g As Graphics, ByRef obj As List(Of Object), prova As Integer, offsetX As Integer, offsetY As Integer, ByRef fontminiEXFtitle As GraphDrawing2.GraphSettings,
                                   ByVal pr As ProjectInfoHelper.ProjectInfo2, ByRef SecondPage As Boolean, ByRef SecondPageX As Integer, ByRef FirstPage As Boolean, ByRef FirstPageY As Integer, ByRef myfont9 As Font)

            Dim gPen As New Pen(Color.DimGray)
            Dim bBrush_GAB_NA As New SolidBrush(Color.Black)
            Dim D2x, D2y As Double
            Dim AM As Double = fontminiEXFtitle.XScale
            Dim AN As Double = fontminiEXFtitle.YScale

            Dim BD As Integer
            Dim BE As Integer
            If fontminiEXFtitle.ReverseXAxis = False Then
                BD = BinaryResources.GetInt(0)
                D2x = fontminiEXFtitle.Xmin
            Else
                BD = -1
                D2x = fontminiEXFtitle.Xmax
            End If
            If fontminiEXFtitle.DrawCurve = False Then
                BE = BinaryResources.GetInt(0)
                D2y = fontminiEXFtitle.Ymin
            Else
                BE = -1
                D2y = fontminiEXFtitle.Ymax
            End If

            Dim r1, s1, t1 As Integer

            Dim s11, t11, s12, t12 As Integer
            ' s1, t1 is the pile head; s11, t11 is the end of the free length and s12, t12 the end
            ' of free plus fixed length, each found by projecting along the inclined axis.
            s1 = CInt(offsetX + (CoordX - D2x) * BD * AM)
            t1 = CInt(offsetY + (CoordZ - D2y) * BE * AN)
            s11 = CInt(offsetX + (CoordX - Lfree * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2x) * BD * AM)
            t11 = CInt(offsetY + (CoordZ - Lfree * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)
            s12 = CInt(offsetX + (CoordX - (Lfree + Lfix) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2x) * BD * AM)
            t12 = CInt(offsetY + (CoordZ - (Lfree + Lfix) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)

            Dim pppdiameter As Double = BinaryResources.GetDouble(8)

            ' The largest value of one property is taken over every section's object. That
            ' property is read late-bound through CallByName with a decoded name, and CDbl throws
            ' if it is not numeric.
            For r1 = BinaryResources.GetInt(0) To Sections.Count Step BinaryResources.GetInt(0)

                pppdiameter = Math.Max(pppdiameter, CDbl(CallByName(obj(Sections(r1 - BinaryResources.GetInt(0)).NonHelicalIndex), TextDecoder.Decode("", 63388), CallType.Get)))
            Next
            ' The widest value is scaled by pr.Span and AM, held at or above a resource minimum
            ' and then widened by a resource margin. The result sets how far the dimension lines
            ' stand off the shaft.
            pppdiameter = Math.Max(BinaryResources.GetDouble(11), pppdiameter * pr.Span * AM) + BinaryResources.GetDouble(85)
            ' The free-length dimension is drawn only when Lfree exceeds the resource value. Its
            ' label is the rounded length, a decoded separator and the Panel text from
            ' GeneralInfo.
            If Lfree > BinaryResources.GetDouble(8) Then
                GraphDrawing2.DrawDimension(g, s1, t1, s11, t11, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(Lfree, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61039) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
            End If
            ' secondDim starts from one resource flag. It switches to another only when the grout
            ' has a limited length and Lfree + Lfix - ShaftGrout_Offset is positive, and in that
            ' case s121, t121 is moved to that distance along the axis.
            If Lfix > BinaryResources.GetDouble(8) Then
                Dim secondDim As Boolean = CBool(BinaryResources.GetInt(1))
                Dim s121, t121 As Integer
                Dim pppz As Double
                If ShaftIsGrouted Then
                    s121 = s12
                    t121 = t12
                    pppz = Lfree + Lfix - ShaftGrout_Offset
                    If ShaftGroutLimitLength And pppz > BinaryResources.GetDouble(8) Then
                        s121 = CInt(offsetX + (CoordX - Math.Max(Lfree + Lfix - ShaftGrout_Offset, BinaryResources.GetDouble(8)) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2x) * BD * AM)
                        t121 = CInt(offsetY + (CoordZ - Math.Max(Lfree + Lfix - ShaftGrout_Offset, BinaryResources.GetDouble(8)) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)
                        secondDim = CBool(BinaryResources.GetInt(0))
                    End If
                End If
                ' The split branch draws two dimensions that add up to Lfix. For example, Lfree =
                ' 2, Lfix = 6 and ShaftGrout_Offset = 1.5 put the split at 6.5 from the head and
                ' give labels of 4.5 and 1.5.
                If secondDim Then
                    pppz = Lfix - ShaftGrout_Offset
                    GraphDrawing2.DrawDimension(g, s11, t11, s121, t121, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(pppz, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61039) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
                    pppz = ShaftGrout_Offset
                    If pppz > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawDimension(g, s121, t121, s12, t12, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(pppz, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61039) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
                Else
                    GraphDrawing2.DrawDimension(g, s11, t11, s12, t12, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(Lfix, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 61039) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
                End If
            End If
        End Sub
        ''' <summary>
        ''' Draws the shaft dimensions for a helical anchor, then a chain of dimensions between
        ''' consecutive helix plates and one from the last plate back to the pile head.
        ''' </summary>
        Sub DrawDimensions(ByRef g As Graphics, obj As HelicalAnchor, prova As Integer, offsetX As Integer, offsetY As Integer, ByRef fontminiEXFtitle As GraphDrawing2.GraphSettings,
                                   ByVal pr As ProjectInfoHelper.ProjectInfo2, ByRef SecondPage As Boolean, ByRef SecondPageX As Integer, ByRef FirstPage As Boolean, ByRef FirstPageY As Integer, ByRef myfont9 As Font)

            Dim gPen As New Pen(Color.DimGray)
            Dim bBrush_GAB_NA As New SolidBrush(Color.Black)
            Dim D2x, D2y As Double
            Dim AM As Double = fontminiEXFtitle.XScale
            Dim AN As Double = fontminiEXFtitle.YScale

            Dim BD As Integer
            Dim BE As Integer
            If fontminiEXFtitle.ReverseXAxis = False Then
                BD = BinaryResources.GetInt(0)
                D2x = fontminiEXFtitle.Xmin
            Else
                BD = -1
                D2x = fontminiEXFtitle.Xmax
            End If
            If fontminiEXFtitle.DrawCurve = False Then
                BE = BinaryResources.GetInt(0)
                D2y = fontminiEXFtitle.Ymin
            Else
                BE = -1
                D2y = fontminiEXFtitle.Ymax
            End If
            Dim r1, s1, t1 As Integer

            Dim s11, t11, s12, t12 As Integer
            s1 = CInt(offsetX + (CoordX - D2x) * BD * AM)
            t1 = CInt(offsetY + (CoordZ - D2y) * BE * AN)
            s11 = CInt(offsetX + (CoordX - Lfree * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2x) * BD * AM)
            t11 = CInt(offsetY + (CoordZ - Lfree * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)
            s12 = CInt(offsetX + (CoordX - (Lfree + Lfix) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2x) * BD * AM)
            t12 = CInt(offsetY + (CoordZ - (Lfree + Lfix) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)

            ' The stand-off starts from the pipe diameter, or from the grout diameter when the
            ' shaft is grouted, and is raised to the largest plate Depth before scaling.
            Dim pppdiameter As Double = obj.PipeDiameter
            If ShaftIsGrouted Then pppdiameter = ShaftGroutDiameter
            For r1 = BinaryResources.GetInt(1) To HelixPlates.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                pppdiameter = Math.Max(pppdiameter, HelixPlates(r1).Depth)
            Next
            pppdiameter = Math.Max(BinaryResources.GetDouble(11), pppdiameter * pr.Span * AM) + BinaryResources.GetDouble(85)
            If Lfree > BinaryResources.GetDouble(8) Then
                GraphDrawing2.DrawDimension(g, s1, t1, s11, t11, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(Lfree, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59162) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
            End If
            ' This block follows the same rules as the fixed-length block in drawdimensionsNH: the
            ' split point is moved only for a grouted shaft with limited length and a positive
            ' Lfree + Lfix - ShaftGrout_Offset. The split dimensions again sum to Lfix.
            If Lfix > BinaryResources.GetDouble(8) Then
                Dim secondDim As Boolean = CBool(BinaryResources.GetInt(1))
                Dim s121, t121 As Integer
                Dim pppz As Double
                If ShaftIsGrouted Then
                    s121 = s12
                    t121 = t12
                    pppz = Lfree + Lfix - ShaftGrout_Offset
                    If ShaftGroutLimitLength And pppz > BinaryResources.GetDouble(8) Then
                        s121 = CInt(offsetX + (CoordX - Math.Max(Lfree + Lfix - ShaftGrout_Offset, BinaryResources.GetDouble(8)) * Math.Cos(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2x) * BD * AM)
                        t121 = CInt(offsetY + (CoordZ - Math.Max(Lfree + Lfix - ShaftGrout_Offset, BinaryResources.GetDouble(8)) * Math.Sin(Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)) - D2y) * BE * AN)
                        secondDim = CBool(BinaryResources.GetInt(0))
                    End If
                End If
                If secondDim = False Then
                    'se non ho una refusion len o ho la shaft grout limit length false
                    GraphDrawing2.DrawDimension(g, s11, t11, s12, t12, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(Lfix, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59162) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
                Else
                    pppz = Lfix - ShaftGrout_Offset
                    GraphDrawing2.DrawDimension(g, s11, t11, s121, t121, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(pppz, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59162) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
                    pppz = ShaftGrout_Offset
                    If pppz > BinaryResources.GetDouble(8) Then GraphDrawing2.DrawDimension(g, s121, t121, s12, t12, BinaryResources.GetInt(21), CInt(pppdiameter + BinaryResources.GetDouble(87)), Math.Round(pppz, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59162) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
                End If
            End If


            ' The plate chain starts at the plate at a resource index, and s11, t11 always holds
            ' the previous plate's pixel position.
            r1 = BinaryResources.GetInt(1)
            s11 = CInt(offsetX + (HelixPlates(r1).PositionX - D2x) * BD * AM)
            t11 = CInt(offsetY + (HelixPlates(r1).TopElevation - D2y) * BE * AN)

            Dim delta As Double
            For r1 = BinaryResources.GetInt(0) To HelixPlates.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
                s12 = CInt(offsetX + (HelixPlates(r1).PositionX - D2x) * BD * AM)
                t12 = CInt(offsetY + (HelixPlates(r1).TopElevation - D2y) * BE * AN)
                ' delta is the model distance between the two plates: the square root of their X
                ' and elevation differences, each raised to a resource power. The label therefore
                ' shows a length in model units, not pixels.
                delta = Math.Sqrt((HelixPlates(r1).PositionX - HelixPlates(r1 - BinaryResources.GetInt(0)).PositionX) ^ BinaryResources.GetDouble(11) + (HelixPlates(r1).TopElevation - HelixPlates(r1 - BinaryResources.GetInt(0)).TopElevation) ^ BinaryResources.GetDouble(11))
                ' The chain uses pppdiameter without the extra margin added for the shaft
                ' dimensions, so the plate dimensions sit at a different offset and do not overlap
                ' the shaft dimensions.
                GraphDrawing2.DrawDimension(g, s12, t12, s11, t11, BinaryResources.GetInt(21), CInt(pppdiameter), Math.Round(delta, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59162) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)
                ' Carrying the current plate forward makes the next segment start where this one
                ' ended.
                s11 = s12
                t11 = t12
            Next

            ' The closing dimension runs from the pile head to the plate at the last index.
            ' HelixPlates must contain at least one plate here or the indexing fails.
            r1 = HelixPlates.GetUpperBound(BinaryResources.GetInt(1))
            s12 = CInt(offsetX + (HelixPlates(r1).PositionX - D2x) * BD * AM)
            t12 = CInt(offsetY + (HelixPlates(r1).TopElevation - D2y) * BE * AN)
            delta = Math.Sqrt((HelixPlates(r1).PositionX - CoordX) ^ BinaryResources.GetDouble(11) + (HelixPlates(r1).TopElevation - CoordZ) ^ BinaryResources.GetDouble(11))
            GraphDrawing2.DrawDimension(g, s1, t1, s12, t12, BinaryResources.GetInt(21), CInt(pppdiameter), Math.Round(delta, BinaryResources.GetInt(3)) & TextDecoder.Decode("", 59162) & CountryLookup.GeneralInfo().Panel, Color.Black, myfont9)

        End Sub

        ''' <summary>
        ''' Returns the extra cross-section area that a grouted shaft has over the bare pipe at the
        ''' given pile point. It returns 0 when the shaft is not grouted, when the point falls on
        ''' the other side of the grout limit, or when the grout is not wider than the pipe.
        ''' </summary>
        Function AreaLossDueToShaftGrout(ByRef anchor As HelicalAnchor, ByRef pilePoint As PileStages, Optional ShaftGroutOffset As Double = 0) As Double
            Dim pppAreaGrout As Double
            If ShaftIsGrouted Then
                ' Both areas use the same expression of resource factor times diameter raised to a
                ' resource power, so their difference depends only on the two diameters.
                Dim pppWithoutGrout As Double = BinaryResources.GetDouble(10) * anchor.PipeDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
                Dim pppareaEntireShaft As Double = BinaryResources.GetDouble(10) * ShaftGroutDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
                Dim pxx As Boolean
                If ShaftGroutLimitLength Then
                    ' The distance is measured in 3D from the pile head to the point and extended
                    ' by the ShaftGroutOffset argument. It is compared with the grouted length,
                    ' Lfix + Lfree - ShaftGrout_Offset, which is held at or above a resource
                    ' floor.
                    Dim distanceFromPointPile As Double = Math.Sqrt((CoordX - pilePoint.PositionX) ^ BinaryResources.GetDouble(11) + (CoordY - pilePoint.PositionY) ^ BinaryResources.GetDouble(11) + (CoordZ - pilePoint.TopElevation) ^ BinaryResources.GetDouble(11)) + ShaftGroutOffset
                    Dim shaftgroutLengthConsidered As Double = Math.Max(Lfix + Lfree - ShaftGrout_Offset, BinaryResources.GetDouble(8))
                    If distanceFromPointPile >= shaftgroutLengthConsidered Then
                        pxx = CBool(BinaryResources.GetInt(1))
                    Else
                        pxx = CBool(BinaryResources.GetInt(0))
                    End If
                Else
                    ' Without a length limit, pxx takes the same resource flag as a point that
                    ' lies short of the grouted length, so the whole shaft is treated the same
                    ' way.
                    pxx = CBool(BinaryResources.GetInt(0))

                End If
                If pxx Then
                    ' Only a positive difference is kept. If the grout is no wider than the pipe,
                    ' the result stays 0 instead of going negative.
                    If pppareaEntireShaft > pppWithoutGrout Then
                        'get the lost area inside the grouted portion of the foundation
                        pppAreaGrout = pppareaEntireShaft - pppWithoutGrout

                        ' The area is scaled by the global GeneralInfo Span raised to a resource
                        ' power, not by a ProjectInfo passed in as the drawing methods use.
                        pppAreaGrout = pppAreaGrout * CountryLookup.GeneralInfo().Span ^ BinaryResources.GetDouble(11)
                    End If
                End If
            End If

            ' Every path that skips the assignments returns 0, because a Double local starts at 0
            ' in Visual Basic.
            Return pppAreaGrout
        End Function

    End Class

End Module
