' Draws and outlines concrete slab and T-section cross-sections, and estimates axial and bending
' capacities of circular sections whose bars sit on one ring. The drawing routines share one
' pattern. They fill local vertex arrays from the section dimensions, rotate those arrays when an
' angle is given, then map each vertex to pixels as origin plus coordinate times scale and join
' consecutive points. The capacity path runs through CIRCOL_MultCONV, CIRCOL_Mult, CIRCOL_Pn,
' CIRCOL_FindEB and CIRCOL_Mo. The segment helpers CIRCOL_Aseg and CIRCOL_Xave supply the concrete
' compression block, and the moment uses a linear strain profile with bar strains clamped at
' yield.
Imports System.Math

Partial Module SlabDesign

#Region "Draw and geometry"
    ''' <summary>
    ''' Fills and outlines a T-shaped section with the flange at the GetDouble(17)*Height end, then
    ''' overlays every reinforcement group with the same origin, scale and angle so bars line up
    ''' with the outline.
    ''' </summary>
    Public Sub Draw_TSlabSectionReversed(ByRef canvas As Graphics,
                                ByRef section As SectionModule.ConcreteSection,
                                ByRef angle As Double,
                                ByRef originX As Integer,
                                ByRef originY As Integer,
                                ByRef scaleFactor As Double,
                                ByRef fillColor As Color, ByRef units As ProjectInfoHelper.ProjectInfo2)
        '2016.11.23
        Dim X(), Y() As Integer,
            i As Integer

        ' X and Y hold pixel vertices, and xx and yy hold the same vertices in section units; all
        ' four arrays have the same upper bound.
        ReDim X(BinaryResources.GetInt(19) - 1)
        ReDim Y(BinaryResources.GetInt(19) - 1)

        Dim m_Brush As New SolidBrush(fillColor), m_Pen As New Pen(Color.Black)

        '2017.01.28
        Dim m_GraphicsPath As New Drawing2D.GraphicsPath, m_ZOOM_mcm As Double = BinaryResources.GetDouble(95)
        If units.UnitSystem >= BinaryResources.GetInt(3) Then
            m_ZOOM_mcm = units.Scale
        End If
        Dim m_Zoom As Double = scaleFactor / m_ZOOM_mcm

        Dim m_Angle As Double
        Dim xx(), yy() As Double
        ReDim xx(BinaryResources.GetInt(19) - 1), yy(BinaryResources.GetInt(19) - 1)

        'x-points 2021-04-13
        xx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.Height
        ' Local x runs along the section height and local y across its width; neighbouring
        ' vertices share one coordinate, so each edge of the outline is axis-aligned before
        ' rotation.
        xx(BinaryResources.GetInt(0)) = xx(BinaryResources.GetInt(1))
        xx(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17) * section.Height - section.FlangeThickness
        xx(BinaryResources.GetInt(2)) = xx(BinaryResources.GetInt(3))
        xx(BinaryResources.GetInt(15)) = BinaryResources.GetDouble(17) * section.Height
        xx(BinaryResources.GetInt(16)) = xx(BinaryResources.GetInt(15))
        xx(BinaryResources.GetInt(17)) = xx(BinaryResources.GetInt(2))
        xx(BinaryResources.GetInt(18)) = xx(BinaryResources.GetInt(2))

        'y-points 2021-04-13
        yy(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.WebThickness
        ' The web vertices use WebThickness and the flange vertices use FlangeWidth, giving the
        ' wide part only over the FlangeThickness strip next to the GetDouble(17)*Height end.
        yy(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(17) * section.WebThickness
        yy(BinaryResources.GetInt(3)) = yy(BinaryResources.GetInt(0))
        yy(BinaryResources.GetInt(2)) = BinaryResources.GetDouble(17) * section.FlangeWidth
        yy(BinaryResources.GetInt(15)) = yy(BinaryResources.GetInt(2))
        yy(BinaryResources.GetInt(16)) = BinaryResources.GetDouble(392) * section.FlangeWidth
        yy(BinaryResources.GetInt(17)) = yy(BinaryResources.GetInt(16))
        yy(BinaryResources.GetInt(18)) = yy(BinaryResources.GetInt(1))

        ' When this branch is skipped, m_Angle keeps its Double default of zero, and that value is
        ' still passed to every reinforcement helper below.
        If angle <> BinaryResources.GetDouble(8) Then
            m_Angle = angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            GeometryHelpers.Rotate_CoordinatesMult(xx, yy, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), m_Angle)
        End If

        ' The outline starts at vertex GetInt(1), and tempX/tempY carry the previous pixel point
        ' so each AddLine joins it to the next vertex.
        i = BinaryResources.GetInt(1)

        ' CInt rounds half to even; for example originX 100, xx 12.5 and scaleFactor 2 give
        ' exactly 125, while a result of 124.5 becomes 124.
        X(i) = CInt(originX + xx(i) * scaleFactor)
        Y(i) = CInt(originY + yy(i) * scaleFactor)

        Dim width As Integer = CInt(section.FlangeWidth * scaleFactor)
        Dim height As Integer = CInt(section.Height * scaleFactor)
        Dim tempX As Integer = X(i)
        Dim tempY As Integer = Y(i)
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(18)
            X(i) = CInt(originX + xx(i) * scaleFactor)
            Y(i) = CInt(originY + yy(i) * scaleFactor)
            m_GraphicsPath.AddLine(tempX, tempY, X(i), Y(i))
            tempX = X(i)
            tempY = Y(i)
        Next i
        ' The closing segment returns to the start vertex so FillPath receives a closed outline.
        m_GraphicsPath.AddLine(tempX, tempY, X(BinaryResources.GetInt(1)), Y(BinaryResources.GetInt(1)))

        ' The fill comes before the outline so the black edge is not covered by the fill colour.
        canvas.FillPath(m_Brush, m_GraphicsPath)
        canvas.DrawPath(m_Pen, m_GraphicsPath)
        m_Brush.Dispose()
        m_Pen.Dispose()
        m_GraphicsPath.Dispose()

        '16-10-15: reinforcement
        For i = BinaryResources.GetInt(1) To section.RStop.GetUpperBound(BinaryResources.GetInt(1))
            ' Each top layer is placed at its CentreCoord measured from the GetDouble(392)*Height
            ' end and spread across the web thickness.
            DrawHorizontalReinforcementSet(canvas, section.RStop(i), BinaryResources.GetDouble(392) * section.Height + section.RStop(i).CentreCoord, section.WebThickness, originX, originY, angle, m_Angle, scaleFactor, BinaryResources.GetDouble(8), section.RStop(i).Position2)
        Next i

        For i = BinaryResources.GetInt(1) To section.RSbot.GetUpperBound(BinaryResources.GetInt(1))
            ' Bottom layers are measured back from the GetDouble(17)*Height end and spread across
            ' the full flange width.
            DrawHorizontalReinforcementSet(canvas, section.RSbot(i), BinaryResources.GetDouble(17) * section.Height - section.RSbot(i).CentreCoord, section.FlangeWidth, originX, originY, angle, m_Angle, scaleFactor, BinaryResources.GetDouble(8), section.RSbot(i).Position2)
        Next i

        '2016.9.30: inner flange reinforcement
        If section.Tsection_HasInnerFlangeReinf Then
            ' The two calls mirror the inner flange bars on either side of the web, each drawing
            ' CInt(nBars / GetDouble(11)) bars. Both need RSbot to hold an element at
            ' index GetInt(1).
            DrawHorizontalReinforcementLayer(canvas, section.Tsection_InnerFlange,
                                            BinaryResources.GetDouble(17) * section.Height - section.FlangeThickness + section.RSbot(BinaryResources.GetInt(1)).CentreCoord,
                                             (section.FlangeWidth - section.WebThickness) / BinaryResources.GetDouble(11) - section.RSbot(BinaryResources.GetInt(1)).CentreCoord, originX, originY, angle, m_Angle, scaleFactor,
                                             section.FlangeWidth / BinaryResources.GetDouble(11) - section.WebThickness / BinaryResources.GetDouble(11) - section.RSbot(BinaryResources.GetInt(1)).CentreCoord, CInt(section.Tsection_InnerFlange.nBars / BinaryResources.GetDouble(11)))
            DrawHorizontalReinforcementLayer(canvas, section.Tsection_InnerFlange,
                                            BinaryResources.GetDouble(17) * section.Height - section.FlangeThickness + section.RSbot(BinaryResources.GetInt(1)).CentreCoord,
                                             (section.FlangeWidth - section.WebThickness) / BinaryResources.GetDouble(11) - section.RSbot(BinaryResources.GetInt(1)).CentreCoord, originX, originY, angle, m_Angle, scaleFactor,
                                             -section.FlangeWidth / BinaryResources.GetDouble(11) + section.WebThickness / BinaryResources.GetDouble(11) + section.RSbot(BinaryResources.GetInt(1)).CentreCoord, CInt(section.Tsection_InnerFlange.nBars / BinaryResources.GetDouble(11)))
        End If

        '2016.10.20: web 2nd layer
        If section.RSbot.GetUpperBound(BinaryResources.GetInt(1)) = 0 AndAlso section.Tsection_UseWeb2ndLayer Then
            ' Only when RSbot has a single layer does the second web layer appear. Its depth
            ' stacks the top layer's CentreCoord, the shear bar diameter, the top bar diameter and
            ' the layer's own bar diameter.
            DrawHorizontalReinforcementLayer(canvas, section.Tsection_Web2ndLayer,
                                            BinaryResources.GetDouble(392) * section.Height + section.RStop(BinaryResources.GetInt(1)).CentreCoord + section.ShearRebar.Diameter + section.RStop(BinaryResources.GetInt(1)).Bar.Diameter + section.Tsection_Web2ndLayer.Bar.Diameter,
                                             section.WebThickness, originX, originY, angle, m_Angle, scaleFactor, BinaryResources.GetDouble(8), section.Tsection_Web2ndLayer.nBars)
        End If

        Dim m_Zi, m_Z As Double
        Dim N As Integer

        '16-10-18: IF DefineSideBars, draw side bars in web
        If section.Tsection_DefineSideBars And section.Tsection_RBspace > BinaryResources.GetDouble(8) Then
            m_Z = section.Height - section.FlangeThickness
            i = section.RSbot.GetUpperBound(BinaryResources.GetInt(1))
            ' Side bars start from the depth of the last bottom layer by default.
            m_Zi = BinaryResources.GetDouble(17) * section.Height - section.RSbot(i).CentreCoord
            ' With one bottom layer and a second web layer, the side bars start below that second
            ' layer instead, so the two groups do not overlap.
            If i = 0 Then
                If section.Tsection_UseWeb2ndLayer Then
                    m_Zi = BinaryResources.GetDouble(392) * section.Height + section.RStop(BinaryResources.GetInt(1)).CentreCoord + section.ShearRebar.Diameter + section.RStop(BinaryResources.GetInt(1)).Bar.Diameter + section.Tsection_Web2ndLayer.Bar.Diameter
                End If
            End If
            '2017.07.26
            m_Z = BinaryResources.GetDouble(17) * section.Height - section.FlangeThickness
            ' After this subtraction, m_Z is the span between the side-bar start depth and the
            ' inner face of the flange.
            m_Z -= m_Zi
            ' Int floors before Abs, so m_Z 230 with spacing 100 gives 2 bars, while m_Z of -230
            ' floors to -3 and gives 3.
            N = CInt(Abs(Int(m_Z / section.Tsection_RBspace)))

            ' The two calls use lateral offsets of equal size and opposite sign, inset by the top
            ' layer's CentreCoord, so the side bars appear on both faces of the web.
            DrawVerticalReinforcementAtSpace(canvas, section.Tsection_RBside,
                                            m_Zi, m_Z, originX, originY, angle, m_Angle, scaleFactor, -section.WebThickness / BinaryResources.GetDouble(11) + section.RStop(BinaryResources.GetInt(1)).CentreCoord, N)
            DrawVerticalReinforcementAtSpace(canvas, section.Tsection_RBside,
                                            m_Zi, m_Z, originX, originY, angle, m_Angle, scaleFactor, section.WebThickness / BinaryResources.GetDouble(11) - section.RStop(BinaryResources.GetInt(1)).CentreCoord, N)
        End If

    End Sub


    ''' <summary>
    ''' Appends the outline of a plain Height by FlangeWidth rectangle to the caller's path without
    ''' drawing. The path is not reset, so repeated calls add more figures to it.
    ''' </summary>
    Public Sub GeneratePath_SlabSection(ByRef path As Drawing2D.GraphicsPath,
                                        ByRef section As SectionModule.ConcreteSection,
                                        ByRef angle As Double,
                                        ByRef originX As Integer,
                                        ByRef originY As Integer,
                                        ByRef scaleFactor As Double, ByRef units As ProjectInfoHelper.ProjectInfo2)
        '2016.11.23
        Dim X() As Integer, Y() As Integer, i As Integer
        ' Four vertices are used; the corner pairs copy coordinates from each other so the edges
        ' stay axis-aligned before rotation.
        ReDim X(BinaryResources.GetInt(15) - 1)
        ReDim Y(BinaryResources.GetInt(15) - 1)

        Dim m_ZOOM_mcm As Double = BinaryResources.GetDouble(95)
        If units.UnitSystem >= BinaryResources.GetInt(3) Then
            m_ZOOM_mcm = units.Scale
        End If
        Dim m_Zoom As Double = scaleFactor / m_ZOOM_mcm

        Dim m_Angle As Double
        Dim xx(), yy() As Double
        ReDim xx(BinaryResources.GetInt(15) - 1), yy(BinaryResources.GetInt(15) - 1)

        'x-points 2021-04-13
        xx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.Height
        xx(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(17) * section.Height
        xx(BinaryResources.GetInt(3)) = xx(BinaryResources.GetInt(0))
        xx(BinaryResources.GetInt(2)) = xx(BinaryResources.GetInt(1))

        'y-points 2021-04-13
        yy(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.FlangeWidth
        yy(BinaryResources.GetInt(0)) = yy(BinaryResources.GetInt(1))
        yy(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17) * section.FlangeWidth
        yy(BinaryResources.GetInt(2)) = yy(BinaryResources.GetInt(3))


        ' The angle is converted the same way as in Draw_TSlabSectionReversed, so a rectangle
        ' drawn here matches a T-section drawn at the same angle.
        If angle <> BinaryResources.GetDouble(8) Then
            m_Angle = angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            GeometryHelpers.Rotate_CoordinatesMult(xx, yy, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), m_Angle)
        End If

        i = BinaryResources.GetInt(1)

        X(i) = CInt(originX + xx(i) * scaleFactor)
        Y(i) = CInt(originY + yy(i) * scaleFactor)

        Dim width As Integer = CInt(section.FlangeWidth * scaleFactor)
        Dim height As Integer = CInt(section.Height * scaleFactor)
        Dim tempX As Integer = X(i)
        Dim tempY As Integer = Y(i)
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(2)
            X(i) = CInt(originX + xx(i) * scaleFactor)
            Y(i) = CInt(originY + yy(i) * scaleFactor)
            path.AddLine(tempX, tempY, X(i), Y(i))
            tempX = X(i)
            tempY = Y(i)
        Next i
        ' The final AddLine returns to the first vertex; CloseFigure is not called here.
        path.AddLine(tempX, tempY, X(BinaryResources.GetInt(1)), Y(BinaryResources.GetInt(1)))

    End Sub

    ''' <summary>
    ''' 2025.05.20: generates slab section path with separate horizontal and vertical scales
    ''' </summary>
    Public Sub GeneratePath_SlabSectionDistortedSlace(ByRef path As Drawing2D.GraphicsPath,
                                        ByRef section As SectionModule.ConcreteSection,
                                        ByRef angle As Double,
                                        ByRef originX As Integer,
                                        ByRef originY As Integer,
                                        ByRef scaleX As Double,
                                        ByRef scaleY As Double, ByRef units As ProjectInfoHelper.ProjectInfo2)
        '2016.11.23
        Dim X() As Integer, Y() As Integer, i As Integer
        ' Builds the same rectangle as GeneratePath_SlabSection but scales x by scaleX and y by
        ' scaleY. Rotation happens before scaling, so a rotated rectangle is stretched along the
        ' screen axes rather than along its own edges.
        ReDim X(BinaryResources.GetInt(15) - 1)
        ReDim Y(BinaryResources.GetInt(15) - 1)

        Dim m_ZOOM_mcm As Double = BinaryResources.GetDouble(95)
        If units.UnitSystem >= BinaryResources.GetInt(3) Then
            m_ZOOM_mcm = units.Scale
        End If
        Dim m_Zoom As Double = scaleX / m_ZOOM_mcm

        Dim m_Angle As Double
        Dim xx(), yy() As Double
        ReDim xx(BinaryResources.GetInt(15) - 1), yy(BinaryResources.GetInt(15) - 1)

        'x-points 2021-04-13
        xx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.Height
        xx(BinaryResources.GetInt(0)) = BinaryResources.GetDouble(17) * section.Height
        xx(BinaryResources.GetInt(3)) = xx(BinaryResources.GetInt(0))
        xx(BinaryResources.GetInt(2)) = xx(BinaryResources.GetInt(1))

        'y-points 2021-04-13
        yy(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(392) * section.FlangeWidth
        yy(BinaryResources.GetInt(0)) = yy(BinaryResources.GetInt(1))
        yy(BinaryResources.GetInt(3)) = BinaryResources.GetDouble(17) * section.FlangeWidth
        yy(BinaryResources.GetInt(2)) = yy(BinaryResources.GetInt(3))


        If angle <> BinaryResources.GetDouble(8) Then
            m_Angle = angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            GeometryHelpers.Rotate_CoordinatesMult(xx, yy, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), m_Angle)
        End If

        i = BinaryResources.GetInt(1)

        ' X and Y are scaled independently, so unequal scales change the drawn aspect ratio.
        X(i) = CInt(originX + xx(i) * scaleX)
        Y(i) = CInt(originY + yy(i) * scaleY)

        Dim width As Integer = CInt(section.FlangeWidth * scaleX)
        Dim height As Integer = CInt(section.Height * scaleY)
        Dim tempX As Integer = X(i)
        Dim tempY As Integer = Y(i)
        For i = BinaryResources.GetInt(0) To BinaryResources.GetInt(2)
            X(i) = CInt(originX + xx(i) * scaleX)
            Y(i) = CInt(originY + yy(i) * scaleY)
            path.AddLine(tempX, tempY, X(i), Y(i))
            tempX = X(i)
            tempY = Y(i)
        Next i
        path.AddLine(tempX, tempY, X(BinaryResources.GetInt(1)), Y(BinaryResources.GetInt(1)))

    End Sub

#End Region


#Region "Drawstuff"
    ''' <summary>
    ''' Fills one bar as a circle whose pixel radius comes from bar diameter times scale divided by
    ''' GetDouble(11).
    ''' </summary>
    Public Sub Draw_Rebar(ByRef canvas As Graphics,
                          ByRef bar As Rebar,
                          ByRef centerX As Integer,
                          ByRef centerY As Integer,
                          ByRef scaleFactor As Double,
                          ByRef fillColor As Color)
        '2015.10.29
        Dim m_R As Integer = CInt(bar.Diameter * scaleFactor / BinaryResources.GetDouble(11))
        Dim m_Brush As New SolidBrush(fillColor)
        ' The bounding box is offset by m_R from the centre and is GetInt(3)*m_R on each side. A
        ' radius that rounds below GetInt(0) draws nothing.
        If m_R >= BinaryResources.GetInt(0) Then canvas.FillEllipse(m_Brush, centerX - m_R, centerY - m_R, BinaryResources.GetInt(3) * m_R, BinaryResources.GetInt(3) * m_R)
        m_Brush.Dispose()
    End Sub

    ''' <summary>
    ''' Does the same as the overload above, and also returns the drawn circle in path.
    ''' </summary>
    Public Sub Draw_Rebar(ByRef canvas As Graphics,
                          ByRef bar As Rebar,
                          ByRef centerX As Integer,
                          ByRef centerY As Integer,
                          ByRef scaleFactor As Double,
                          ByRef fillColor As Color, ByRef path As Drawing2D.GraphicsPath)
        '2016.12.20
        Dim m_R As Integer = CInt(bar.Diameter * scaleFactor / BinaryResources.GetDouble(11))
        Dim m_Brush As New SolidBrush(fillColor)
        ' The reset means the path holds only this bar's circle after the call, or nothing when
        ' the radius check fails.
        path.Reset()
        If m_R >= BinaryResources.GetInt(0) Then
            canvas.FillEllipse(m_Brush, centerX - m_R, centerY - m_R, BinaryResources.GetInt(3) * m_R, BinaryResources.GetInt(3) * m_R)
            path.AddEllipse(centerX - m_R, centerY - m_R, BinaryResources.GetInt(3) * m_R, BinaryResources.GetInt(3) * m_R)
            path.CloseFigure()
        End If
        m_Brush.Dispose()
    End Sub

#End Region

#Region "More Calculations"
    '2016.10.24
    Public Sub CONC_COL_DetRebarXY(ByRef xCoords() As Double,
                                   ByRef yCoords() As Double,
                                    ByVal count As Integer,
                                    ByVal radius As Double)
        ' Places count points evenly on a circle of the given radius, with a fixed angular step
        ' between neighbours.
        Dim m_Angle As Double = BinaryResources.GetDouble(397) / count
        Dim i As Integer

        ' ReDim replaces the caller's arrays, because they are passed ByRef.
        ReDim xCoords(0 To count - BinaryResources.GetInt(0))
        ReDim yCoords(0 To count - BinaryResources.GetInt(0))

        ' Sin goes to x and Cos to y, so the angle is measured from the y axis.
        For i = BinaryResources.GetInt(1) To count - BinaryResources.GetInt(0)
            yCoords(i) = radius * Cos(m_Angle * i)
            xCoords(i) = radius * Sin(m_Angle * i)
        Next i

    End Sub

    Public Function CIRCOL_Aseg(ByRef theta As Double, ByRef radius As Double) As Double
        ' Uses radius squared times (theta minus sin theta cos theta). At theta 0 the bracket is
        ' 0, and at theta pi/2 the product term vanishes, leaving radius squared times pi/2 over
        ' GetDouble(15).
        CIRCOL_Aseg = radius * radius * (theta - Sin(theta) * Cos(theta)) / BinaryResources.GetDouble(15)
    End Function

    Public Function CIRCOL_Qo(ByRef theta As Double, ByRef radius As Double) As Double
        CIRCOL_Qo = radius ^ BinaryResources.GetDouble(43) * Sin(theta) ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95)
    End Function

    ''' <summary>
    ''' The result grows with radius to the power GetDouble(15) and with the term
    ''' GetDouble(15)*theta minus Sin(theta).
    ''' </summary>
    Public Function CIRCOL_Io(ByRef theta As Double, ByRef radius As Double) As Double
        CIRCOL_Io = radius ^ BinaryResources.GetDouble(15) * (BinaryResources.GetDouble(15) * theta - Sin(theta)) / BinaryResources.GetDouble(2848)
    End Function

    Public Function CIRCOL_Xave(ByRef theta As Double, ByRef radius As Double) As Double
        Dim m_As As Double = CIRCOL_Aseg(theta, radius)
        ' The numerator and divisor match CIRCOL_Qo, so this equals CIRCOL_Qo divided by
        ' CIRCOL_Aseg, a first moment over area. At theta 0 the area is zero and the quotient is
        ' not finite.
        CIRCOL_Xave = radius ^ BinaryResources.GetDouble(43) * Sin(theta) ^ BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(95) * m_As)
    End Function


    ''' <summary>
    ''' Sets one linear strain profile over the bars, adds the bar forces and a concrete block
    ''' force, and writes the total force to axialForce and the moment about m_Yw to moment through
    ''' the ByRef arguments.
    ''' </summary>
    Public Function CIRCOL_FindEB(ByRef coords() As Double,
                                  ByRef otherCoords() As Double,
                                  ByRef areas() As Double,
                                  ByRef diameter As Double,
                                  ByRef yieldStrength As Double,
                                  ByRef concreteStrength As Double,
                                  ByRef steelModulus As Double,
                                  ByRef strainRatio As Double,
                                  ByRef axialForce As Double,
                                  ByRef moment As Double) As Double

        ' m_PointsN is the yield strain, yield strength over steel modulus; bar strains are later
        ' clamped to plus or minus this value.
        Dim m_PointsN As Double = yieldStrength / steelModulus
        Dim m_TOL As Double = BinaryResources.GetDouble(1841)
        Dim m_Y1 As Double
        Dim m_X1 As Double
        Dim m_MinY As Double

        Dim j As Integer
        Dim m_Et(), m_St() As Double, m_Qw, m_Qp, m_Yw As Double
        Dim m_N As Integer, m_Dw, m_Ew, m_AsegW, m_XaveW, m_Ex, m_Teta As Double

        ' Only the lowest bar coordinate is needed; it anchors the strain profile below.
        m_MinY = coords(BinaryResources.GetInt(1))
        m_N = coords.GetUpperBound(BinaryResources.GetInt(1))
        ReDim m_Et(0 To m_N)
        ReDim m_St(0 To m_N)


        For j = BinaryResources.GetInt(1) To m_N
            If coords(j) < m_MinY Then
                m_MinY = coords(j)
            End If
        Next j

        ' The slope and offset make the strain equal m_TOL at coordinate diameter/GetDouble(11)
        ' and exactly minus the yield strain at the lowest bar. The strain is (c - d/k)*m_Y1 +
        ' m_TOL, so c = -|m_MinY| gives -(m_TOL + m_PointsN) + m_TOL.
        m_Y1 = (m_TOL + m_PointsN) / (diameter / BinaryResources.GetDouble(11) + Math.Abs(m_MinY))
        m_X1 = diameter / BinaryResources.GetDouble(11) - m_TOL / m_Y1

        For j = BinaryResources.GetInt(1) To m_N
            m_Et(j) = (coords(j) - m_X1) * m_Y1
            ' A negative strain beyond yield is clamped to minus the yield strain, and a positive
            ' one on the next line to plus the yield strain, giving an elastic, perfectly plastic
            ' bar.
            If m_Et(j) < BinaryResources.GetDouble(8) And m_Et(j) < -m_PointsN Then m_Et(j) = -m_PointsN
            If m_Et(j) > BinaryResources.GetDouble(8) And m_Et(j) > m_PointsN Then m_Et(j) = m_PointsN

            ' Bar force is area times strain times modulus, with the sign of the strain kept.
            m_St(j) = areas(j) * m_Et(j) * steelModulus
        Next j

        'Web-controlled Block Plastic Stress Limit Equilibrium
        m_Dw = BinaryResources.GetDouble(251)
        ' m_Ew scales the distance from the m_X1 offset to the reference fibre by m_Dw, and m_Yw
        ' is the coordinate of the block's inner edge.
        m_Ew = -m_X1 + diameter / BinaryResources.GetDouble(11)
        m_Ew *= m_Dw
        m_Yw = diameter / BinaryResources.GetDouble(11) - m_Ew
        ' Acos returns NaN when its argument falls outside -1..1, and that NaN then carries into
        ' both outputs.
        m_Teta = Acos(m_Yw / (BinaryResources.GetDouble(17) * diameter))

        m_AsegW = CIRCOL_Aseg(m_Teta, diameter)
        m_XaveW = CIRCOL_Xave(m_Teta, diameter)
        ' The concrete force is the segment area times the concrete strength times GetDouble(251).
        m_Ex = BinaryResources.GetDouble(251) * m_AsegW * concreteStrength

        ' m_Qw and m_Qp start at the Double default of zero, so the sums need no explicit reset.
        For j = BinaryResources.GetInt(1) To m_N
            m_Qw += m_St(j)
        Next j
        m_Qw += m_Ex
        axialForce = m_Qw

        For j = BinaryResources.GetInt(1) To m_N
            m_Qp += m_St(j) * (coords(j) - m_Yw)
        Next j
        ' The concrete force acts at the segment centroid, so its lever arm is m_XaveW minus m_Yw.
        m_Qp += m_Ex * (m_XaveW - m_Yw)
        moment = m_Qp

        ' The returned value is the moment divided by GetDouble(17)*diameter; CIRCOL_Mult uses
        ' only the ByRef outputs.
        CIRCOL_FindEB = m_Qp / (BinaryResources.GetDouble(17) * diameter)

    End Function


    ''' <summary>
    ''' Returns a moment capacity for a circular section with one ring of equal bars taken from the
    ''' first top layer. It is zero when the axial load exceeds the CIRCOL_Pn capacity.
    ''' </summary>
    Public Function CIRCOL_Mult(ByRef section As SectionModule.ConcreteSection,
                                ByVal matIndex As Integer,
                                ByVal axialLoad As Double,
                                ByVal useCoreArea As Boolean,
                                ByVal extraStress As Double,
                                ByVal extraArea As Double,
                                ByRef steelModulus As Double, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
        ' The bar count comes from Position2 of the first top layer, converted to Integer.
        Dim m_X(), m_Y(), m_R() As Double, m_ReinforcementN As Integer = CInt(section.RStop(BinaryResources.GetInt(1)).Position2)
        Dim j As Integer, m_Mw As Double = BinaryResources.GetDouble(8), m_EcYield As Double = BinaryResources.GetDouble(624), m_Zoom As Double = BinaryResources.GetDouble(2)
        Dim m_Rneutral, m_RI, m_DI As Double, m_Pu, m_Mu, m_EsRatio As Double

        m_EcYield = steelModulus
        ' m_RI is the height less the cover on both sides, m_DI the ring radius from it, and
        ' m_Rneutral adds one bar diameter and is passed to CIRCOL_Pn as the core diameter.
        m_RI = section.Height - BinaryResources.GetDouble(11) * section.RStop(BinaryResources.GetInt(1)).CentreCoord
        m_DI = m_RI / BinaryResources.GetDouble(11)
        m_Rneutral = m_RI + section.RStop(BinaryResources.GetInt(1)).Bar.Diameter
        ' A cover that leaves m_DI below GetDouble(8) skips the whole calculation, and the
        ' function returns m_Mw at its initial value times m_MX.
        If m_DI >= BinaryResources.GetDouble(8) Then

            '___0.attempt detereining points on the rebar layer____________________________


            ReDim m_X(0 To m_ReinforcementN - BinaryResources.GetInt(0))
            ReDim m_Y(0 To m_ReinforcementN - BinaryResources.GetInt(0))
            ReDim m_R(0 To m_ReinforcementN - BinaryResources.GetInt(0))

            ' Every bar gets the same steel area as the first top layer's bar.
            For j = BinaryResources.GetInt(1) To m_ReinforcementN - BinaryResources.GetInt(0)
                m_R(j) = section.RStop(BinaryResources.GetInt(1)).Bar.SteelArea
            Next j

            ' Bar coordinates come back in m_X and m_Y. m_X is the sine coordinate, and it is
            ' passed as coords to the strain routines.
            CONC_COL_DetRebarXY(m_X, m_Y, m_ReinforcementN, m_DI)

            '___7.determine maxima and neutral axis depth_________________________________
            If useCoreArea = True Then m_Zoom = BinaryResources.GetDouble(234)
            ' The capacity factor m_Zoom changes when the core area is used, matching the
            ' coefficient switch inside CIRCOL_Pn.
            Dim m_Pnc As Double = m_Zoom * CIRCOL_Pn(m_R, section.Height, m_Rneutral, BinaryResources.GetDouble(83), useCoreArea, section.SteelYieldStrength, section.ConcreteStrength, extraStress, extraArea, units)

            ' A load above the axial capacity ends the calculation with a zero moment.
            If axialLoad > m_Pnc Then
                m_Mw = BinaryResources.GetDouble(8)
            Else
                m_EsRatio = m_EcYield / section.ElasticModulus
                ' The return value of CIRCOL_FindEB is discarded; only m_Pu and m_Mu receive its
                ' ByRef results.
                CIRCOL_FindEB(m_X, m_Y, m_R, m_RI, section.SteelYieldStrength, section.ConcreteStrength, m_EcYield, m_EsRatio, m_Pu, m_Mu)
                ' Only an axial load equal to GetDouble(8) produces a moment from CIRCOL_Mo. For
                ' other loads below capacity m_Mw keeps its initial value.
                If axialLoad = BinaryResources.GetDouble(8) Then m_Mw = CDbl(CIRCOL_Mo(m_X, m_Y, m_R, m_Rneutral, section.SteelYieldStrength, section.ConcreteStrength, m_EcYield, section.ElasticModulus, matIndex, units))

            End If

        End If

        Dim m_MX As Double = BinaryResources.GetDouble(247)
        Return m_Mw * m_MX
    End Function

    ''' <summary>
    ''' Axial capacity is concrete strength times net concrete area, plus steel strength times bar
    ''' area, plus the extra stress-area term. The sum is then multiplied by
    ''' units.Height*units.Width.
    ''' </summary>
    Public Function CIRCOL_Pn(ByVal areas() As Double,
                        ByVal grossDiameter As Double,
                        ByVal coreDiameter As Double,
                        ByVal axialFactor As Double,
                        ByVal useCoreArea As Boolean,
                        ByVal steelStrength As Double,
                        ByVal concreteStrength As Double,
                        ByVal extraStress As Double,
                        ByVal extraArea As Double, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double

        Dim m_Ac As Double
        Dim m_Zoom As Double = BinaryResources.GetDouble(155)

        Dim m_As, m_Etc As Double
        Dim j As Integer

        ' Bar areas are summed from index GetInt(1) upward, so any element below that index is
        ' ignored.
        For j = BinaryResources.GetInt(1) To areas.GetUpperBound(BinaryResources.GetInt(1))
            m_As += areas(j)
        Next j

        ' Using the core diameter also switches the concrete coefficient to GetDouble(251). In
        ' both cases the bar area is taken out of the concrete area.
        If useCoreArea = True Then
            m_Ac = BinaryResources.GetDouble(10) * coreDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
            m_Ac -= m_As
            m_Zoom = BinaryResources.GetDouble(251)
        Else
            m_Ac = BinaryResources.GetDouble(10) * grossDiameter ^ BinaryResources.GetDouble(11) / BinaryResources.GetDouble(15)
            m_Ac -= m_As
        End If

        m_Etc = units.Height * units.Width
        Return (m_Zoom * concreteStrength * m_Ac + steelStrength * m_As + axialFactor * extraStress * extraArea) * m_Etc

    End Function

    'units 2020.02.11
    Public Function CIRCOL_Mo(ByRef coords() As Double,
                              ByRef otherCoords() As Double,
                              ByRef areas() As Double,
                              ByRef diameter As Double,
                              ByRef yieldStrength As Double,
                              ByRef concreteStrength As Double,
                              ByVal steelModulus As Double,
                              ByRef concreteModulus As Double,
                              ByVal matIndex As Integer, ByRef units As ProjectInfoHelper.ProjectInfo2) As Object
        Dim m_Es As Double
        ' Searches the strain at the reference fibre upward until the compression forces balance
        ' the tension forces, and returns the moment from the last step that was still short of
        ' balance, divided by units.Scale.
        Dim N As Integer = coords.GetUpperBound(BinaryResources.GetInt(1))
        m_Es = coords(BinaryResources.GetInt(1))
        Dim m_MaxY As Double = coords(BinaryResources.GetInt(1))
        Dim j As Integer
        For j = BinaryResources.GetInt(1) To N
            If coords(j) < m_Es Then
                m_Es = coords(j)
            End If
            If coords(j) > m_MaxY Then
                m_MaxY = coords(j)
            End If
        Next j
        Dim m_T, m_DX, m_Xi, m_Yr, m_EcY, m_Ey As Double
        Dim m_Fsi(), m_Ei() As Double, m_RA2, m_Mi, m_CM As Double


        ' m_Ey is minus the yield strain; the lowest bar is always given this strain in each
        ' trial.
        m_Ey = -yieldStrength / steelModulus
        m_EcY = BinaryResources.GetDouble(1841)
        m_Yr = BinaryResources.GetDouble(8)
        ReDim m_Fsi(0 To N)
        ReDim m_Ei(0 To N)

        ' m_RA2 is the modular ratio; bars with positive strain use m_RA2 minus GetDouble(9) to
        ' allow for the concrete they replace.
        m_RA2 = steelModulus / concreteModulus
        Dim m_B1 As Double = CONC_B1(concreteStrength, matIndex)

        ' Each step fixes the strain m_Yr at coordinate diameter/GetDouble(11) and rebuilds the
        ' linear profile from it.
        For m_Yr = BinaryResources.GetDouble(426) To m_EcY Step BinaryResources.GetDouble(817)
            ' m_DX is the strain gradient. For example, m_Yr 0.001, m_Ey -0.003 and a span of 200
            ' give 0.004/200 = 0.00002.
            m_DX = (m_Yr - m_Ey) / (diameter / BinaryResources.GetDouble(11) - m_Es)
            ' m_T is the distance from the reference fibre to zero strain, 0.001/0.00002 = 50 in
            ' that example, and m_Xi is the neutral-axis coordinate.
            m_T = m_Yr / m_DX
            m_Xi = diameter / BinaryResources.GetDouble(11) - m_T
            Dim m_CqIJ As Double = BinaryResources.GetDouble(8)
            Dim m_CqFJ As Double = BinaryResources.GetDouble(8)
            Dim m_Ac As Double = BinaryResources.GetDouble(8)

            For j = BinaryResources.GetInt(1) To N
                ' The lowest bar gets m_Ey exactly, and a bar at the reference fibre would get
                ' m_Yr.
                m_Ei(j) = m_Ey + m_DX * (coords(j) - m_Es)
                ' Negative-strain bars are clamped at m_Ey and add their force magnitude to
                ' m_CqIJ; positive-strain bars are clamped at the same magnitude and add to
                ' m_CqFJ.
                If m_Ei(j) <= BinaryResources.GetDouble(8) Then
                    If Math.Abs(m_Ei(j)) > Math.Abs(m_Ey) Then
                        m_Ei(j) = m_Ey
                    End If
                    m_Fsi(j) = m_Ei(j) * steelModulus * areas(j) * units.Height * units.Width
                    m_CqIJ += Math.Abs(m_Fsi(j))
                Else
                    If Math.Abs(m_Ei(j)) > Math.Abs(m_Ey) Then
                        m_Ei(j) = Math.Abs(m_Ey)
                    End If
                    m_Fsi(j) = m_Ei(j) * steelModulus * areas(j) * (m_RA2 - BinaryResources.GetDouble(9)) * units.Height * units.Width
                    m_CqFJ += m_Fsi(j)
                End If
            Next j

            ' The block depth is m_Xi scaled by the CONC_B1 factor and gives the segment
            ' half-angle; Acos returns NaN outside -1..1.
            Dim m_Teta As Double = Math.Acos(m_B1 * m_Xi / (BinaryResources.GetDouble(17) * diameter))
            Dim m_As As Double = CIRCOL_Aseg(m_Teta, diameter)
            Dim m_Xave As Double = CIRCOL_Xave(m_Teta, diameter)
            ' The concrete force is scaled by m_Yr/m_EcY, so it reaches its full value only at the
            ' last trial strain.
            m_Ac = BinaryResources.GetDouble(251) * m_As * m_Yr / m_EcY

            ' Moments are taken about the neutral axis m_Xi for both the bars and the concrete.
            For j = BinaryResources.GetInt(1) To N
                m_CM += m_Fsi(j) * (coords(j) - m_Xi)
            Next j

            m_CM += (m_Xave - m_Xi) * m_Ac

            ' At balance the previous step's moment is returned. If balance occurs on the first
            ' step, m_Mi is still zero.
            If m_Ac + m_CqFJ >= m_CqIJ Then
                m_CM = m_Mi
                Exit For
            Else
                m_Mi = m_CM
                m_CM = BinaryResources.GetDouble(8)
            End If

        Next m_Yr
        ' If the loop ends without balance, m_CM holds zero after the last reset, so the result is
        ' zero.
        m_CM /= units.Scale
        Return m_CM
    End Function


    ''' <summary>
    ''' Runs CIRCOL_Mult on a converted copy of the section and converts the moment back when a
    ''' non-base unit system is given. It returns zero for a converted axial load above m_MinLoad.
    ''' </summary>
    Public Function CIRCOL_MultCONV(ByRef section As SectionModule.ConcreteSection,
                     ByVal axialLoad As Double,
                     ByVal unitSystem As Integer,
                     ByVal useCoreArea As Boolean,
                     ByVal extraStress As Double,
                     ByVal extraArea As Double,
                     ByRef concreteMaterials() As MaterialRoutines.Material,
                     ByRef rebarMaterials() As MaterialRoutines.Material, ByRef units As ProjectInfoHelper.ProjectInfo2) As Double
        Dim m_Geo As SectionModule.ConcreteSection, m_EY, m_Emy As Double
        Dim m_Context As ProjectInfoHelper.ProjectInfo2, m_TempM As Double, m_MinLoad As Double
        Dim m_Conv As UnitConversions.UnitConversion

        ' m_Geo, not section, receives ModifyUnits and is passed on, so the conversion acts on
        ' m_Geo.
        m_Geo = New SectionModule.ConcreteSection(BinaryResources.GetInt(1))
        m_EY = rebarMaterials(section.RebarMatIndex).ElasticModulus
        m_Emy = extraStress
        section.Copy(m_Geo)
        m_TempM = axialLoad '2020-02-14
        ' The same condition guards the use of m_Conv further down, so m_Conv is always set before
        ' it is read.
        If unitSystem >= BinaryResources.GetInt(3) Then
            m_Conv = UnitConversions.DetermineUnitConvertor(UnitConversions.MaterialTable(unitSystem - BinaryResources.GetInt(0)), UnitConversions.MaterialTable(BinaryResources.GetInt(1)))
            m_Geo.ModifyUnits(m_Conv, BinaryResources.GetInt(1) <> 0)
            m_EY *= m_Conv.E
            ' The extra stress passed on is replaced by the converted section's steel yield
            ' strength.
            axialLoad *= m_Conv.PoissonRatio
            m_Emy = m_Geo.SteelYieldStrength
        End If
        ' A freshly reset ProjectInfo2 is passed to CIRCOL_Mult in place of the caller's units.
        ProjectInfoHelper.ResetProjectInfo(m_Context, BinaryResources.GetInt(0))

        '02-04-16
        If axialLoad > m_MinLoad Then
            ' m_MinLoad is never assigned, so it holds the Double default of zero, and any
            ' positive converted load returns zero.
            CIRCOL_MultCONV = BinaryResources.GetDouble(8)
        Else
            ' CIRCOL_Mult receives the axial load as passed in (m_TempM), not the converted value.
            CIRCOL_MultCONV = CIRCOL_Mult(m_Geo, BinaryResources.GetInt(0), m_TempM, useCoreArea, m_Emy, extraArea, m_EY, m_Context)
            If unitSystem >= BinaryResources.GetInt(3) Then
                ' Dividing by m_Conv.Moment, scaled by GetDouble(9), returns the moment in the
                ' caller's unit system.
                CIRCOL_MultCONV *= BinaryResources.GetDouble(9) / m_Conv.Moment
            End If
        End If

    End Function
#End Region

End Module
