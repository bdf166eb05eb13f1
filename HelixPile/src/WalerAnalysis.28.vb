Imports HelixPile.ObbeNia

Partial Friend Module WalerAnalysis

    Partial Public Class Waler

        ''' <summary>
        ''' Draws one joint symbol on g at ccVt and returns the outline paths it built. Points are
        ''' placed in model space with themA_deg, which is called with an angle (Teta or Teta
        ''' shifted by a resource angle) and a distance. getDeepScreenCoord then maps each point to
        ''' screen space. xsign multiplies the along-Teta distances, so its sign chooses the side of
        ''' ccVt. s.Type selects one of five shapes; any other type draws nothing and returns an
        ''' empty list.
        ''' </summary>
        Public Function drawSingleJoint(ByVal g As Graphics, ByRef ccVt As sVertexType,
    ByVal Teta As Double, ByVal xsign As Integer, ByVal ysign As Integer,
    ByRef rsp As BeamJackModule.JackBeam, ByRef s As BeamJackModule.JointDimensions, ByRef dm As BeamJackModule.JackBeam, ByVal padLength As Double, ByVal offsetFromPerimeter As Double,
    ByRef tmpUpr2 As GraphDrawing2.GraphSettings, ByRef PresetPaths As ProjectInfoHelper.ProjectInfo2
    ) As List(Of Drawing2D.GraphicsPath)

            ' Collects the outline paths handed back to the caller. Each handled case adds exactly
            ' one path, except that case 0 can return early with the list still empty.
            Dim drawingPaths As New List(Of Drawing2D.GraphicsPath)
            '-----------DRAWING--------------------------'
            'joint
            Dim bb0 As Brush
            ' ysign picks both the fill colour and the beam section: 1 gives red with JackBeamB, 2
            ' gives yellow with JackBeamA, 3 gives orange with SecondaryBeam, and any other value
            ' gives yellow with PrimaryBeam. The chosen section supplies the depth and flange
            ' thickness used below.
            Dim bvb As SteelBeamXml.SteelBeamSection
            Select Case ysign
                Case 1
                    bb0 = Brushes.Red
                    bvb = dm.JackBeamB
                Case 2
                    bb0 = Brushes.Yellow
                    bvb = dm.JackBeamA
                Case 3
                    bb0 = Brushes.Orange
                    bvb = dm.SecondaryBeam
                Case Else
                    bb0 = Brushes.Yellow
                    bvb = dm.PrimaryBeam
            End Select
            ' The graph's X scale is used as a plain multiplier that turns model sizes into the
            ' screen radii of the circles drawn below.
            Dim nuperConnStiffnerDEPTH As Double = tmpUpr2.XScale
            ' These are the joint's three lengths, used as offsets along Teta.
            Dim tmpT As Double = s.Linner
            Dim tmpB As Double = s.LbaseFlange
            Dim tmpE As Double = s.Louter
            ' rr is the pin circle radius. It is added directly to screen coordinates, so it is a
            ' screen size: with XScale 2, Dpin 0.05 and Span 10, rr is 1 and the circle is 2 units
            ' wide.
            Dim rr As Double = nuperConnStiffnerDEPTH * s.Dpin * PresetPaths.Span
            ' Section depth and flange thickness are scaled by Span so they can be used as
            ' model-space distances in themA_deg.
            Dim ssd As Double = bvb.D * PresetPaths.Span
            Dim aap As Double = bvb.tf * PresetPaths.Span
            Select Case s.Type
                Case 0
                    ' hyL is the start joint width. Scaled by XScale, it becomes the screen radius
                    ' of the larger circle drawn around the joint centre.
                    Dim hyL As Double = dm.StartJoint.Width
                    Dim BracingMemberDepth As Double = nuperConnStiffnerDEPTH * hyL
                    Dim LowFlange As Double = tmpB
                    Dim UppFlange As Double = tmpE
                    ' For this beam role the flange lengths are clamped to the secondary member's
                    ' length, testing tmpT, then tmpB, then tmpE, so only the first limit that the
                    ' length falls short of applies. Example: with tmpT 1, tmpB 2, tmpE 3 and
                    ' SecondaryLength 1.5, both flanges become 1; with SecondaryLength 2.5, the
                    ' upper flange becomes 2.
                    If ysign = BinaryResources.GetInt(2) Then
                        If dm.SecondaryLength < tmpT Then
                            ' The member is shorter than the inner length, so nothing is drawn and
                            ' the empty list is returned.
                            Return drawingPaths
                        ElseIf dm.SecondaryLength < tmpB Then
                            UppFlange = tmpT
                            LowFlange = tmpT
                        ElseIf dm.SecondaryLength < tmpE Then
                            UppFlange = tmpB
                        End If
                    End If
                    ' padr is the point reached from ccVt by moving the section depth in the
                    ' shifted direction; the flange nodes are measured from it.
                    Dim padr As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd)

                    Dim Nodes1ScreenCoord As sVertexType = getDeepScreenCoord(ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd), padLength, offsetFromPerimeter, tmpUpr2)
                    ' padCor2 and padCor3 sit hyL before and after padr on the same ray, so
                    ' together they bracket it symmetrically.
                    Dim padCor2 As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd - hyL)
                    Dim padCor3 As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd + hyL)
                    Dim NODE1ScreenCoord As sVertexType = getDeepScreenCoord(padCor2, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE2ScreenCoord As sVertexType = getDeepScreenCoord(padCor3, padLength, offsetFromPerimeter, tmpUpr2)
                    ' The thickness-side nodes are reached by stepping aap along Teta minus the
                    ' resource angle, from the corresponding outline node.
                    Dim NODE3ScreenCoord As sVertexType = getDeepScreenCoord(padCor2.themA_deg(Teta - BinaryResources.GetDouble(198), aap), padLength, offsetFromPerimeter, tmpUpr2)
                    ' The web node lies tmpT along Teta from padCor2, on the side chosen by xsign.
                    Dim webNode As sVertexType = padCor2.themA_deg(Teta, xsign * tmpT)
                    Dim NODE4ScreenCoord As sVertexType = getDeepScreenCoord(webNode, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE5ScreenCoord As sVertexType = getDeepScreenCoord(webNode.themA_deg(Teta - BinaryResources.GetDouble(198), aap), padLength, offsetFromPerimeter, tmpUpr2)
                    ' The flange nodes use the possibly clamped flange lengths, measured from
                    ' padr.
                    Dim lowFlangeNode As sVertexType = padr.themA_deg(Teta, xsign * LowFlange)
                    Dim uppFlangeNode As sVertexType = padr.themA_deg(Teta, xsign * UppFlange)
                    Dim NODE6ScreenCoord As sVertexType = getDeepScreenCoord(lowFlangeNode, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE7ScreenCoord As sVertexType = getDeepScreenCoord(uppFlangeNode, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE8ScreenCoord As sVertexType = getDeepScreenCoord(lowFlangeNode.themA_deg(Teta - BinaryResources.GetDouble(198), aap), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE9ScreenCoord As sVertexType = getDeepScreenCoord(uppFlangeNode.themA_deg(Teta - BinaryResources.GetDouble(198), aap), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE10ScreenCoord As sVertexType = getDeepScreenCoord(padCor3.themA_deg(Teta, xsign * UppFlange), padLength, offsetFromPerimeter, tmpUpr2)

                    ' This square rectangle is centred on the joint point with half-side
                    ' BracingMemberDepth, so the ellipses drawn in it are circles.
                    Dim drawingRecfangle1 As New RectangleF(CSng(Nodes1ScreenCoord.X - BracingMemberDepth), CSng(Nodes1ScreenCoord.Y - BracingMemberDepth), CSng(BracingMemberDepth * 2), CSng(BracingMemberDepth * 2))
                    Dim drawingPath1 As New Drawing2D.GraphicsPath()
                    ' Successive AddLine calls extend the same open figure, so GDI+ joins each
                    ' segment's start to the previous end. The outline runs NODE1, 3, 5, then 8,
                    ' 9, then 10, 2.
                    drawingPath1.AddLine(New PointF(NODE1ScreenCoord.X, NODE1ScreenCoord.Y), New PointF(NODE3ScreenCoord.X, NODE3ScreenCoord.Y))
                    drawingPath1.AddLine(New PointF(NODE3ScreenCoord.X, NODE3ScreenCoord.Y), New PointF(NODE5ScreenCoord.X, NODE5ScreenCoord.Y))
                    drawingPath1.AddLine(New PointF(NODE8ScreenCoord.X, NODE8ScreenCoord.Y), New PointF(NODE9ScreenCoord.X, NODE9ScreenCoord.Y))
                    drawingPath1.AddLine(New PointF(NODE10ScreenCoord.X, NODE10ScreenCoord.Y), New PointF(NODE2ScreenCoord.X, NODE2ScreenCoord.Y))
                    ' This second path, the web line NODE1 to NODE4 joined to the flange segment
                    ' NODE6 to NODE7, is only stroked.
                    Dim fillDrawingPath1 As New Drawing2D.GraphicsPath
                    fillDrawingPath1.AddLine(New PointF(NODE1ScreenCoord.X, NODE1ScreenCoord.Y), New PointF(NODE4ScreenCoord.X, NODE4ScreenCoord.Y))
                    fillDrawingPath1.AddLine(New PointF(NODE6ScreenCoord.X, NODE6ScreenCoord.Y), New PointF(NODE7ScreenCoord.X, NODE7ScreenCoord.Y))
                    ' Drawing order sets the layering: the large circle first, then the plate over
                    ' it, then the grey pin circle last, so the pin stays on top.
                    g.FillEllipse(bb0, drawingRecfangle1)
                    g.DrawEllipse(Pens.Black, drawingRecfangle1)

                    g.FillPath(bb0, drawingPath1)
                    g.DrawPath(Pens.Black, drawingPath1)
                    g.DrawPath(Pens.Black, fillDrawingPath1)

                    ' The figure is closed only after it has been drawn. The returned path
                    ' therefore includes the closing segment back to NODE1, which the on-screen
                    ' outline does not show.
                    drawingPath1.CloseFigure()
                    drawingPaths.Add(drawingPath1)
                    ' The pin circle of radius rr shares its centre with the larger circle.
                    g.FillEllipse(Brushes.Gray, New RectangleF(CSng(Nodes1ScreenCoord.X - rr), CSng(Nodes1ScreenCoord.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    g.DrawEllipse(Pens.Black, New RectangleF(CSng(Nodes1ScreenCoord.X - rr), CSng(Nodes1ScreenCoord.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                Case 1
                    ' The pin is placed at half the section depth, while padCor lies at the full
                    ' depth and is the far end of the base line.
                    Dim padr As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd / 2)
                    Dim padCor As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd)
                    Dim pinNode As sVertexType = getDeepScreenCoord(padr, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim tmpLine1 As New sLineType(ccVt, padCor, TextDecoder.Decode("", 62136), TextDecoder.Decode("", 58240))
                    ' tmpLine3 and tmpLine4 are offset from tmpLine2, not from tmpLine1. Example:
                    ' with tmpB 2, tmpT 1, tmpE 3 and xsign 1, the lines sit at -2, -1 and +1 from
                    ' the base line.
                    Dim tmpLine2 As sLineType = tmpLine1.calcOffset(-tmpB * xsign) 'offset to innner flange
                    Dim tmpLine3 As sLineType = tmpLine2.calcOffset(tmpT * xsign) 'offset to web
                    Dim tmpLine4 As sLineType = tmpLine2.calcOffset(tmpE * xsign)
                    ' Two points on the outer line at resource-defined fractions of its length
                    ' form the narrowed end of the plate.
                    Dim Point11 As sVertexType = tmpLine4.getPointAtDistanceFraction(BinaryResources.GetDouble(430))
                    Dim Point12 As sVertexType = tmpLine4.getPointAtDistanceFraction(BinaryResources.GetDouble(431))
                    ' NODE1 takes the line's first vertex and NODE0 its second; the path begins at
                    ' NODE0.
                    Dim NODE1 As sVertexType = getDeepScreenCoord(tmpLine2.Vertices(0), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE0 As sVertexType = getDeepScreenCoord(tmpLine2.Vertices(1), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE2 As sVertexType = getDeepScreenCoord(tmpLine3.Vertices(0), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE3 As sVertexType = getDeepScreenCoord(tmpLine3.Vertices(1), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE4 As sVertexType = getDeepScreenCoord(Point11, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim NODE5 As sVertexType = getDeepScreenCoord(Point12, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim drawingPath1 As New Drawing2D.GraphicsPath()
                    ' The outline runs NODE0 to 1 on the inner line, jumps to the web line at
                    ' NODE2, goes out to the two outer points, returns to NODE3, and ends back at
                    ' NODE0.
                    drawingPath1.AddLine(New PointF(NODE0.X, NODE0.Y), New PointF(NODE1.X, NODE1.Y))
                    drawingPath1.AddLine(New PointF(NODE2.X, NODE2.Y), New PointF(NODE4.X, NODE4.Y))
                    drawingPath1.AddLine(New PointF(NODE5.X, NODE5.Y), New PointF(NODE3.X, NODE3.Y))
                    drawingPath1.AddLine(New PointF(NODE3.X, NODE3.Y), New PointF(NODE0.X, NODE0.Y))
                    g.FillPath(bb0, drawingPath1)
                    g.DrawPath(Pens.Black, drawingPath1)
                    ' The pin circle is drawn at the mid-depth point.
                    g.FillEllipse(Brushes.Gray, New RectangleF(CSng(pinNode.X - rr), CSng(pinNode.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    g.DrawEllipse(Pens.Black, New RectangleF(CSng(pinNode.X - rr), CSng(pinNode.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    drawingPaths.Add(drawingPath1)

                Case 2
                    ' Case 2 has two pins, placed PinOffset/2 either side of bndd along Teta. bndd
                    ' lies midway between bdr and bnd, which sit at depth ssd and ssd + hyL.
                    Dim tmpPinOffset As Double = s.PinOffset
                    Dim hyL As Double = dm.StartJoint.Width
                    Dim bdr As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd)
                    Dim bndd As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd + hyL / 2)
                    Dim bnd As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), ssd + hyL)
                    Dim revn1 As sVertexType = bndd.themA_deg(Teta, tmpPinOffset / 2)
                    Dim revn2 As sVertexType = bndd.themA_deg(Teta, -tmpPinOffset / 2)
                    Dim nlf1 As sVertexType = getDeepScreenCoord(revn1, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim nlf2 As sVertexType = getDeepScreenCoord(revn2, padLength, offsetFromPerimeter, tmpUpr2)


                    Dim bmn As sLineType : bmn = New sLineType(bdr, bnd, TextDecoder.Decode("", 62136), TextDecoder.Decode("", 58240))
                    ' bmn1 and bmn3 are offset from bmn2, not from bmn. Example: with tmpE 3, tmpT
                    ' 1, tmpB 2 and xsign 1, bmn2 is at 3, bmn1 at 2 and bmn3 at 1.
                    Dim bmn2 As sLineType = bmn.calcOffset(tmpE * xsign)
                    Dim bmn1 As sLineType = bmn2.calcOffset(-tmpT * xsign)
                    Dim bmn3 As sLineType = bmn2.calcOffset(-tmpB * xsign)
                    getDeepScreenCoord(bmn3.Vertices(0), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bbn3r As sVertexType = getDeepScreenCoord(bmn3.Vertices(1), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bbn1l As sVertexType = getDeepScreenCoord(bmn1.Vertices(0), padLength, offsetFromPerimeter, tmpUpr2)
                    getDeepScreenCoord(bmn1.Vertices(1), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bbn2l As sVertexType = getDeepScreenCoord(bmn2.Vertices(0), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bbn2r As sVertexType = getDeepScreenCoord(bmn2.Vertices(1), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim drawingPath1 As New Drawing2D.GraphicsPath()
                    ' The four corners run from the start to the end of bmn2, then to the end of
                    ' bmn3, then to the start of bmn1, and back to the start of bmn2.
                    drawingPath1.AddLine(New PointF(bbn2l.X, bbn2l.Y), New PointF(bbn2r.X, bbn2r.Y))
                    drawingPath1.AddLine(New PointF(bbn3r.X, bbn3r.Y), New PointF(bbn1l.X, bbn1l.Y))
                    drawingPath1.AddLine(New PointF(bbn1l.X, bbn1l.Y), New PointF(bbn2l.X, bbn2l.Y))
                    g.FillPath(bb0, drawingPath1)
                    g.DrawPath(Pens.Black, drawingPath1)
                    drawingPath1.CloseFigure()
                    drawingPaths.Add(drawingPath1)
                    ' Both pins get a grey circle of radius rr.
                    g.FillEllipse(Brushes.Gray, New RectangleF(CSng(nlf1.X - rr), CSng(nlf1.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    g.DrawEllipse(Pens.Black, New RectangleF(CSng(nlf1.X - rr), CSng(nlf1.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    g.FillEllipse(Brushes.Gray, New RectangleF(CSng(nlf2.X - rr), CSng(nlf2.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    g.DrawEllipse(Pens.Black, New RectangleF(CSng(nlf2.X - rr), CSng(nlf2.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                Case 4
                    Dim tmpPinOffset As Double = s.PinOffset
                    ' tmpd is the inner length less the pin offset. Example: with tmpT 3,
                    ' PinOffset 1 and tmpE 3, the along-Teta stations are -2, 1, 2 and 5, each
                    ' times xsign.
                    Dim tmpd As Double = tmpT - tmpPinOffset
                    Dim boxCorner As sVertexType = ccVt.themA_deg(Teta, -tmpd * xsign)
                    Dim ppnPin As sVertexType = ccVt.themA_deg(Teta, tmpPinOffset * xsign)
                    Dim ncr As sVertexType = ccVt.themA_deg(Teta, tmpd * xsign)
                    Dim ncr1 As sVertexType = ccVt.themA_deg(Teta, (tmpE + tmpd) * xsign)
                    ' The shifted-direction distances are also multiplied by -xsign, so flipping
                    ' xsign mirrors the box in both directions, not just along Teta.
                    Dim bnd As sVertexType = boxCorner.themA_deg(Teta + BinaryResources.GetDouble(198), -tmpB * xsign)
                    Dim bm1f1 As sVertexType = ppnPin.themA_deg(Teta + BinaryResources.GetDouble(198), -ssd * xsign)
                    Dim bnd2 As sVertexType = ncr.themA_deg(Teta + BinaryResources.GetDouble(198), -(ssd + tmpE) * xsign)
                    Dim bnd3 As sVertexType = ncr.themA_deg(Teta + BinaryResources.GetDouble(198), -tmpB * xsign)
                    Dim nkn As sVertexType = ncr1.themA_deg(Teta + BinaryResources.GetDouble(198), -ssd * xsign)
                    Dim boxCornerNode As sVertexType = getDeepScreenCoord(boxCorner, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim ppnPinNodr As sVertexType = getDeepScreenCoord(ppnPin, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bm1f1Node As sVertexType = getDeepScreenCoord(bm1f1, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bicn As sVertexType = getDeepScreenCoord(nkn, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bicn2 As sVertexType = getDeepScreenCoord(bnd2, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bicn3 As sVertexType = getDeepScreenCoord(bnd3, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bndNode As sVertexType = getDeepScreenCoord(bnd, padLength, offsetFromPerimeter, tmpUpr2)
                    Dim drawingPath1 As New Drawing2D.GraphicsPath()
                    ' The outline runs boxCorner to bnd, on to bnd3 and bnd2, then nkn and bm1f1,
                    ' then ppnPin and back to boxCorner.
                    drawingPath1.AddLine(New PointF(boxCornerNode.X, boxCornerNode.Y), New PointF(bndNode.X, bndNode.Y))
                    drawingPath1.AddLine(New PointF(bicn3.X, bicn3.Y), New PointF(bicn2.X, bicn2.Y))
                    drawingPath1.AddLine(New PointF(bicn.X, bicn.Y), New PointF(bm1f1Node.X, bm1f1Node.Y))
                    drawingPath1.AddLine(New PointF(ppnPinNodr.X, ppnPinNodr.Y), New PointF(boxCornerNode.X, boxCornerNode.Y))
                    g.FillPath(bb0, drawingPath1)
                    g.DrawPath(Pens.Black, drawingPath1)
                    drawingPath1.CloseFigure()
                    drawingPaths.Add(drawingPath1)

                    ' The pin sits s.Width from ccVt in the shifted direction. Unlike the box
                    ' corners, this distance is not multiplied by xsign.
                    Dim bc1If2 As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), s.Width)
                    Dim nltr11 As sVertexType = getDeepScreenCoord(bc1If2, padLength, offsetFromPerimeter, tmpUpr2)
                    g.FillEllipse(Brushes.Gray, New RectangleF(CSng(nltr11.X - rr), CSng(nltr11.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    g.DrawEllipse(Pens.Black, New RectangleF(CSng(nltr11.X - rr), CSng(nltr11.Y - rr), CSng(rr * 2), CSng(rr * 2)))

                Case 3
                    Dim tmpPinOffset As Double = s.PinOffset
                    ' hmb is the pin position at s.Width. The plate's base line runs from ccVt to
                    ' the point at tmpB in the same direction.
                    Dim hmb As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), s.Width)
                    Dim hmbnn As sVertexType = ccVt.themA_deg(Teta + BinaryResources.GetDouble(198), tmpB)
                    Dim bm As sLineType : bm = New sLineType(ccVt, hmbnn, TextDecoder.Decode("", 62136), TextDecoder.Decode("", 58240))
                    ' bm2 is shifted by -PinOffset on the xsign side, and bm4 lies tmpT further
                    ' from bm2. The plate is the band between these two lines.
                    Dim bm2 As sLineType = bm.calcOffset(-tmpPinOffset * xsign)
                    Dim bm4 As sLineType = bm2.calcOffset(tmpT * xsign)
                    Dim bm5node As sVertexType = getDeepScreenCoord(bm2.Vertices(0), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bm4node As sVertexType = getDeepScreenCoord(bm2.Vertices(1), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bm6node As sVertexType = getDeepScreenCoord(bm4.Vertices(0), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim bm7node As sVertexType = getDeepScreenCoord(bm4.Vertices(1), padLength, offsetFromPerimeter, tmpUpr2)
                    Dim drawingPath1 As New Drawing2D.GraphicsPath()
                    ' The path goes along bm2, crosses to the end of bm4, runs back along it, and
                    ' closes at bm2's start.
                    drawingPath1.AddLine(New PointF(bm5node.X, bm5node.Y), New PointF(bm4node.X, bm4node.Y))
                    drawingPath1.AddLine(New PointF(bm7node.X, bm7node.Y), New PointF(bm6node.X, bm6node.Y))
                    drawingPath1.AddLine(New PointF(bm6node.X, bm6node.Y), New PointF(bm5node.X, bm5node.Y))
                    g.FillPath(bb0, drawingPath1)
                    g.DrawPath(Pens.Black, drawingPath1)
                    drawingPath1.CloseFigure()
                    drawingPaths.Add(drawingPath1)
                    Dim hmbnr1node As sVertexType = getDeepScreenCoord(hmb, padLength, offsetFromPerimeter, tmpUpr2)
                    g.FillEllipse(Brushes.Gray, New RectangleF(CSng(hmbnr1node.X - rr), CSng(hmbnr1node.Y - rr), CSng(rr * 2), CSng(rr * 2)))
                    g.DrawEllipse(Pens.Black, New RectangleF(CSng(hmbnr1node.X - rr), CSng(hmbnr1node.Y - rr), CSng(rr * 2), CSng(rr * 2)))
            End Select


            Return drawingPaths
        End Function
        ''' <summary>
        ''' Returns the straight distance between the start and end nodes, less the pin offsets at
        ''' both ends. Both vertices get the same Z, so the nodes' own elevations are never read.
        ''' Example: nodes at (0,0) and (10,0) with offsets 0.5 and 0.3 give 9.2. The result is not
        ''' clamped, so offsets longer than the span give a negative length.
        ''' </summary>
        Public Function HYDwaleSegmentLength(ByRef project As CountryLookup.ProjectModel) As Double

            'start of segment
            Dim node As NodeTools.Node = project.Nodes(StartNodeId())
            'End of segment
            Dim node2 As NodeTools.Node = project.Nodes(EndNodeId())
            Dim c1 As New HelixPile.ObbeNia.sVertexType(node.X, node.Y, BinaryResources.GetDouble(8))
            Dim c2 As New HelixPile.ObbeNia.sVertexType(node2.X, node2.Y, BinaryResources.GetDouble(8))

            Return c1.distanceToVertex(c2) - LpinOffsetStart - LpinOffsetEnd

        End Function
        ''' <summary>
        ''' Returns the indices of all true entries in IsActive, in ascending order. A nonzero
        ''' startStage only acts as a switch: when the last entry is active and lastStage lies past
        ''' the array's end, the indices up to lastStage are appended as active. Example: IsActive
        ''' {F,T,T}, startStage 1 and lastStage 4 give {1,2,3,4}; with the last entry false, the
        ''' result is {1}.
        ''' </summary>
        Public Function ReturnListOfActiveStages(Optional ByVal startStage As Integer = 0, Optional ByVal lastStage As Integer = 0) As List(Of Integer)

            Dim l As New List(Of Integer)
            For i As Integer = 0 To IsActive.GetUpperBound(0)
                If IsActive(i) = True Then l.Add(i)
            Next

            If startStage <> 0 Then
                Dim ub As Integer = IsActive.GetUpperBound(0)
                Dim valFALSE As Boolean = IsActive(ub)
                If valFALSE = True And lastStage > ub Then
                    For i As Integer = ub + 1 To lastStage
                        l.Add(i)
                    Next
                End If
            End If
            Return l
        End Function
        ''' <summary>
        ''' Builds this waler's start and end nodes. It returns two nodes, or an empty list when a
        ''' connected bracing line cannot be found. Coordinates come from a wall segment, or from
        ''' layer nodes or plain nodes. They are then set to Elevation, optionally extended to other
        ''' walers or walls, trimmed to connected walers that are offset from the wall, and finally
        ''' shifted by this waler's own wall offset.
        ''' </summary>
        Public Function GetStartEndNodes(ByRef nodes As List(Of NodeTools.Node),
            ByRef layerNodes As List(Of GeometryHelpers.NodeWithLayers), ByRef perimeters As List(Of WallModel.WallPerimeter), ByRef walers As List(Of Waler), ByVal extendWaler As Boolean) As List(Of NodeTools.Node)
            Dim Listofstartandend As New List(Of NodeTools.Node)
            'get start and end nodes.
            If Me.ConnectToBracingLine = False Then
                Dim startNode As NodeTools.Node
                Dim endNode As NodeTools.Node
                If UseWallSegment = True Then
                    startNode = perimeters(WP_Index).SEGS(WS_Index).GetStartVertexDX(nodes, layerNodes).Clone(False)
                    endNode = perimeters(WP_Index).SEGS(WS_Index).GetEndVertexDX(nodes, layerNodes).Clone(False)
                Else
                    ' In the layer-node case only X and Y go into a new node; otherwise the stored
                    ' node is cloned, so each end can come from a different source.
                    startNode = New NodeTools.Node(False)
                    endNode = New NodeTools.Node(False)
                    If Me.IsVar1 Then
                        startNode.X = layerNodes(Me.StartNodeId).X : startNode.Y = layerNodes(Me.StartNodeId).Y
                    Else
                        startNode = nodes(Me.StartNodeId).Clone(False)
                    End If
                    If Me.IsVar2 Then
                        endNode.X = layerNodes(Me.EndNodeId).X : endNode.Y = layerNodes(Me.EndNodeId).Y
                    Else
                        endNode = nodes(Me.EndNodeId).Clone(False)
                    End If
                End If
                ' Elevation overrides whatever Z the source node carried.
                startNode.Z = Elevation
                endNode.Z = Elevation
                'to wall.
                If extendWaler = True Then
                    ' The start is extended first and moved in place, so the end extension below
                    ' is computed from the updated start. Only X and Y are taken from the result,
                    ' and a Nothing result leaves the point unchanged.
                    If Me.ExtendWalerStartType > 1 Then '--start to wall
                        Dim tmpExtensionNodestart As SlabReinforcement.SlabPoint = _
                            Me.ExtensionToWaler(startNode, endNode, ExtendWalerStartType, ExtendStartToWalerTag, walers, perimeters, True, nodes, layerNodes)
                        If Not tmpExtensionNodestart Is Nothing Then
                            startNode.X = tmpExtensionNodestart.X : startNode.Y = tmpExtensionNodestart.Y
                        End If
                    End If
                    If Me.ExtendWalerEndType > 1 Then '--end type
                        Dim tmpExtensionNodeEnd As SlabReinforcement.SlabPoint = _
                            Me.ExtensionToWaler(startNode, endNode, ExtendWalerEndType, ExtendEndToWalerTag, walers, perimeters, False, nodes, layerNodes)
                        If Not tmpExtensionNodeEnd Is Nothing Then
                            endNode.X = tmpExtensionNodeEnd.X : endNode.Y = tmpExtensionNodeEnd.Y
                        End If
                    End If
                End If
                If Not walers Is Nothing Then
                    Dim S_INDEX As Integer = Me.StartWalerIndex
                    ' Only indices of 1 or more count as a connection. When the connected waler is
                    ' itself offset from its wall, this end is moved to where the infinite line
                    ' through the connected waler's unoffset ends crosses this waler's line; if
                    ' the call reports no intersection, the end stays put.
                    If S_INDEX >= 1 Then
                        If walers(S_INDEX).OffsetFromWallType > 1 Then
                            Dim startEndNodes As List(Of NodeTools.Node) =
                            walers(S_INDEX).GetStartEndNodesNoOffsetFromConnectedWalers(nodes, layerNodes, perimeters, walers, False)
                            Dim tmpNode As New NodeTools.Node(False)
                            If GeometryHelpers.LinesInfiniteIntersectWithNodeDef(startEndNodes(0),
                                                      startEndNodes(1), startNode, endNode, tmpNode) Then
                                startNode.X = tmpNode.X : startNode.Y = tmpNode.Y
                            End If
                        End If
                    End If
                    Dim E_INDEX As Integer = Me.EndWalerIndex
                    If E_INDEX >= 1 Then
                        If walers(E_INDEX).OffsetFromWallType > 1 Then
                            Dim startEndNodes As List(Of NodeTools.Node) =
                            walers(E_INDEX).GetStartEndNodesNoOffsetFromConnectedWalers(nodes, layerNodes, perimeters, walers, False)
                            Dim tmpNode As New NodeTools.Node(False)
                            ' For the end connection, the connected waler's nodes are passed in
                            ' reverse order compared with the start case.
                            If GeometryHelpers.LinesInfiniteIntersectWithNodeDef(startEndNodes(1),
                                                      startEndNodes(0), startNode, endNode, tmpNode) Then
                                endNode.X = tmpNode.X : endNode.Y = tmpNode.Y
                            End If
                        End If
                    End If
                End If
                Listofstartandend.Add(startNode)
                Listofstartandend.Add(endNode)
            Else
                ' A waler tied to a bracing line takes both ends from that line at the X_START and
                ' X_END positions. It skips the elevation, extension and trimming steps above.
                Dim tmpLine As BracingModel.BracingLine = GetBracingLineByTag(Me.ConnectedBracingLineTag, perimeters)
                If Not tmpLine Is Nothing Then
                    Dim startNode As NodeTools.Node = tmpLine.FindRealNodeCoordinates(X_START.X, False)
                    Dim endNode As NodeTools.Node = tmpLine.FindRealNodeCoordinates(X_END.X, False)
                    Listofstartandend.Add(startNode)
                    Listofstartandend.Add(endNode)
                End If
            End If
            ' Offsets of 0.008 or less are ignored. The angle is measured once, before either node
            ' moves, and both nodes are shifted the same distance along it, so the line moves
            ' parallel to itself. With fewer than two nodes, the offset is skipped.
            If Listofstartandend.Count > 1 AndAlso Me.OffsetFromWallType > 1 And Me.OffsetFromWall > 0.008 Then
                Dim a2 As Double = GeometryHelpers.FindAnglefromX(Listofstartandend(0), Listofstartandend(1))
                Dim ang As Double = a2 - BinaryResources.GetDouble(12)
                GeometryHelpers.OffSetNodeRAD(Listofstartandend(1), OffsetFromWall, ang, BinaryResources.GetDouble(8))
                GeometryHelpers.OffSetNodeRAD(Listofstartandend(0), OffsetFromWall, ang, BinaryResources.GetDouble(8))
            End If
            Return Listofstartandend
        End Function
    End Class

End Module
