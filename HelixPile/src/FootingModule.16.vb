Imports System.Reflection
Imports HelixPile.ObbeNia
Imports OpenTK

Partial Module FootingModule


    Partial Public Class Footing
        ''' <summary>
        ''' Adds up to three load glyphs to GraphicsObjects and their labels to TextLabels, for
        ''' moment about X, horizontal load along X and moment about Y. Each one is skipped when its
        ''' value equals the resource comparand. Every arrow starts at the same anchor (originX +
        ''' Width, originY + Depth, BaseElevation + Thickness * heightFactor + Length2). Every arrow
        ''' is Math.Abs(value) * loadScale * drawScale long and uses the same head sizes. The
        ''' parameters are untyped, so the arithmetic binds late.
        ''' </summary>
        Public Sub drawLoad(momentX, loadX, momentY, drawScale, loadScale, originX, originY)
            Dim arrowDirection As Double = BinaryResources.GetDouble(8)
            Dim heightFactor As Double = BinaryResources.GetDouble(102)
            ' Draw Moment in x direction
            If (momentX <> BinaryResources.GetInt(1)) Then
                If (momentX > BinaryResources.GetInt(1)) Then
                    arrowDirection = BinaryResources.GetDouble(10)
                    ' Positive moment puts the label a fixed drawScale-based height above the
                    ' anchor. The label text is -momentX, passed through a Math method looked up
                    ' by name through reflection.
                    updateLoadText(originX + Width, originY + Depth, BaseElevation + Thickness * heightFactor + BinaryResources.GetDouble(69) * drawScale + Length2, GetType(Math).InvokeMember(TextDecoder.Decode("", 60415), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {-momentX, BinaryResources.GetInt(3)}))
                Else
                    arrowDirection = BinaryResources.GetDouble(8)
                    ' Negative moment also lifts the label by the arrow length, multiplied by a
                    ' resource factor, so the label clears the taller glyph.
                    updateLoadText(originX + Width, originY + Depth, BaseElevation + Thickness * heightFactor + BinaryResources.GetInt(0) * Math.Abs(momentX) * loadScale * drawScale + BinaryResources.GetDouble(69) * drawScale + Length2, GetType(Math).InvokeMember(TextDecoder.Decode("", 60415), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {-momentX, BinaryResources.GetInt(3)}))
                End If
                ' For moments about X, arrowDirection goes in the fourth argument of
                ' FunDrawArrowbody, with the next two set to the comparand value.
                GraphicsObjects.Add(PlotRenderer.FunDrawArrowbody(originX + Width, originY + Depth, BaseElevation + Thickness * heightFactor + Length2, arrowDirection, BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetDouble(69) * drawScale, Math.Abs(momentX) * loadScale * drawScale, BinaryResources.GetDouble(16) * drawScale, BinaryResources.GetDouble(16) * drawScale, Color.IndianRed))
            End If
            ' Draw Load in x direction
            If (loadX <> BinaryResources.GetInt(1)) Then
                If (loadX < BinaryResources.GetInt(1)) Then
                    arrowDirection = BinaryResources.GetDouble(9)

                    ' The label sits beyond the arrow tip along X, at the arrow length plus a
                    ' fixed drawScale gap. Its side depends on the sign of loadX. The label shows
                    ' loadX itself, not its negation.
                    updateLoadText(originX + Math.Abs(loadX) * loadScale * drawScale + BinaryResources.GetDouble(69) * drawScale + Width, originY + Depth, BaseElevation + Thickness * heightFactor + Length2, GetType(Math).InvokeMember(TextDecoder.Decode("", 60415), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {loadX, BinaryResources.GetInt(3)}))
                Else
                    arrowDirection = BinaryResources.GetDouble(3)
                    updateLoadText(originX - Math.Abs(loadX) * loadScale * drawScale - BinaryResources.GetDouble(69) * drawScale + Width, originY + Depth, BaseElevation + Thickness * heightFactor + Length2, GetType(Math).InvokeMember(TextDecoder.Decode("", 60415), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {loadX, BinaryResources.GetInt(3)}))
                End If
                ' For the X load, arrowDirection is scaled by a ratio of two resource values and
                ' goes in the fifth argument instead.
                GraphicsObjects.Add(PlotRenderer.FunDrawArrowbody(originX + Width, originY + Depth, BaseElevation + Thickness * heightFactor + Length2, BinaryResources.GetInt(1), arrowDirection * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11), BinaryResources.GetInt(1), BinaryResources.GetDouble(69) * drawScale, Math.Abs(loadX) * loadScale * drawScale, BinaryResources.GetDouble(16) * drawScale, BinaryResources.GetDouble(16) * drawScale, Color.IndianRed))
            End If
            ' Draw Moment in the y directio
            If Not momentY = BinaryResources.GetInt(1) Then
                If momentY > BinaryResources.GetInt(1) Then
                    arrowDirection = BinaryResources.GetDouble(9)
                    ' Same as for the X load, but the label moves along Y. Positive momentY puts
                    ' it on the +Y side and negative on the -Y side.
                    updateLoadText(originX + Width, originY + Math.Abs(momentY) * loadScale * drawScale + BinaryResources.GetDouble(69) * drawScale + Depth, BaseElevation + Thickness * heightFactor + Length2, GetType(Math).InvokeMember(TextDecoder.Decode("", 60415), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {momentY, BinaryResources.GetInt(3)}))
                Else
                    arrowDirection = BinaryResources.GetDouble(3)
                    updateLoadText(originX + Width, originY - Math.Abs(momentY) * loadScale * drawScale - BinaryResources.GetDouble(69) * drawScale + Depth, BaseElevation + Thickness * heightFactor + Length2, GetType(Math).InvokeMember(TextDecoder.Decode("", 60415), BindingFlags.InvokeMethod Or BindingFlags.Public Or BindingFlags.Static, Nothing, Nothing, New Object() {momentY, BinaryResources.GetInt(3)}))
                End If
                ' For moments about Y, the scaled arrowDirection goes back in the fourth argument.
                ' This slot difference alone tells this glyph's orientation apart from the X
                ' load's.
                GraphicsObjects.Add(PlotRenderer.FunDrawArrowbody(originX + Width, originY + Depth, BaseElevation + Thickness * heightFactor + Length2, arrowDirection * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(11), BinaryResources.GetInt(1), BinaryResources.GetInt(1), BinaryResources.GetDouble(69) * drawScale, Math.Abs(momentY) * loadScale * drawScale, BinaryResources.GetDouble(16) * drawScale, BinaryResources.GetDouble(16) * drawScale, Color.IndianRed))
            End If
        End Sub


        Public Sub updateLoadText(posX, posY, posZ, labelText)
            ' Labels only pile up here; drawLoadTexts renders them later. Nothing in this class
            ' clears TextLabels, so repeated drawLoad calls add duplicates.
            TextLabels.Add(New text3D(UnitConversions.ThinFont3D, posX, posY, posZ, labelText))
        End Sub


        Public Sub drawLoadTexts(arg1, arg2, arg3)
            For idx = BinaryResources.GetInt(1) To TextLabels.Count - BinaryResources.GetInt(0)
                ' The label's stored 3D position is narrowed to Single. Only X and Y go to
                ' drawGraphics, with the third value taken from a resource.
                Dim position As Vector3 = New Vector3(CSng(TextLabels(idx).x3d), CSng(TextLabels(idx).y3d), CSng(TextLabels(idx).z3d))
                TextLabels(idx).drawGraphics(position.X, position.Y, BinaryResources.GetInt(0), Color.IndianRed)
            Next
        End Sub

        Public Function SetEnclosingPerimeter(ByRef thisfooting As Footing) As List(Of GraphDrawing2.DataPoint)

            Dim Perimeter As New List(Of GraphDrawing2.DataPoint)

            Dim piptodraw As New List(Of Integer)
            Dim pipX, pipZ As New List(Of Double)

            Dim dp As GraphDrawing2.DataPoint

            ' Each pile centre is recorded in Perimeter, and its coordinates go into separate X
            ' and Z lists. Its index goes into piptodraw.
            For IDX2 = BinaryResources.GetInt(1) To Piles.Count - BinaryResources.GetInt(0)
                ' find the x y coordinates of the Pile center 
                dp.X = Piles(IDX2).Element.X
                dp.Y = Piles(IDX2).Element.Y
                ' load pile center into a list 
                Perimeter.Add(dp)
                ' get the piles to draw 
                piptodraw.Add(IDX2)
                ' list of X and Z of all points to draw later 
                pipX.Add(dp.X)
                pipZ.Add(dp.Y)
            Next

            ' The coordinate lists are deduplicated and then sorted, so each distinct X appears
            ' once, in ascending order, for the scans below.
            GeometryHelpers.ListRemoveDuplicates(pipX)
            GeometryHelpers.ListRemoveDuplicates(pipZ)
            pipX.Sort()
            pipZ.Sort()

            Dim Pipretainedmax As New List(Of GraphDrawing2.DataPoint)
            Dim Pipretainedmin As New List(Of GraphDrawing2.DataPoint)

            ' filetr Piles that fall on the longest spanning direction in the X direction for north and south
            For IDX = BinaryResources.GetInt(1) To pipX.Count - BinaryResources.GetInt(0)
                Dim pl As GraphDrawing2.DataPoint
                pl.X = pipX(IDX)
                Dim retain As Boolean

                For Each p In Perimeter

                    ' Both values are rounded to the same resource-given number of decimals before
                    ' comparing, so tiny floating-point differences still count as equal.
                    If Math.Round(CenterX, BinaryResources.GetInt(2)) = Math.Round(pipX(IDX), BinaryResources.GetInt(2)) Then
                        If retain Then
                            ' Once a first match has set pl.Y, later matches keep the largest Y.
                            ' The second scan below keeps the smallest.
                            pl.Y = Math.Max(pl.Y, p.Y)
                        Else
                            pl.Y = p.Y
                            retain = BinaryResources.GetInt(0)
                        End If
                    End If
                Next
                If retain Then
                    Pipretainedmax.Add(pl)
                End If
            Next

            'filetr Piles 
            For IDX = BinaryResources.GetInt(1) To pipX.Count - BinaryResources.GetInt(0)
                Dim pl As GraphDrawing2.DataPoint
                pl.X = pipX(IDX)
                Dim retain As Boolean

                For Each p In Perimeter
                    If Math.Round(CenterX, BinaryResources.GetInt(2)) = Math.Round(pipX(IDX), BinaryResources.GetInt(2)) Then
                        If retain Then
                            pl.Y = Math.Min(pl.Y, p.Y)
                        Else
                            pl.Y = p.Y
                            retain = BinaryResources.GetInt(0)
                        End If
                    End If
                Next

                If retain Then
                    Pipretainedmin.Add(pl)
                End If
            Next
        End Function


        Public Function PointIsWithinOffset(ByRef x As Double, ByRef y As Double, ByRef offsetDistance As Double) As Boolean

            Dim path, Dimensions As Double()
            ' path and Dimensions come back as matching arrays: path holds each vertex's X and
            ' Dimensions holds its Y at the same index.
            GeneratePathPTS(path, Dimensions, BinaryResources.GetInt(0), BinaryResources.GetInt(1))

            Dim fpolyline As New sPolylineType

            ' If the footing outline cannot be built, the method returns the resource value
            ' straight away and never offsets anything.
            If path Is Nothing Then Return BinaryResources.GetInt(1)

            For fidx = BinaryResources.GetInt(1) To path.Count - BinaryResources.GetInt(0)
                fpolyline.addVertex(path(fidx), Dimensions(fidx), BinaryResources.GetDouble(8))
            Next

            ' The polyline must be closed before calcOffset so the offset wraps the whole outline.
            ' calcOffset returns a new polyline, which replaces the original.
            fpolyline.closed = BinaryResources.GetInt(0)
            fpolyline = fpolyline.calcOffset(offsetDistance)

            Return fpolyline.isInBounds(x, y)

        End Function

        Public Function ClosestPileDistance(ByRef Pileindex As Integer) As Double

            ' With no piles there is nothing to measure, so a resource value is returned.
            ' Pileindex is not indexed at all in that case.
            If Piles.Count = 0 Then
                Return BinaryResources.GetDouble(8)
            End If

            Dim mnpipdist As Double
            ' The running minimum starts at a resource value. If Pileindex is the only pile, every
            ' iteration is skipped and this starting value is returned.
            mnpipdist = BinaryResources.GetDouble(88)
            Dim pipdist As Double

            For IDX As Integer = BinaryResources.GetInt(1) To Piles.Count - BinaryResources.GetInt(0)
                ' The pile is skipped against itself, since its zero distance would always win the
                ' minimum.
                If Not IDX = Pileindex Then
                    ' The X and Y differences between the two pile centres are each raised to a
                    ' resource-given power, summed, and square-rooted.
                    pipdist = Math.Sqrt(Math.Pow(Piles(Pileindex).Element.X - Piles(IDX).Element.X, BinaryResources.GetDouble(11)) + (Piles(Pileindex).Element.Y - Piles(IDX).Element.Y) ^ BinaryResources.GetInt(3))
                    mnpipdist = Math.Min(mnpipdist, pipdist)
                End If
            Next


            Return mnpipdist
        End Function

        Public Function UpliftWaterPressure(ByRef Parameters As SummaryTableBuilder.DesignSection, ByRef Load As Integer) As Double
            Dim CaseWaterEl As Integer
            Dim el As Double
            ' The water elevation for this load case is looked up at the footing's CenterX.
            el = FlowBoundaryHelpers.Water_EL(Load, CenterX, Parameters, CaseWaterEl)

            ' Water at or below the base gives no uplift; a resource value is returned.
            If el <= BaseElevation Then
                Return BinaryResources.GetDouble(8)
            Else
                If TreatAsPileRaft Then
                    ' A pile raft uses the full head above the base. For example, el = 5 and
                    ' BaseElevation = 2 give a head of 3, times Water().Height and ProjectInfo.v.
                    Return (el - BaseElevation) * Parameters.Water().Height * Parameters.ProjectInfo.v
                Else
                    ' Otherwise the head is capped at the footing thickness: el = 5, BaseElevation
                    ' = 2, Thickness = 1 gives min(3, 1) = 1 before the same multipliers.
                    Return Math.Min(el - BaseElevation, Thickness) * Parameters.Water().Height * Parameters.ProjectInfo.v
                End If
            End If
        End Function

        Public Sub DrawCapResults2Dsection(ByRef Loadindx As Integer, ByRef NxNyIdx As Double, ByRef g As System.Drawing.Graphics, ByRef cellN As Double, ByRef cellS As Double, ByRef par As GraphDrawing2.GraphSettings, ByRef swd As Boolean, ByRef CapresID As Integer, ByRef Res As Double, ByRef LegendIdx As Integer)

            ' CapresID is matched against a resource base value plus offsets 0 to 5: settlement,
            ' shear XX, shear YY, moment XX, moment YY, then base pressures. Any other ID draws
            ' nothing. NxNyIdx becomes the section's Y coordinate, cellN and cellS the drawing
            ' origin, Res the section height and LegendIdx the cap index.
            Select Case CapresID
                Case BinaryResources.GetInt(2) 'Footing settlements
                    DrawCapSettlement(Loadindx, NxNyIdx, g, cellN, cellS, par, Res, LegendIdx, Brushes.LightGreen, Pens.Black, swd)
                Case BinaryResources.GetInt(2) + 1 'Footing Shear
                    DrawCapShearXX(Loadindx, NxNyIdx, g, cellN, cellS, par, Res, LegendIdx, Brushes.LightCyan, Pens.Black, swd)
                Case BinaryResources.GetInt(2) + 2
                    DrawCapShearYY(Loadindx, NxNyIdx, g, cellN, cellS, par, Res, LegendIdx, Brushes.LightCyan, Pens.Black, swd)
                Case BinaryResources.GetInt(2) + 3 'Footing Moments 
                    DrawCapMomentXX(Loadindx, NxNyIdx, g, cellN, cellS, par, Res, LegendIdx, Brushes.LightGreen, Pens.Black, swd)
                Case BinaryResources.GetInt(2) + 4
                    DrawCapMomentYY(Loadindx, NxNyIdx, g, cellN, cellS, par, Res, LegendIdx, Brushes.LightGreen, Pens.Black, swd)
                Case BinaryResources.GetInt(2) + 5 'Footing Base Pressures
                    DrawCapBasePressures(Loadindx, NxNyIdx, g, cellN, cellS, par, Res, LegendIdx, Brushes.Orange, Pens.Black, swd)
            End Select
        End Sub
    End Class

End Module
