Partial Module WallStressCalculator

    Partial Public Class WallData

        ''' <summary>
        ''' Walks LineSegments from the last index down to 0 and tests only the first point of each
        ''' segment. It returns the first index whose angle an(0) is neither horizontal nor
        ''' vertical, meaning both |cos| and |sin| are nonzero after rounding to 3 decimals. It
        ''' returns -1 if it first meets a segment that starts more than 1 unit above the first node
        ''' and has a positive xDir, and also -1 if no segment matches.
        ''' </summary>
        Public Function FindBrearingFacePTright(ByRef jfirstsurfx As Integer) As Integer
            Dim yty As Double, i As Integer
            ' Reference height for the stop test below; NodeY(0) is taken as the top of the wall.
            yty = NodeY(0)          'y coord of starting point
            i = LineSegments.GetUpperBound(0)
            Do While (i >= 0)
                ' Rounding to 3 decimals counts near-axis angles as axis-aligned. An angle of
                ' 0.0004 rad gives a sin that rounds to 0, so that segment is passed over as
                ' horizontal.
                If Math.Round(Math.Abs(Math.Cos(LineSegments(i).an(0))), 3) <> 0 And Math.Round(Math.Abs(Math.Sin(LineSegments(i).an(0))), 3) <> 0 Then
                    'min point reached
                    Return i
                ElseIf LineSegments(i).yp(0) > yty + 1 And LineSegments(i).xDir(0) > 0 Then
                    Return -1
                End If
                i = i - 1
            Loop
            Return -1
        End Function

        ''' <summary>
        ''' Assumes that first point is the top of the wall, works onn l;ocal coordinats Oxy and returns according point numbers of first and second pt of bearingline
        ''' </summary>
        ''' <param name="jfirstsurfx"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function FindBrearingFacePTLeft(ByRef jfirstsurfx As Integer) As Integer

            ' Same test as FindBrearingFacePTright, but the scan runs upward from index 0, so it
            ' returns the lowest-index matching segment rather than the highest.
            Dim yty As Double, i As Integer
            yty = NodeY(0)          'y coord of starting point
            i = 0
            ' The upper bound is read again on every pass, so the loop follows the array as it
            ' stands when each check is made.
            Do While (i <= LineSegments.GetUpperBound(0))
                If Math.Round(Math.Abs(Math.Cos(LineSegments(i).an(0))), 3) <> 0 And Math.Round(Math.Abs(Math.Sin(LineSegments(i).an(0))), 3) <> 0 Then
                    'min point reached
                    Return i
                ElseIf LineSegments(i).yp(0) > yty + 1 And LineSegments(i).xDir(0) > 0 Then
                    Return -1
                End If

                i = i + 1
            Loop
            Return -1
        End Function

        'these function may be moved to sections class actually.........  but are slightly geometry related so they stay here for now

        Public Function FindBaseWavePressure(ByRef osection As WallAnalysis.WallSolver, ByRef k As Integer, ByRef RefZpos As Double, ByRef u(,) As Double) As Double
            Dim maxpressure As Double
            ' Scans nodes from GetNd() down to 0 in load column k and stops at the first node with
            ' a nonzero value. That node's elevation RES.EL(i) is written back through RefZpos.
            For i As Integer = osection.GetNd() To 0 Step -1
                If u(i, k) <> 0 Then
                    RefZpos = osection.RES.EL(i)    'set u0 to last non zerovalue always
                    Return maxpressure
                End If
            Next
            ' Reached only when every node in column k is zero; RefZpos is then left as the caller
            ' passed it.
            Return 0
        End Function

        Public Function FindMaxAbsWavePressure(ByRef osection As WallAnalysis.WallSolver, ByRef nstep As Integer, ByRef RefZpos As Double, ByRef u(,) As Double) As Double
            Dim maxpressure As Double
            ' The running maximum starts at 0, so the first node from the top whose absolute value
            ' differs from 0 sets RefZpos to its elevation and returns at once. The result is that
            ' node's absolute value, not a maximum over the whole column.
            For i As Integer = osection.GetNd() To 0 Step -1
                If Math.Abs(u(i, nstep)) <> maxpressure Then
                    RefZpos = osection.RES.EL(i)    'set u0 to last non zerovalue always
                    maxpressure = Math.Max(Math.Abs(u(i, nstep)), maxpressure)
                    Return maxpressure
                End If
            Next
            ' All values in column nstep were zero, so 0 is returned and RefZpos is unchanged.
            Return maxpressure
        End Function

        ''' <summary>
        ''' Rebuilds Blocks as a stack of copies of oblock tall enough to reach WallHeight, then
        ''' resets WallHeight to the stacked height. With lastblockcut set, it first trims the top
        ''' copy so the stack matches the requested height. BaseWidth is taken from the first block,
        ''' so oblock must give at least one block.
        ''' </summary>
        Public Sub AutoGenBlockList(ByRef oblock As SegmentGeometry.SegmentBlock, Optional ByVal lastblockcut As Boolean = False)
            Dim i As Integer, oBLO As SegmentGeometry.SegmentBlock
            ' CInt rounds to the nearest whole number, so the count can fall short, and the next
            ' line adds one more. Example: WallHeight 10 and block height 3 give CInt(3.33) = 3,
            ' then 9 < 10 raises the count to 4.
            Dim oBlocksNeeded As Integer = CInt(WallHeight / oblock.Height)
            If oblock.Height * oBlocksNeeded < WallHeight Then oBlocksNeeded += 1
            Dim oBaseblock As SegmentGeometry.SegmentBlock = New SegmentGeometry.SegmentBlock
            oBaseblock = oblock.Clone()
            Blocks.Clear()
            'create all block defined of same property, and update last block to reach depth

            For i = 1 To oBlocksNeeded
                oBLO = New SegmentGeometry.SegmentBlock
                oBLO = oblock.Clone()
                Me.Blocks.Add(oBLO)
            Next

            ' Keeps the requested height, because WallHeight is overwritten with the sum of the
            ' block heights below.
            Dim Hold As Double = WallHeight

            ' If lastblockcut is False, WallHeight stays at the stacked height. In the example
            ' above that is 12, not 10.
            WallHeight = 0
            For Each pblock As SegmentGeometry.SegmentBlock In Blocks
                WallHeight += pblock.Height
            Next

            If lastblockcut AndAlso WallHeight > Hold Then
                i = Blocks.Count - 1
                ' Shortens the last block by the excess. In the example, 12 - 10 = 2, so the last
                ' block goes from 3 to 1 and the stack sums to 10 again.
                Blocks(i).Height += (-(WallHeight - Hold))
                ' The block is dropped only for a negative height; a height of exactly zero stays
                ' in the list.
                If Blocks(i).Height < 0 Then Blocks.RemoveAt(i)
                WallHeight = 0
                For Each pblock As SegmentGeometry.SegmentBlock In Blocks
                    WallHeight += pblock.Height
                Next
            End If
            BaseWidth = Blocks(0).Width

        End Sub

        ''' <summary>
        ''' Builds a tapered stack. A top block gets a coped right top corner, and a second block
        ''' gets a matching coped bottom left corner and is set back by the cope width. Further
        ''' blocks are then added in pairs with shrinking heights and widths that grow linearly, so
        ''' the width heads toward LeftBottomRatio at the wall base. Finally the top of the stack is
        ''' trimmed to WallHeight and the last blocks are widened. Nothing is added when oblock is
        ''' Nothing, and Blocks is left empty.
        ''' </summary>
        Public Sub AutoGenBlockListRenvovio(ByRef oblock As SegmentGeometry.SegmentBlock, ByRef osettings As ProjectInfoHelper.ProjectInfo2, ByRef LeftBottomRatio As Double)

            Dim i As Integer, j As Integer

            'create all block defined of same property, and update last block to reach depth
            Blocks.Clear()
            If Not oblock Is Nothing Then
                'add top elment
                Dim otopblock As SegmentGeometry.SegmentBlock = oblock.Clone()
                otopblock.CopeTopR.Active = True
                ' The cope depth is one sixth of the block height, scaled by Scale and rounded to
                ' Alignment decimals. The horizontal cut on the next line is 10/12 of that depth.
                otopblock.CopeTopR.VerticalCut = Math.Round(otopblock.Height * (1 / 6) * osettings.Scale, osettings.Alignment)
                otopblock.CopeTopR.HorizontalCut = otopblock.CopeTopR.VerticalCut * (10 / 12)
                Blocks.Add(otopblock.Clone())
                Dim obl As SegmentGeometry.SegmentBlock = New SegmentGeometry.SegmentBlock()
                ' obl serves as a template that is changed step by step; each block added to
                ' Blocks is taken from it through Clone, so later edits to obl go into later
                ' blocks only.
                obl = otopblock.Clone()

                obl.CopeTopR.Active = False
                obl.CopeBottomL.Active = True
                ' The second block's bottom left cope uses the same cuts as the top block's right
                ' cope, so the two corners fit together.
                obl.CopeBottomL.HorizontalCut = otopblock.CopeTopR.HorizontalCut
                obl.CopeBottomL.VerticalCut = otopblock.CopeTopR.VerticalCut

                ' The second block is set back horizontally by the cope width.
                obl.Offset = otopblock.CopeTopR.HorizontalCut
                Blocks.Add(obl.Clone())

                ' The first two blocks take twice the top block height, so stacking continues from
                ' there.
                Dim htop As Double = otopblock.Height * 2
                obl.CopeBottomR.Active = False
                ' The cap for the typical course height is 10/12 of the top block height. Each
                ' pass also scales the height by 1/1.2. With a top height of 1.2, the first pass
                ' gives 1.0 (equal to the cap) and the next gives 0.8333.
                Dim hmaxtyp As Double = otopblock.Height * (10 / 12)
                Dim hdecrerement As Double = (1 / 1.2)
                ' The main block width is the top width adjusted by a sixth of the offset plus the
                ' cope width, all times Span. Offset is then recomputed as the width change times
                ' Scale.
                obl.Width = otopblock.Width + (-obl.Offset * (1 / 6) - obl.CopeBottomL.HorizontalCut) * osettings.Span
                obl.Btop = obl.Width
                obl.Offset = Math.Round((obl.Width - otopblock.Width) * osettings.Scale, osettings.Alignment + 1)

                Dim mainblockB As Double = obl.Width
                Dim Hrest1 As Double = otopblock.Height * 2
                Dim Hreast2 As Double = WallHeight - otopblock.Height * 2
                Dim LeftBottomRatiox As Double
                ' With no height left below the first two blocks, the slope stays 0 and every
                ' further block keeps mainblockB as its width.
                If Hreast2 <> 0 Then
                    ' The width gradient per unit of height is set so that the width reaches
                    ' LeftBottomRatio after a further Hreast2 of height below the first two
                    ' blocks.
                    LeftBottomRatiox = (LeftBottomRatio - mainblockB) / Hreast2
                End If

                obl.CopeBottomR.Active = False
                obl.CopeBottomL.Active = False
                ' Each pass adds one block, plus a second one of the same height if the stack is
                ' still short of WallHeight. Only the first block of each pass keeps the offset
                ' computed at the end of the previous pass; the second is added with zero offset.
                Do While htop < Me.WallHeight
                    obl.Height *= hdecrerement
                    obl.Height = Math.Round(Math.Min(obl.Height, hmaxtyp), 4)
                    Blocks.Add(obl.Clone())
                    htop += obl.Height
                    obl.Offset = 0
                    If htop < WallHeight Then
                        Blocks.Add(obl.Clone())
                        htop += obl.Height
                    End If

                    Dim bbprev As Double = obl.Width
                    ' The width comes from the linear taper at the current stack height. The
                    ' offset then records the width step since the previous pass, times Scale.
                    obl.Width = Math.Round(mainblockB + LeftBottomRatiox * (htop - Hrest1), 3)
                    obl.Btop = obl.Width
                    obl.Offset = Math.Round((obl.Width - bbprev) * osettings.Scale, osettings.Alignment + 1)
                Loop
                ' Hreast2 is reused here to hold the target height, so that the stacked total can
                ' be compared against it.
                Hreast2 = Me.WallHeight
                Me.WallHeight = 0
                For Each pblock As SegmentGeometry.SegmentBlock In Blocks
                    WallHeight += pblock.Height
                Next
                i = Blocks.Count - 1
                ' The loop can overshoot the target, so the last block is shortened by the excess
                ' and WallHeight is set back to the target.
                If Me.WallHeight > Hreast2 Then
                    Blocks(i).Height += (Hreast2 - Me.WallHeight)
                    Me.WallHeight = Hreast2
                End If
                mainblockB = Blocks(i).Width
                ' Looks at the last block and the one below it (when the last index is at least
                ' 3). Any that share the last block's width are widened by half the cope width
                ' times Span, rounded to 2 decimals, and Btop is kept equal to Width.
                For j = i To Math.Max(2, i - 1) Step -1
                    If Blocks(j).Width = mainblockB Then Blocks(j).Width += Math.Round(otopblock.CopeTopR.HorizontalCut / 2 * osettings.Span, 2) : Blocks(j).Btop = Blocks(j).Width
                Next
            End If

        End Sub

        ''' <summary>
        ''' Builds a sub-wall made of the blocks from firstblock upward. Outline points are
        ''' assembled twice, once for the full stack and once for the partial stack, both hung from
        ''' pile.Top. The positions in the full outline where the partial outline starts, and where
        ''' its second-to-last point lies, become the start and end node numbers for
        ''' GenerateFromStartEndPoint. The blocks below firstblock are then removed from the result.
        ''' </summary>
        Public Function GenerateFromBlockNumberAndAbove(ByRef firstblock As Integer, ByRef osettings As ProjectInfoHelper.ProjectInfo2, ByRef ipilecount As Integer, ByRef pile As WallAnalysis.RetainingWall, ByRef ej As Integer) As WallData

            Dim NewWall As WallData = New WallData
            Dim backrelpoints As List(Of GraphDrawing2.DataPoint) = New List(Of GraphDrawing2.DataPoint), Rtopback As Double, Xback As Double, ibottomback As Integer, icbback As Integer, ITopback As Integer
            Dim subblocklist As List(Of SegmentGeometry.SegmentBlock), backblist As List(Of GraphDrawing2.DataPoint)

            'create back Part for return wall
            Rtopback = pile.Top - BlockHeight(Blocks)
            Xback = pile.X + BlockWallReturnXoffset(osettings, Blocks)
            backrelpoints = SegmentGeometry.SegmentBlock.AssemblePointsFromStack(Blocks, Xback, Rtopback, 0, osettings, pile.Top)
            ' Repeated neighbouring points are removed so that index matching against the second
            ' outline lines up.
            Call PointListRemoveSequentialDuplicates(backrelpoints)


            subblocklist = New List(Of SegmentGeometry.SegmentBlock)
            backblist = New List(Of GraphDrawing2.DataPoint)

            For i As Integer = firstblock To Blocks.Count - 1
                subblocklist.Add(Blocks(i).Clone())
            Next

            'create back Part for return wall
            Rtopback = pile.Top - BlockHeight(subblocklist)
            Xback = pile.X + BlockWallReturnXoffset(osettings, subblocklist)

            ' The partial stack is assembled the same way; its own base elevation and X offset are
            ' computed from only the blocks it contains.
            backblist = SegmentGeometry.SegmentBlock.AssemblePointsFromStack(subblocklist, Xback, Rtopback, 0, osettings, pile.Top)
            Call PointListRemoveSequentialDuplicates(backblist)

            For ib As Integer = 0 To backrelpoints.Count - 1
                ' If no point matches, ibottomback keeps its default of 0 and the new wall starts
                ' at the first node.
                If PointsMatch(backrelpoints(ib), backblist(0), 3) Then   'find index to define exact correspondig point to start taking wall info
                    ibottomback = ib
                    Exit For
                End If
            Next
            ' The last point of the partial outline is skipped, and the point before it marks the
            ' end of the range that is copied.
            icbback = backblist.Count - 2

            For it As Integer = 0 To backrelpoints.Count - 1
                If PointsMatch(backrelpoints(it), backblist(icbback), 3) Then   'find index to define exact correspondig point to start taking wall info
                    ITopback = it
                    Exit For
                End If
            Next

            ' The friction angle of the lowest block in the sub-wall, converted to radians,
            ' becomes the friction on the new closing base line. Its ShearKeyCap is passed as the
            ' cohesion source.
            Dim P06 As Double = ToRadians(Blocks(firstblock).PHI)
            NewWall = GenerateFromStartEndPoint(ibottomback, ITopback, P06, Blocks(firstblock).ShearKeyCap, ipilecount, ej)

            If firstblock > 0 Then
                ' The result's block list is trimmed from the front firstblock times, so that it
                ' starts at the requested block.
                For k As Integer = 0 To firstblock - 1
                    NewWall.Blocks.RemoveAt(0)
                Next
            End If
            Return NewWall
        End Function
        ''' <summary>
        ''' Adds up the block heights; an empty list gives 0.
        ''' </summary>
        Public Function BlockHeight(ByRef blist As List(Of SegmentGeometry.SegmentBlock)) As Double
            Dim h As Double
            For Each pb As SegmentGeometry.SegmentBlock In blist
                h += pb.Height
            Next
            Return h
        End Function

        ''' <summary>
        ''' Returns the smallest RightSideXmin over all blocks, or 0 when there are no blocks.
        ''' </summary>
        Public Function Return_RightSideXminBlocks() As Double
            Dim x As Double
            If Blocks.Count = 0 Then
                Return 0
            Else
                x = Blocks(0).RightSideXmin()
                If Blocks.Count > 1 Then
                    For i As Integer = 1 To Blocks.Count - 1
                        x = Math.Min(x, Blocks(i).RightSideXmin())
                    Next
                End If
                Return x
            End If
        End Function
        ''' <summary>
        ''' Adds Offset times Span for every block except the first, so a list of zero or one block
        ''' gives 0. Example: offsets 0, 0.1 and 0.2 with Span 1 give 0.3.
        ''' </summary>
        Public Function BlockWallReturnXoffset(ByRef osettings As ProjectInfoHelper.ProjectInfo2, ByRef blocklist As List(Of SegmentGeometry.SegmentBlock)) As Double
            Dim xtot As Double
            If blocklist.Count <= 1 Then
                Return 0
            Else
                For i As Integer = 1 To blocklist.Count - 1
                    xtot += blocklist(i).Offset * osettings.Span
                Next
                Return xtot
            End If
        End Function
        ''' <summary>
        ''' generates wall njumber of nvc line numbers from Start to end inclusive, and adds end point number = start point 
        ''' </summary>
        ''' <param name="firstblock">number of last line, becomes nlines on new wall as decimation remains all same</param>
        ''' <param name="lastblock"></param>
        ''' <param name="WallBearing"></param>
        ''' <param name="shearkeyCap"></param>
        ''' <param name="ipilecount"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Function GenerateFromStartEndPoint(ByRef firstblock As Integer, ByRef lastblock As Integer, ByRef WallBearing As Double, ByRef shearkeyCap As Double, ByRef ipilecount As Integer, ByRef ej As Integer) As WallData
            ' Builds a closed polygon from nodes firstblock through lastblock and adds a closing
            ' node equal to the first. Segments between the copied nodes take their geometry and
            ' results from this wall. The final segment, running from the last copied node back to
            ' the start, is rebuilt as the bearing base: it gets friction WallBearing and cohesion
            ' shearkeyCap/d, and its values in column ej are filled from the end values of the
            ' copied lines.
            Dim NewWall As WallData = New WallData
            Copy_RT_Wall(Me, NewWall)

            Dim ipil As Integer, nsteps As Integer


            ' Example: firstblock 2 and lastblock 5 give ipil 3 and nsteps 4. Nodes 0 to 3 come
            ' from nodes 2 to 5, node 4 repeats node 0, and segments 0 to 2 come from segments 2
            ' to 4. Segment 3 is the new closing line.
            ipil = lastblock - firstblock
            nsteps = ipil + 1
            NewWall.NodeX = New Double(nsteps) {}
            NewWall.NodeY = New Double(nsteps) {}
            NewWall.LineSegments = New SectionGeometry.RtLine(ipil) {}

            'copy RTwall points
            Dim tp As Integer = 0
            For i As Integer = firstblock To lastblock
                NewWall.NodeX(tp) = Me.NodeX(i)
                NewWall.NodeY(tp) = Me.NodeY(i)
                tp += 1
            Next
            NewWall.NodeX(nsteps) = NewWall.NodeX(0)
            NewWall.NodeY(nsteps) = NewWall.NodeY(0)

            'copy Rtline lines
            tp = 0
            For i As Integer = firstblock To lastblock - 1
                ' Segments with no xp array are skipped and keep their default contents, but tp
                ' still advances so the later segments stay aligned with their nodes.
                If LineSegments(i).xp IsNot Nothing Then
                    Dim p As Integer
                    NewWall.LineSegments(tp).np = LineSegments(i).xp.GetUpperBound(0)
                    p = LineSegments(i).up.GetUpperBound(1)
                    ' The target arrays are sized to the source's point count and second dimension
                    ' before the copy helpers write into them.
                    Redim_RT_Line(NewWall.LineSegments(tp), p, False)
                    Copy_RT_LineBasic(LineSegments(i), NewWall.LineSegments(tp))
                    Copy_RT_LineResults(LineSegments(i), NewWall.LineSegments(tp))
                End If
                tp += 1
            Next

            'on new wall push line a small distance to allow for the sweepaload calculation, this are better changed
            Dim sdist As Double = 1.0
            Dim d As Double = Math.Sqrt((NewWall.NodeX(nsteps) - NewWall.NodeX(nsteps - 1)) ^ 2 + (NewWall.NodeY(nsteps) - NewWall.NodeY(nsteps - 1)) ^ 2) 'lenght of wall top part

            NewWall.BaseWidth = d
            ' The closing line gets one division per sdist of length; Int truncates, so a length
            ' of 3.7 gives 3 divisions.
            NewWall.LineSegments(ipil).np = Int(d / sdist)

            Dim p1 As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            p1.X = NewWall.NodeX(nsteps - 1)
            p1.Y = NewWall.NodeY(nsteps - 1)
            Dim p2 As GraphDrawing2.DataPoint = New GraphDrawing2.DataPoint
            p2.X = NewWall.NodeX(nsteps)
            p2.Y = NewWall.NodeY(nsteps)

            'set last straight line
            RTlineSetPoints(NewWall.LineSegments(ipil), p1, p2, 0, -1)

            ' Called after the points are placed, so np already holds the new division count when
            ' the line is sized for column ej.
            Redim_RT_Line(NewWall.LineSegments(ipil), ej, False)

            Dim uu As Integer = Me.Analysis.SeriesCb.GetUpperBound(0)
            Redim_RT_Wall_Param(NewWall, uu, False)

            'set line param
            ArraySetVal(NewWall.LineSegments(ipil).IsAtBot, True)
            ArraySetVal(NewWall.LineSegments(ipil).IsKey, False)

            ArraySetVal(NewWall.LineSegments(ipil).fri, WallBearing)
            ArraySetVal(NewWall.LineSegments(ipil).frj, WallBearing)
            ' The shear key capacity is spread over the base length to give a value per unit
            ' length. This needs d to be nonzero.
            Dim seismic As Double = shearkeyCap / d

            ArraySetVal(NewWall.LineSegments(ipil).ci, seismic)
            ArraySetVal(NewWall.LineSegments(ipil).cj, seismic)

            'last line seismic diagramm
            Dim x1 As Double = NewWall.NodeX(0)
            ' xi is NodeX(0) plus the x of the closing line's first point. Find_VALinBetweenX
            ' below works between (x1, yi) and (xi, yj).
            Dim xi As Double = x1 + NewWall.LineSegments(ipil).xp(0)

            'start seismic array
            Dim yi As Double = NewWall.LineSegments(0).uWave(0, ej)
            ' The end values are taken at the start of the first copied segment and at the last
            ' point of the last copied segment, in column ej.
            Dim yj As Double = NewWall.LineSegments(ipil - 1).uWave(NewWall.LineSegments(ipil - 1).np, ej)
            Dim ypi As Double = NewWall.LineSegments(0).up(0, ej)
            Dim ypj As Double = NewWall.LineSegments(ipil - 1).up(NewWall.LineSegments(ipil - 1).np, ej)

            ' Every point of the closing line gets uWave and up in column ej from its xp. The
            ' other columns are left as sized.
            For i As Integer = 0 To NewWall.LineSegments(ipil).np
                NewWall.LineSegments(ipil).uWave(i, ej) = Find_VALinBetweenX(NewWall.LineSegments(ipil).xp(i), x1, yi, xi, yj)
                NewWall.LineSegments(ipil).up(i, ej) = Find_VALinBetweenX(NewWall.LineSegments(ipil).xp(i), x1, ypi, xi, ypj)
            Next

            Return NewWall   'return new wall part
        End Function

        ''' <summary>
        ''' Copies the geometry and the per-point parameters: coordinates, angles, direction flags,
        ''' bottom and key flags, the EurI/EurJ values, and the cohesion and friction at both ends.
        ''' np is copied too, so the target's point count matches the source.
        ''' </summary>
        Public Sub Copy_RT_LineBasic(ByRef inline As SectionGeometry.RtLine, ByRef copyline As SectionGeometry.RtLine)
            copyline.np = inline.np
            Array_Copy(inline.xp, copyline.xp)
            Array_Copy(inline.yp, copyline.yp)
            Array_Copy(inline.an, copyline.an)

            Array_Copy(inline.xDir, copyline.xDir, -1)
            Array_Copy(inline.yDir, copyline.yDir, -1)

            Array_Copy(inline.IsAtBot, copyline.IsAtBot, True)
            Array_Copy(inline.IsKey, copyline.IsKey, True)
            Array_Copy(inline.EurI, copyline.EurI)
            Array_Copy(inline.EurJ, copyline.EurJ)

            Array_Copy(inline.ci, copyline.ci)
            Array_Copy(inline.cj, copyline.cj)
            Array_Copy(inline.fri, copyline.fri)
            Array_Copy(inline.frj, copyline.frj)

        End Sub
        ''' <summary>
        ''' Copies the stress, displacement, wave, seismic and load result arrays from one line to
        ''' another; the geometry copy is done by Copy_RT_LineBasic.
        ''' </summary>
        Public Sub Copy_RT_LineResults(ByRef inline As SectionGeometry.RtLine, ByRef copyline As SectionGeometry.RtLine)

            'Main results

            Array_Copy(inline.sy, copyline.sy)
            Array_Copy(inline.sxi, copyline.sxi)
            Array_Copy(inline.sxj, copyline.sxj)
            Array_Copy(inline.st, copyline.st)

            Array_Copy(inline.sve, copyline.sve)
            Array_Copy(inline.svt, copyline.svt)

            Array_Copy(inline.up, copyline.up)
            Array_Copy(inline.uWave, copyline.uWave)

            Array_Copy(inline.EQx, copyline.EQx)
            Array_Copy(inline.EQy, copyline.EQy)
            Array_Copy(inline.QLx, copyline.QLx)
            Array_Copy(inline.QLy, copyline.QLy)

            Array_Copy(inline.qx, copyline.qx)
            Array_Copy(inline.qy, copyline.qy)

        End Sub

        ''' <summary>
        ''' set euroCode values after points are set
        ''' </summary>
        ''' <param name="rline"></param>
        ''' <param name="p1"></param>
        ''' <param name="p2"></param>
        ''' <remarks></remarks>
        Private Sub RTlineSetPoints(ByRef rline As SectionGeometry.RtLine, ByRef p1 As GraphDrawing2.DataPoint, ByRef p2 As GraphDrawing2.DataPoint, ByVal xdir As Integer, ByVal yd As Integer)
            'set eurocode param


            Dim d As Double = Math.Sqrt((p2.X - p1.X) ^ 2 + (p2.Y - p1.Y) ^ 2)    'distance between start and arrival poijnt
            ' Allocates np+1 points and fills them at equal steps from p1 to p2. Example: np 4
            ' from (0,0) to (4,2) gives x values 0, 1, 2, 3, 4 and y values 0, 0.5, 1, 1.5, 2. np
            ' must be set first, and the step divides by it.
            rline.yp = New Double(rline.np) {}
            rline.xp = New Double(rline.np) {}
            Dim i As Integer
            'set points  = to a n line argree n+1,n+2 on both tops
            Dim nn As Integer = rline.np
            rline.an = New Double(nn) {}
            rline.xDir = New Integer(nn) {}
            rline.yDir = New Integer(nn) {}
            rline.IsAtBot = New Boolean(nn) {}
            rline.IsKey = New Boolean(nn) {}

            ' EurI and EurJ are only sized here; their values are left for a later step.
            ReDim rline.EurI(nn)
            ReDim rline.EurJ(nn)
            Dim oangle As Double

            Dim dx As Double = (p2.X - p1.X) / nn, dy As Double = (p2.Y - p1.Y) / nn
            For i = 0 To rline.yp.GetUpperBound(0)

                rline.xp(i) = p1.X + dx * i
                rline.yp(i) = p1.Y + dy * i
                ' oangle is never assigned, so every entry of an is 0.
                rline.an(i) = oangle

                rline.xDir(i) = xdir
                rline.yDir(i) = yd

                ' Both flags are cleared here; GenerateFromStartEndPoint then sets IsAtBot True
                ' for the closing line.
                rline.IsKey(i) = False
                rline.IsAtBot(i) = False
            Next
        End Sub

        'reporting helper tables (and printing)

        Public Function GenerateBlockSummaryTableStage(ByRef l As Integer, ByRef osettings As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' Builds a 5-column table with two header rows followed by one row per block, listed
            ' from the top block index down to 0. Each row holds the SlopeA, FsSlide, SlopeB and
            ' FsRot results of stage l. Anchors must have at least as many entries as Blocks.
            Dim i As Integer, j As Integer, irow As Integer = 0
            j = Blocks.Count - 1
            ' The row bound j+2 gives Blocks.Count+2 rows, which is exactly the two header rows
            ' plus one row per block.
            Dim dd(4, j + 2) As String
            dd(0, irow) = "Block #"
            dd(1, irow) = ""

            dd(2, irow) = ""
            dd(3, irow) = ""
            dd(4, irow) = ""
            irow += 1

            dd(0, irow) = "Span"
            dd(1, irow) = ""

            dd(2, irow) = ""
            dd(3, irow) = "NS/S " & osettings.Grade & ""
            dd(4, irow) = "NS/S " & osettings.Grade & ""
            For i = j To 0 Step -1
                irow += 1
                ' Blocks are shown with 1-based numbers.
                dd(0, irow) = i + 1
                dd(1, irow) = Math.Round((Anchors(i).RES(l).SlopeA), 3)
                dd(2, irow) = Math.Round((Anchors(i).RES(l).FsSlide), 3)
                ' Columns 3 and 4 are rounded to Style+1 decimals from the settings; columns 1 and
                ' 2 always use 3.
                dd(3, irow) = Math.Round((Anchors(i).RES(l).SlopeB), osettings.Style + 1)
                dd(4, irow) = Math.Round((Anchors(i).RES(l).FsRot), osettings.Style + 1)
            Next
            Return dd
        End Function
        Public Function GenerateBlockSummaryTableAllStages(ByRef thescn As StageHelpers.WallModel, ByRef osettings As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' Same layout as the single-stage table, but each block row summarises all stages
            ' whose fa flag is set. Column 1 is the smallest SlopeA, and columns 3 and 4 come from
            ' the stage that gives it. Column 2 is the smallest FsSlide over those stages, which
            ' may come from a different stage.
            Dim i As Integer, j As Integer, irow As Integer = 0
            'OK all stages for mapping
            j = Blocks.Count - 1
            Dim dd(4, j + 2) As String
            dd(0, irow) = "Block #"
            dd(1, irow) = ("MaxAbsP")
            dd(2, irow) = ("MaxAbsP")
            dd(3, irow) = ("")
            dd(4, irow) = ""
            irow += 1

            dd(0, irow) = "Span"
            dd(1, irow) = ("Negative")
            dd(2, irow) = ("Positive")
            dd(3, irow) = "NS/S " & osettings.Grade & ""
            dd(4, irow) = "NS/S " & osettings.Grade & ""

            For i = j To 0 Step -1

                irow += 1
                dd(0, irow) = i + 1
                Dim imaxbl As Integer = -1
                ' 999999 is the starting sentinel for both minimum searches. A stage is chosen
                ' only if its SlopeA is below it, and only a strictly smaller value replaces the
                ' current pick, so among ties the earliest stage wins.
                Dim maxval As Double = 999999
                Dim minpval As Double = 999999
                For k As Integer = 0 To thescn.Stages.Count - 1
                    If thescn.Stages(k).fa Then
                        If Anchors(i).RES(k).SlopeA < maxval Then
                            imaxbl = k
                            maxval = Anchors(i).RES(k).SlopeA
                        End If
                        minpval = Math.Min(Anchors(i).RES(k).FsSlide, minpval)
                    End If
                Next
                ' imaxbl stays -1 when no stage is active, or when no active SlopeA is below the
                ' sentinel. The row then shows NO Activation in every result column.
                If imaxbl >= 0 Then
                    dd(1, irow) = Math.Round((maxval), 3)
                    dd(2, irow) = Math.Round((minpval), 3)
                    dd(3, irow) = Math.Round((Anchors(i).RES(imaxbl).SlopeB), osettings.Style + 1)
                    dd(4, irow) = Math.Round((Anchors(i).RES(imaxbl).FsRot), osettings.Style + 1)
                Else
                    dd(1, irow) = ("NO Activation")
                    dd(2, irow) = ("NO Activation")
                    dd(3, irow) = ("NO Activation")
                    dd(4, irow) = "NO Activation"
                End If
            Next
            Return dd
        End Function
        Public Function GenerateBlockInputTable(ByRef osettings As ProjectInfoHelper.ProjectInfo2) As String(,)
            ' Builds an 8-column input table: a header row, a units row built from the settings,
            ' and then one row per block from the top index down to 0, with height, width, both
            ' offsets, gamma, PHI and ShearKeyCap.
            Dim i As Integer, j As Integer, irow As Integer
            j = Blocks.Count - 1
            Dim dd(7, j + 2) As String
            ' irow is declared without a value and so starts at 0.
            dd(0, irow) = ("Block #")
            dd(1, irow) = ("h")
            dd(2, irow) = ("b")
            dd(3, irow) = ("offset")
            dd(4, irow) = ("Offsettop")
            dd(5, irow) = ConfigTextNine
            dd(6, irow) = ConfigTextTwo
            dd(7, irow) = ("Shear Key")
            irow += 1
            dd(0, irow) = ("Span")
            dd(1, irow) = ("" & osettings.Panel & "")
            dd(2, irow) = ("" & osettings.Panel & "")
            dd(3, irow) = ("" & osettings.Finish & "")
            dd(4, irow) = ("" & osettings.Finish & "")
            dd(5, irow) = ("" & osettings.Sealant & "")
            ' The PHI column is shown in degrees, while GenerateFromBlockNumberAndAbove converts
            ' the same value to radians.
            dd(6, irow) = ("°")
            dd(7, irow) = ("" & osettings.Material & "/" & osettings.Panel & "")

            For i = j To 0 Step -1
                irow += 1
                dd(0, irow) = i + 1
                dd(1, irow) = Math.Round(Blocks(i).Height, 3)
                dd(2, irow) = Math.Round(Blocks(i).Width, 3)
                ' Offsets are rounded to Alignment decimals; gamma and the shear key use Style+1
                ' decimals; height, width and PHI use 3.
                dd(3, irow) = Math.Round(Blocks(i).Offset, osettings.Alignment)
                dd(4, irow) = Math.Round(Blocks(i).OffsetTop, osettings.Alignment)
                dd(5, irow) = Math.Round(Blocks(i).gamma, osettings.Style + 1)
                dd(6, irow) = Math.Round(Blocks(i).PHI, 3)
                dd(7, irow) = Math.Round(Blocks(i).ShearKeyCap, osettings.Style + 1)
            Next
            Return dd
        End Function

    End Class

End Module
