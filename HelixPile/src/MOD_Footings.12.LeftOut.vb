' Extends the Footing class with reporting and drawing helpers: a per-pile table of critical
' forces, displacements and stress check, the distinct pile Y coordinates, a user perimeter copied
' from a surface line, and load arrows with labels for the 3D view. The drawing path runs through
' updateLoadGrOb, which clears and refills graphicObjectsLoads and graphicObjectsLoadswords by way
' of drawLoad and updateLoadText. drawLoadGraphics, renderLoadGraphics and drawLoadTexts then draw
' whatever those two lists hold. Because the lists are shared state, a rebuild must come before
' drawing whenever the load case ist changes.
Partial Module MOD_Footings
    Partial Public Class Footing
        '1:Circular
        '2:UserDefined

        ''' <summary>
        ''' Returns an 11-column array of footing critical figures, one row per pile
        ''' the first two rows hold the headers and the units
        ''' </summary>
        Public Function GeneratePileCriticalSummary(ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String(,)
            Dim last As Integer
            last = Piles.Count - 1
            ' With no piles last is -1, and the method returns Nothing rather than a table holding
            ' only the two header rows.
            If last < 0 Then Return Nothing
            ' Array bounds are inclusive, so this gives 11 columns (0 to 10) and last+3 rows:
            ' titles, units and one row per pile. For example, 3 piles give last = 2 and rows 0 to
            ' 4, with pile i written to row i+2.
            Dim tempresult(10, last + 2) As String
            Dim countrow As Integer
            Dim i As Integer
            Dim tempD As Double
            Dim tempA As Double


            'loop on piles
            countrow = 0
            ' Row 0 holds the column titles, and their order must match the unit row and the value
            ' rows below.
            tempresult(0, countrow) = "Pile"
            tempresult(1, countrow) = "Axial"
            tempresult(2, countrow) = "Vmax.xx"
            tempresult(3, countrow) = "Vmax.yy"
            tempresult(4, countrow) = "Mmax.xx"
            tempresult(5, countrow) = "Mmax.yy"
            tempresult(6, countrow) = GREEK_DELTA & "z.max"
            tempresult(7, countrow) = GREEK_DELTA & "z.min"
            tempresult(8, countrow) = GREEK_DELTA & "x"
            tempresult(9, countrow) = GREEK_DELTA & "y"
            tempresult(10, countrow) = "Stress"

            countrow += 1
            tempresult(0, countrow) = "Name"
            ' Row 1 holds units from the project settings: force units for axial and shear, moment
            ' units for moments, and displacement units for the four displacement columns. The
            ' stress column carries the word Check instead of a unit.
            tempresult(1, countrow) = "(" & MyI.UnitF & ")"
            tempresult(2, countrow) = "(" & MyI.UnitF & ")"
            tempresult(3, countrow) = "(" & MyI.UnitF & ")"
            tempresult(4, countrow) = "(" & MyI.UnitM & ")"
            tempresult(5, countrow) = "(" & MyI.UnitM & ")"
            tempresult(6, countrow) = "(" & MyI.UnitD & ")"
            tempresult(7, countrow) = "(" & MyI.UnitD & ")"
            tempresult(8, countrow) = "(" & MyI.UnitD & ")"
            tempresult(9, countrow) = "(" & MyI.UnitD & ")"
            tempresult(10, countrow) = "Check"

            For i = 0 To last
                countrow += 1
                tempresult(0, countrow) = Piles(i).MyPile.MyPile.Name
                ' Each value is rounded and then stored into the String array by implicit
                ' conversion; forces and moments use RoundF digits.
                tempresult(1, countrow) = Math.Round(Piles(i).MyPile.ReturnMaxMinAxialCritical, MyI.RoundF)
                tempresult(2, countrow) = Math.Round(Piles(i).MyPile.ReturnMaxShearXX(False), MyI.RoundF)
                tempresult(3, countrow) = Math.Round(Piles(i).MyPile.ReturnMaxShearYY, MyI.RoundF)
                tempresult(4, countrow) = Math.Round(Piles(i).MyPile.ReturnMaxMomentXX, MyI.RoundF)
                tempresult(5, countrow) = Math.Round(Piles(i).MyPile.ReturnMaxMomentYY, MyI.RoundF)
                ' Column 6 (maximum) takes tempA and column 7 (minimum) takes tempD, as they stand
                ' after this call.
                Piles(i).MyPile.ReturnMaxMinDZ(tempD, tempA)
                tempresult(6, countrow) = Math.Round(tempA, MyI.RoundDX)
                tempresult(7, countrow) = Math.Round(tempD, MyI.RoundDX)
                tempresult(8, countrow) = Math.Round(Piles(i).MyPile.ReturnMaxDispDX, MyI.RoundDX)
                tempresult(9, countrow) = Math.Round(Piles(i).MyPile.ReturnMaxDispDY, MyI.RoundDX)
                ' The stress check is rounded to a fixed 3 decimals, independent of the project
                ' rounding settings.
                tempresult(10, countrow) = Math.Round(Piles(i).MyPile.MyRes.StressCheckMax, 3)

            Next i


            Return tempresult
        End Function

        ''' <summary>
        ''' Return list of distinct Y coordinates of the piles of the footing
        ''' </summary>
        Public Function ListOfPileY() As List(Of Double)
            Dim Yset As List(Of Double)
            Yset = New List(Of Double)
            For Each c As FootingPile In Piles
                ' One Y is added per pile, in pile order, before duplicates are removed.
                Yset.Add(c.MyPile.Y)
            Next
            ' With zero or one entries nothing can repeat, so deduplication is skipped.
            If Yset.Count > 1 Then ListRemoveDuplicates(Yset)
            Return Yset
        End Function

        Public Sub GenerateFromPath(ByRef tempLine As SurfaceLineModule.SurfaceLine, Optional ByVal Xloc As Double = 0, Optional ByVal Yloc As Double = 0)
            If Not tempLine Is Nothing Then
                ' A line with fewer than 3 points cannot enclose an area, so it leaves the footing
                ' unchanged, as a Nothing line does.
                If tempLine.Points.Count < 3 Then Exit Sub
                tempLine.Copy(tempLine, UserPerimeter)
                ' Move receives the negated location, so the perimeter is expressed relative to
                ' (Xloc, Yloc). When both values are zero the move is skipped.
                If Xloc <> 0 Or Yloc <> 0 Then
                    UserPerimeter.Move(-Xloc, -Yloc)
                End If
                ' Shape is set only after the perimeter has been copied, so a rejected line leaves
                ' Shape as it was.
                Me.Shape = 5


            End If
        End Sub

        Public Sub updateLoadGrOb(ist, Lmax)
            Dim LmaxD As Double
            Dim tempscale1 As Double
            Dim cz As Double
            Dim ii As Integer
            Dim i As Integer
            Dim cPx, cPy As Double
            Dim cVx, cVy, cN, cMx, cMy As Double


            ' Both graphic lists are emptied first, so each call replaces the arrows and labels of
            ' the previous load case instead of adding to them.
            graphicObjectsLoads.Clear()
            graphicObjectsLoadswords.Clear()

            LmaxD = Lmax
            ' z is saved in cz because the pile branch uses z as its loop counter; it is put back
            ' before drawing and again at the end.
            cz = z
            ' LoadingMode 0 draws one set of arrows from the footing's own loads and 1 draws a set
            ' per pile load entry. Any other value leaves both lists empty.
            Select Case LoadingMode
                Case 0 'general
                    cVx = Vx(ist)
                    cVy = Vy(ist)
                    ' Axial force is drawn as -P, and drawLoad negates it again for the label, so
                    ' the label shows P.
                    cN = -P(ist)
                    cMx = Mx(ist)
                    cMy = Myy(ist)

                    'scale forces
                    tempscale1 = 0
                    ' The scale is 1 over the largest absolute force, so the largest arrow gets
                    ' length Lmax. For example, Vx = 20, Vy = -50 and P = 100 give 1/100 = 0.01,
                    ' and the axial arrow is 100 × 0.01 × Lmax = Lmax long.
                    tempscale1 = Math.Max(tempscale1, Math.Abs(cVx))
                    tempscale1 = Math.Max(tempscale1, Math.Abs(cVy))
                    tempscale1 = Math.Max(tempscale1, Math.Abs(cN))

                    ' When all forces are zero the scale stays 0, and drawLoad draws nothing
                    ' because it skips zero components.
                    If tempscale1 <> 0 Then
                        tempscale1 = 1 / tempscale1
                    End If
                    z = cz
                    drawLoad(cN, cVx, cVy, LmaxD, tempscale1, x + xg, y + yg)

                Case 1 'piles
                    'scale forces
                    tempscale1 = 0
                    ' In pile mode the scale also covers every FX, FY and FZ of each pile load for
                    ' this case, so all arrows share one scale.
                    tempscale1 = Math.Max(tempscale1, Math.Abs(-P(ist)))
                    tempscale1 = Math.Max(tempscale1, Math.Abs(Vx(ist)))
                    tempscale1 = Math.Max(tempscale1, Math.Abs(Vy(ist)))


                    For i = 0 To MyLoads.Count - 1
                        For z = 0 To MyLoads(i).MyLoads.Count - 1
                            tempscale1 = Math.Max(tempscale1, Math.Abs(MyLoads(i).MyLoads(z).FX(ist)))
                            tempscale1 = Math.Max(tempscale1, Math.Abs(MyLoads(i).MyLoads(z).FY(ist)))
                            tempscale1 = Math.Max(tempscale1, Math.Abs(MyLoads(i).MyLoads(z).FZ(ist)))
                        Next
                    Next
                    If tempscale1 <> 0 Then
                        tempscale1 = 1 / tempscale1
                    End If



                    For i = 0 To MyLoads.Count - 1
                        For ii = 0 To MyLoads(i).MyLoads.Count - 1
                            z = cz
                            LmaxD = Lmax
                            cPx = MyLoads(i).X
                            cPy = MyLoads(i).Y
                            ' The pile load position is converted to global coordinates before
                            ' drawing.
                            SetCoordinatesX1Y1toGlobal(cPx, cPy)
                            ' Each arrow uses the critical axial and horizontal values returned
                            ' for case ist, with the axial sign flipped as in mode 0.
                            drawLoad(-MyLoads(i).ReturnCriticalLoadAxial(ist), MyLoads(i).ReturnCriticalLoadHorizontalxx(ist), MyLoads(i).ReturnCriticalLoadHorizontalyy(ist), LmaxD, tempscale1, cPx, cPy)
                        Next
                    Next


            End Select
            ' Restores z after its use as a loop counter.
            z = cz
        End Sub

        Public Sub drawLoadGraphics(ist, Lmax)
            Dim i As Integer

            ' The lists are rebuilt lazily: when empty they are refilled, and that call draws
            ' nothing, so the new objects are drawn on the next call. If a rebuild yields no
            ' objects, every call rebuilds again.
            If graphicObjectsLoads.Count = 0 Then
                updateLoadGrOb(ist, Lmax)
            Else
                For i = 0 To graphicObjectsLoads.Count - 1
                    graphicObjectsLoads(i).drawGraphics()
                Next
            End If

        End Sub

        Public Sub renderLoadGraphics()
            Dim i As Integer

            ' Unlike drawLoadGraphics, this never rebuilds; it only draws what the last update
            ' produced.
            If graphicObjectsLoads.Count = 0 Then
                Exit Sub
            End If
            For i = 0 To graphicObjectsLoads.Count - 1
                graphicObjectsLoads(i).drawGraphics()
            Next
        End Sub

        Public Sub drawLoadTextGraphics(ByVal glcontrol1, ByVal camera, ByVal target)
            Dim i As Integer

            If graphicObjectsLoadswords.Count = 0 Then
                Exit Sub
            Else
                For i = 0 To graphicObjectsLoadswords.Count - 1

                Next
            End If
        End Sub

        Public Sub updateloadgraphics(ist, Lmax)
            ' Forces a rebuild whether or not the lists already hold objects.
            Call updateLoadGrOb(ist, Lmax)
        End Sub

        Public Sub drawLoad(N, Px, Py, Lmax, scaleF, xc, yc)
            Dim a As Double
            Dim temp As Double
            a = 0
            ' Arrows start at height T × 1.1 + zg, and labels are offset from it.
            temp = 1.1

            ' Each of the three components is drawn only when it is nonzero, with an arrow length
            ' of |value| × scaleF × Lmax.
            If N <> 0 Then
                ' Positive N gets angle pi, and its label sits 0.05 × Lmax above the base height.
                ' Negative N gets angle 0, and its label goes past the arrow. For example, N =
                ' -80, scaleF = 0.01 and Lmax = 2 give an arrow 1.6 long and a label at T × 1.1 +
                ' 1.6 + 0.1 + zg.
                If N > 0 Then 'gira ccw fino ad arrivare a 0
                    a = Math.PI
                    updateLoadText(xc + xg, yc + yg, T * temp + 0.05 * Lmax + zg, Math.Round(-N, 2))
                Else
                    a = 0
                    updateLoadText(xc + xg, yc + yg, T * temp + 1 * Math.Abs(N) * scaleF * Lmax + 0.05 * Lmax + zg, Math.Round(-N, 2))
                End If

                graphicObjectsLoads.Add(PlotRenderer.FunDrawArrowbody(xc + xg, yc + yg, T * temp + zg, a, 0, 0, 0.05 * Lmax, Math.Abs(N) * scaleF * Lmax, 0.1 * Lmax, 0.1 * Lmax, Color.IndianRed))
            End If
            If Px <> 0 Then
                ' The label goes on the side opposite the force sign: Px < 0 puts it at +x beyond
                ' the arrow length plus 0.05 × Lmax, and Px > 0 puts it at -x. The sign a picks
                ' the rotation ±pi/2, passed as the second angle.
                If Px < 0 Then
                    a = 1
                    updateLoadText(xc + Math.Abs(Px) * scaleF * Lmax + 0.05 * Lmax + xg, yc + yg, T * temp + zg, Math.Round(Px, 2))
                Else
                    a = -1
                    updateLoadText(xc - Math.Abs(Px) * scaleF * Lmax - 0.05 * Lmax + xg, yc + yg, T * temp + zg, Math.Round(Px, 2))
                End If
                graphicObjectsLoads.Add(PlotRenderer.FunDrawArrowbody(xc + xg, yc + yg, T * temp + zg, 0, a * Math.PI / 2, 0, 0.05 * Lmax, Math.Abs(Px) * scaleF * Lmax, 0.1 * Lmax, 0.1 * Lmax, Color.IndianRed))
            End If
            If Py <> 0 Then
                ' For Py the label follows the force sign, with Py > 0 at +y and Py < 0 at -y; a ×
                ' pi/2 is passed as the first angle.
                If Py > 0 Then
                    a = 1
                    updateLoadText(xc + xg, yc + Math.Abs(Py) * scaleF * Lmax + 0.05 * Lmax + yg, T * temp + zg, Math.Round(Py, 2))
                Else
                    a = -1
                    updateLoadText(xc + xg, yc - Math.Abs(Py) * scaleF * Lmax - 0.05 * Lmax + yg, T * temp + zg, Math.Round(Py, 2))
                End If
                graphicObjectsLoads.Add(PlotRenderer.FunDrawArrowbody(xc + xg, yc + yg, T * temp + zg, a * Math.PI / 2, 0, 0, 0.05 * Lmax, Math.Abs(Py) * scaleF * Lmax, 0.1 * Lmax, 0.1 * Lmax, Color.IndianRed))
            End If
        End Sub


        Public Sub updateLoadText(xo, yo, zo, word)
            ' Each label is a text3D in Arial20, and drawLoad passes it values already rounded to
            ' 2 decimals.
            graphicObjectsLoadswords.Add(New text3D(Arial20, xo, yo, zo, word))
        End Sub

        Public Sub drawLoadTexts(ByVal glcontrol1, ByVal camera, ByVal target)
            Dim col As Color
            Dim i As Integer
            Dim vroot As OpenTK.Vector3

            col = Color.IndianRed

            ' Labels are drawn in IndianRed, the arrow colour, at their stored x3d and y3d.
            For i = 0 To graphicObjectsLoadswords.Count - 1
                vroot = New OpenTK.Vector3(graphicObjectsLoadswords(i).x3d, graphicObjectsLoadswords(i).y3d, graphicObjectsLoadswords(i).z3d)
                graphicObjectsLoadswords(i).drawGraphics(vroot.X, vroot.Y, 1, col)
            Next
        End Sub
        ''' <summary>
        ''' Set enclosing perimeter with respect to piles. used to generate forms
        ''' </summary>
        Public Function SetEnclosingPerimeter(ByRef FT As MOD_Footings.Footing) As List(Of GraphDrawing2.DataPoint)

            Dim res As List(Of GraphDrawing2.DataPoint)
            Dim Points As List(Of GraphDrawing2.DataPoint)
            Dim PileIndex As List(Of Integer)
            Dim Xset As List(Of Double)
            Dim Yset As List(Of Double)
            Dim res2 As List(Of GraphDrawing2.DataPoint)
            Dim res3 As List(Of GraphDrawing2.DataPoint)
            Dim i As Integer
            Dim j As Integer
            Dim temp As Boolean
            Dim temp2 As Boolean

            Dim temppoint As GraphDrawing2.DataPoint
            '1 step get piles centres
            Points = New List(Of GraphDrawing2.DataPoint)
            ' Step 1 gathers every pile centre with its index, plus all X and all Y values.
            PileIndex = New List(Of Integer)
            Xset = New List(Of Double)
            Yset = New List(Of Double)


            For i = 0 To Piles.Count - 1

                temppoint.X = Piles(i).MyPile.X
                temppoint.Y = Piles(i).MyPile.Y
                Points.Add(temppoint)
                PileIndex.Add(i)
                Xset.Add(temppoint.X)
                Yset.Add(temppoint.Y)

            Next

            ' Duplicates are removed and both sets sorted, so the loops below visit each distinct
            ' X once, in ascending order.
            ListRemoveDuplicates(Xset)
            ListRemoveDuplicates(Yset)

            Xset.Sort()
            Yset.Sort()
            res2 = New List(Of GraphDrawing2.DataPoint)
            res3 = New List(Of GraphDrawing2.DataPoint)


            For i = 0 To Xset.Count - 1
                temppoint.X = Xset(i)
                For Each cpoint In Points
                    ' Both sides are rounded to 3 decimals before comparing, so values that differ
                    ' only past the third decimal count as equal; for example, 1.2344 and 1.2341
                    ' both become 1.234.
                    If Math.Round(x, 3) = Math.Round(Xset(i), 3) Then

                        ' The first match sets Y and raises temp, later matches keep the larger Y,
                        ' and res2 gains temppoint once temp is set.
                        If temp Then
                            temppoint.Y = Math.Max(temppoint.Y, cpoint.Y)
                        Else
                            temppoint.Y = cpoint.Y
                            temp = True
                        End If
                    End If
                Next
                If temp Then res2.Add(temppoint)

            Next

            For i = 0 To Xset.Count - 1
                temppoint.X = Xset(i)

                For Each cpoint In Points
                    If Math.Round(x, 3) = Math.Round(Xset(i), 3) Then

                        ' This repeats the pass above but keeps the smaller Y, collected in res3
                        ' under the flag temp2.
                        If temp2 Then
                            temppoint.Y = Math.Min(temppoint.Y, cpoint.Y)
                        Else
                            temppoint.Y = cpoint.Y
                            temp2 = True
                        End If
                    End If
                Next
                If temp2 Then res3.Add(temppoint)

            Next

            Return res
        End Function


    End Class
End Module
