Partial Module SlabReinforcement

#Region "Classes"

    Partial Public Class RcSlab

#Region "Methods"

        ''' <summary>
        ''' Fills Reinforcements with the X-direction bottom bars for the edge condition in X_Edges.
        ''' The ByRef arguments are outputs the caller reads back: bar counts per layer, the table
        ''' window (LineNumUntillBottom to RowNum), and TotalBarLen, which also sets where the
        ''' secondary layers start in Y.
        ''' </summary>
        Public Sub Pass_to_slabReinf_X_dir(ByRef iDivide_X0 As Integer, ByRef iDivide_X1 As Integer, ByRef iDivide_X2 As Integer, ByRef RowNum As Integer, ByRef LineNumUntillBottom As Integer, ByRef TotalBarLen As Double, ByRef Units As ProjectInfoHelper.ProjectInfo2)
            ' LenOfDivision starts at 0 and is shared by every layer. Each secondary block
            ' overwrites it with its own pitch before its loops run, so once such a block starts,
            ' the main layer's pitch can no longer be read from it.
            Dim LenOfDivision As Double
            ' sideCover is taken off LengthY before the pitch division and again before the even
            ' spread. It shortens the width over which bars are counted and spaced, but it does
            ' not move the first bar; firstOffset does that.
            Dim sideCover As Double = BinaryResources.GetDouble(434)
            ' firstOffset is the absolute Y of the first main bar. In case 0 it is also the base Y
            ' of both secondary layers, with TotalBarLen added. Cases 1 and 2 start their
            ' secondary layer from GetDouble(69) instead.
            Dim firstOffset As Double = BinaryResources.GetDouble(134)
            ' In the other unit system both cover values are swapped for their own constants
            ' before any spacing is derived. Every later count and Y position depends on these two
            ' values.
            If Units.UnitSystem = BinaryResources.GetInt(0) Then
                ' Units.Span is the only other unit-dependent factor used below. It scales
                ' pitches, section heights and offsets, while LengthX and LengthY are used as they
                ' stand.
                sideCover = BinaryResources.GetDouble(1739)
                firstOffset = BinaryResources.GetDouble(1740)
            End If
            'Xdir
            Dim x As Integer = X_Edges
            ' Any X_Edges value other than 0 to 3 writes nothing and leaves every ByRef argument
            ' as it was passed.
            Select Case x
                ' Case 0 builds the fullest layout. A main layer alternates straight rows with
                ' bent rows that rise at the start and drop at the far end. Up to two secondary
                ' layers are then appended after it, one anchored at each end of the slab.
                Case 0
                    '1***Boundary Slab Reinforcement !!!End
                    If Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The product of Areas(...) and Units.Span is the bar pitch here. If
                        ' Units.Span is 0, the quotient is infinite and CInt throws
                        ' OverflowException. When this guard fails, iDivide_X0 keeps the value the
                        ' caller passed in and LenOfDivision stays 0, so every later bar lands on
                        ' the first bar's Y.
                        iDivide_X0 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        ' Int truncates the bar count, and LenOfDivision then spreads the full
                        ' length evenly over that count. For example, (5.0 - 0.1) / 0.3 = 16.33
                        ' gives 16 divisions of 0.30625, not 0.3. If the length is shorter than
                        ' one pitch the count is 0, and this Double division gives Infinity or NaN
                        ' without raising an error.
                        LenOfDivision = (LengthY - sideCover) / iDivide_X0
                    End If
                    ' The loops below index Reinforcements from LineNumUntillBottom to RowNum, so
                    ' the table must cover that whole range once this call returns.
                    Define_Slab_reinforcement_table_length(iDivide_X0, RowNum, LineNumUntillBottom)
                    ' row1 walks every row of the window, so the straight and bent loops that
                    ' follow find a BarSegment at each index they touch.
                    Dim row1 As Integer
                    ' The start index LineNumUntillBottom + GetInt(0) is the same first row that
                    ' the straight-bar loop tests for its absolute Y, so both loops agree on where
                    ' the layer begins.
                    For row1 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                        ' Each row gets its BarSegment here, before any loop below sets Points or
                        ' lengths on it.
                        Reinforcements(row1) = New BarSegment
                        ' Each flag is set by comparing a resource integer with zero, so it is
                        ' False only when the stored integer is 0.
                        Reinforcements(row1).IsSecondary = BinaryResources.GetInt(0) <> 0
                        Reinforcements(row1).HasStartHook = BinaryResources.GetInt(1) <> 0
                        ' Every main-layer row, straight or bent, takes its bar size from the same
                        ' section and index, so the two row types differ only in shape, Kind and
                        ' hooks.
                        Reinforcements(row1).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                    Next
                    ' TotalBarLen is the length left over after whole pitches, divided by
                    ' GetDouble(11). For example, LengthY 5.0 with 16 pitches of 0.3 leaves 0.2,
                    ' giving 0.2 / GetDouble(11). It is returned ByRef and is added to the first Y
                    ' of both secondary layers.
                    TotalBarLen = (LengthY - iDivide_X0 * (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * Units.Span)) / BinaryResources.GetDouble(11)
                    ' Only rows that match this loop's start and step get straight-bar geometry.
                    ' The remaining rows in the window are filled by the bent-bar loop, which
                    ' starts at LineNumUntillBottom + GetInt(3) and uses the same step.
                    Dim row2 As Integer
                    For row2 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(3)
                        ' Points gets GetInt(3) elements, the same number as the row step. Only
                        ' the elements at GetInt(1) and GetInt(0) are created on the next line.
                        ReDim Reinforcements(row2).Points(BinaryResources.GetInt(3) - 1)
                        ' Both end points are created here, before any X, Y or Z is written to
                        ' them below.
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row2).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        ' A straight bar has no bends, so its Depth is the full plan length
                        ' LengthX. Its developed length Span is therefore the same value.
                        Reinforcements(row2).Depth = LengthX
                        Reinforcements(row2).Span = Reinforcements(row2).Depth
                        ' Straight main bars take HasHooks from GetInt(1), while the bent rows
                        ' further down take it from GetInt(0).
                        Reinforcements(row2).HasHooks = BinaryResources.GetInt(1) <> 0
                        ' The start X is the same GetDouble(8) constant that the area guards
                        ' compare against, and the end X is LengthX. The bar therefore spans the
                        ' slab in X regardless of sideCover.
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).X = LengthX
                        ' Both ends sit at Height - OffsetX scaled by Units.Span, so the straight
                        ' bar is level at the same height as the middle run of the bent bars.
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        ' Only the first row of the window gets an absolute Y. Every later row is
                        ' chained off an earlier row, so an error in this value shifts the whole
                        ' layer.
                        If row2 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                            ' In case 0 the main layer starts at firstOffset without TotalBarLen.
                            ' Cases 1, 2 and 3 add TotalBarLen, but they reset it just before
                            ' their loop.
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = firstOffset
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = firstOffset
                        Else
                            ' Straight rows step by GetInt(3) and advance GetDouble(11) pitches,
                            ' which leaves room for the bent rows placed between them.
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row2 - BinaryResources.GetInt(3)).Points(BinaryResources.GetInt(1)).Y + BinaryResources.GetDouble(11) * LenOfDivision
                            ' The end Y copies the start Y, so every straight bar runs parallel to
                            ' X.
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y
                        End If
                        ' Straight and bent rows each carry GetDouble(11) times the section area,
                        ' because together they split one layer.
                        Reinforcements(row2).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                        ' Kind GetInt(1) marks a straight main bar. Bent main rows get GetInt(0),
                        ' and the two secondary layers get GetInt(17) and GetInt(18).
                        Reinforcements(row2).Kind = BinaryResources.GetInt(1)
                    Next
                    'CREATION OF RELATED X_DIR REINFORCEMENT
                    Dim row3 As Integer
                    ' If RowNum is below LineNumUntillBottom + GetInt(3), this loop body never
                    ' runs and the main layer holds only straight rows.
                    For row3 = LineNumUntillBottom + BinaryResources.GetInt(3) To RowNum Step BinaryResources.GetInt(3)
                        ' Points gets GetInt(17) elements, and six of them are created: GetInt(1),
                        ' GetInt(0), GetInt(3), GetInt(2), GetInt(15) and GetInt(16). Those six
                        ' are the only indices this loop writes.
                        ReDim Reinforcements(row3).Points(BinaryResources.GetInt(17) - 1)
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(0)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(3)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(2)) = New SlabPoint
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(16)) = New SlabPoint
                        ' HasHooks comes from GetInt(0) here, unlike the straight rows, so
                        ' straight and bent rows can differ in hooks as well as in shape.
                        Reinforcements(row3).HasHooks = BinaryResources.GetInt(0) <> 0
                        ' Length1 and Cover are equal, and Length2 and Tail are equal, so the bent
                        ' bar is symmetric: it rises, runs level across Depth, and drops again.
                        Reinforcements(row3).Length1 = BinaryResources.GetDouble(82) * LengthX
                        ' Cover mirrors Length1 at the far end and is the last segment added to
                        ' reach point GetInt(16).
                        Reinforcements(row3).Cover = BinaryResources.GetDouble(82) * LengthX
                        ' Length2 is built from Sections(GetInt(1)).Height and OffsetX and scaled
                        ' by Units.Span. It does not depend on LengthX, so the inclined run stays
                        ' the same size on any slab length.
                        Reinforcements(row3).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * Units.Span
                        ' Tail equals Length2, so the drop at the far end has the same horizontal
                        ' run as the rise at the start.
                        Reinforcements(row3).Tail = Reinforcements(row3).Length2
                        ' Depth is what remains of LengthX after the end runs and legs, each
                        ' counted GetDouble(11) times. If Length1 and Length2 grow too large,
                        ' Depth goes negative.
                        Reinforcements(row3).Depth = LengthX - BinaryResources.GetDouble(11) * Reinforcements(row3).Length1 - BinaryResources.GetDouble(11) * Reinforcements(row3).Length2
                        ' An inclined leg is longer than its horizontal run by 1 / cos of the bend
                        ' angle. Math.Cos takes radians, so GetDouble(231) must be in radians. For
                        ' a run of 0.3 at π/4 the leg is 0.3 / 0.7071 = 0.424.
                        Reinforcements(row3).Span = Reinforcements(row3).Length1 + Reinforcements(row3).Depth + Reinforcements(row3).Cover + Reinforcements(row3).Length2 / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(row3).Tail / Math.Cos(BinaryResources.GetDouble(231))
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        ' Point GetInt(0) ends the first lower run at X = Length1. The rise begins
                        ' there.
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).X = Reinforcements(row3).Length1
                        ' Each X point adds one more segment to the previous one. Keep this order
                        ' in step with Length1, Length2, Depth, Tail and Cover, or the drawn shape
                        ' will not match Span.
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth + Reinforcements(row3).Tail
                        ' Worked through with LengthX 6.0, Length1 = Cover = 1.2, Length2 = Tail =
                        ' 0.3 and a factor of 2: Depth is 6.0 - 2.4 - 0.6 = 3.0, and the last X is
                        ' 1.2 + 0.3 + 3.0 + 0.3 + 1.2 = 6.0. The bar ends exactly on LengthX only
                        ' when the factor makes these terms cancel.
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth + Reinforcements(row3).Tail + Reinforcements(row3).Cover
                        ' The two end runs sit at the OffsetX level and the middle run sits at
                        ' Height - OffsetX. Length2 and Tail are the horizontal runs between these
                        ' levels.
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        ' Points GetInt(3) and GetInt(2) bound the middle run at Height - OffsetX,
                        ' so Depth is the flat length at the same level as the straight bars.
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        ' Points GetInt(15) and GetInt(16) return to the OffsetX level, so the far
                        ' end run Cover lies at the same height as the start run Length1.
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        ' This reads the Y of an earlier row in the table, so the straight-bar
                        ' loop must run before this one and that row must already hold Points.
                        ' Each bent bar sits one LenOfDivision past that row.
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row3 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                        ' All six points copy the first point's Y, so each bent bar lies in one
                        ' plane parallel to X and Z.
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        ' Like the straight rows, each bent row carries GetDouble(11) times the
                        ' section area. Together they make up one layer's area.
                        Reinforcements(row3).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                        ' Kind GetInt(0) marks the bent main bars, separating them from the
                        ' straight rows in the same window.
                        Reinforcements(row3).Kind = BinaryResources.GetInt(0)
                    Next
                    '2  2ndary Slab Reinforcement
                    If Sections(BinaryResources.GetInt(2)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The count comes from Sections(GetInt(2)) with the same truncation used
                        ' for the main layer. Int rounds down, so a LengthY shorter than sideCover
                        ' gives a negative count. For example, (-0.2) / 0.3 = -0.67 gives -1.
                        iDivide_X1 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(2)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        ' LenOfDivision now holds this layer's even spacing, and row5 chains off
                        ' it. The main layer's rows are already written, so overwriting it here is
                        ' what keeps later reads local to this layer.
                        LenOfDivision = (LengthY - sideCover) / iDivide_X1
                        ' LineNumUntillBottom must take the old RowNum before RowNum grows.
                        ' Otherwise the new layer's window would start past its own first row.
                        LineNumUntillBottom = RowNum
                        ' The appended rows run from the old RowNum + GetInt(0) up to the new
                        ' RowNum. That is iDivide_X1 + GetInt(0) rows, one more position than the
                        ' number of divisions.
                        RowNum = RowNum + iDivide_X1 + BinaryResources.GetInt(0)
                        ' Preserve keeps the main bars already written in the lower rows. Without
                        ' it, ReDim would discard them before the secondary layer is appended.
                        ReDim Preserve Reinforcements(RowNum + BinaryResources.GetInt(0) - 1)
                        Dim row4 As Integer
                        ' Only the appended rows are touched here. Rows at or below the old RowNum
                        ' keep the main layer written above.
                        For row4 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ' A fresh BarSegment replaces whatever ReDim Preserve left at each new
                            ' index, before row5 writes geometry into it.
                            Reinforcements(row4) = New BarSegment
                            Reinforcements(row4).IsSecondary = BinaryResources.GetInt(0) <> 0
                            ' HasStartHook comes from GetInt(0) for secondary rows and from
                            ' GetInt(1) for main rows.
                            Reinforcements(row4).HasStartHook = BinaryResources.GetInt(0) <> 0
                            ' The bar size for the secondary layer still comes from
                            ' Sections(GetInt(1)), while Area below comes from the layer's own
                            ' section.
                            Reinforcements(row4).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                        Next
                        Dim row5 As Integer
                        ' Every row in this window gets the same shape. There is no alternation
                        ' with a step of GetInt(3) as in the main layer.
                        For row5 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ' Only four of the sized points are created. Any index not assigned
                            ' above stays Nothing.
                            ReDim Reinforcements(row5).Points(BinaryResources.GetInt(15) - 1)
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(0)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(3)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            ' Secondary bars take HasHooks from GetInt(0), the same source as the
                            ' bent main rows.
                            Reinforcements(row5).HasHooks = BinaryResources.GetInt(0) <> 0
                            ' Length1 uses the same GetDouble(82) fraction of LengthX as the main
                            ' bent bars, so this bar's start run matches theirs.
                            Reinforcements(row5).Length1 = BinaryResources.GetDouble(82) * LengthX
                            ' Length2 repeats the main layer's formula and reads
                            ' Sections(GetInt(1)), not this layer's own section. The inclined run
                            ' therefore matches the main bent bars.
                            Reinforcements(row5).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * Units.Span
                            ' Depth for this layer is a fixed constant that does not scale with
                            ' LengthX. Only Length1 follows the slab size.
                            Reinforcements(row5).Depth = BinaryResources.GetDouble(1)
                            ' Span has only one inclined leg. For example, with Length1 1.2, Depth
                            ' D and Length2 0.3 at π/4, Span is 1.2 + D + 0.424.
                            Reinforcements(row5).Span = Reinforcements(row5).Length1 + Reinforcements(row5).Depth + Reinforcements(row5).Length2 / Math.Cos(BinaryResources.GetDouble(231))
                            ' X is laid out from the near edge: the bar runs Length1, then
                            ' Length2, then Depth. How far it reaches depends on Depth rather than
                            ' on LengthX.
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                            Reinforcements(row5).Points(BinaryResources.GetInt(0)).X = Reinforcements(row5).Length1
                            Reinforcements(row5).Points(BinaryResources.GetInt(3)).X = Reinforcements(row5).Length1 + Reinforcements(row5).Length2
                            Reinforcements(row5).Points(BinaryResources.GetInt(2)).X = Reinforcements(row5).Length1 + Reinforcements(row5).Length2 + Reinforcements(row5).Depth
                            ' The first two points sit at OffsetX and the last two at Height -
                            ' OffsetX, so this bar rises once near the start and stays up.
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(0)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(3)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(2)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            ' Only the first appended row gets an absolute Y. Later rows chain off
                            ' it, so changing TotalBarLen or firstOffset moves the whole layer.
                            If row5 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                                ' The first secondary bar is shifted by TotalBarLen. In this case
                                ' that is the leftover length computed above, so the layer starts
                                ' past the main layer's remainder.
                                Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y = TotalBarLen + firstOffset
                                Reinforcements(row5).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                            Else
                                ' Each later bar sits LenOfDivision past the row before it, using
                                ' this layer's own pitch. With n rows after the first, the last
                                ' one lies at the first Y + n * LenOfDivision.
                                Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row5 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                                Reinforcements(row5).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                            End If
                            ' Area is the full section value with no GetDouble(11) factor, because
                            ' no bent rows share this layer's rows.
                            Reinforcements(row5).Area = Sections(BinaryResources.GetInt(2)).Areas(BinaryResources.GetInt(1))
                            ' Kind separates the secondary layers from the main straight and bent
                            ' bars; each layer uses its own Kind value.
                            Reinforcements(row5).Kind = BinaryResources.GetInt(17)
                        Next
                    End If
                    ' This block is tested independently of the first secondary block. If that
                    ' block was skipped, the rows here are appended directly after the main layer.
                    If Sections(BinaryResources.GetInt(15)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The count and pitch come from Sections(GetInt(15)), and LenOfDivision is
                        ' overwritten again. The first secondary layer's spacing is already
                        ' written into its rows.
                        iDivide_X2 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(15)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        LenOfDivision = (LengthY - sideCover) / iDivide_X2
                        ' The same order as the first secondary block applies: the old RowNum
                        ' becomes the new window start before RowNum grows.
                        LineNumUntillBottom = RowNum
                        RowNum = RowNum + iDivide_X2 + BinaryResources.GetInt(0)
                        ' Preserve keeps both the main layer and any first secondary layer while
                        ' the table grows for this one.
                        ReDim Preserve Reinforcements(RowNum + BinaryResources.GetInt(0) - 1)
                        Dim row6 As Integer
                        For row6 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ' Each appended row gets its own new BarSegment before its geometry is
                            ' written below.
                            Reinforcements(row6) = New BarSegment
                            Reinforcements(row6).IsSecondary = BinaryResources.GetInt(0) <> 0
                            Reinforcements(row6).HasStartHook = BinaryResources.GetInt(0) <> 0
                            ' As in the first secondary layer, the bar size is still read from
                            ' Sections(GetInt(1)).
                            Reinforcements(row6).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                        Next
                        Dim row7 As Integer
                        For row7 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ' Four of the GetInt(15) points are created, the same pattern as the
                            ' first secondary layer.
                            ReDim Reinforcements(row7).Points(BinaryResources.GetInt(15) - 1)
                            Reinforcements(row7).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row7).Points(BinaryResources.GetInt(0)) = New SlabPoint : Reinforcements(row7).Points(BinaryResources.GetInt(3)) = New SlabPoint : Reinforcements(row7).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            Reinforcements(row7).HasHooks = BinaryResources.GetInt(0) <> 0
                            ' Cover takes the GetDouble(82) fraction of LengthX, so the far-end
                            ' run mirrors Length1 in the first secondary layer.
                            Reinforcements(row7).Cover = BinaryResources.GetDouble(82) * LengthX
                            ' Tail repeats the Length2 formula, so this layer's inclined run
                            ' equals the other layer's.
                            Reinforcements(row7).Tail = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * Units.Span
                            ' The Tail and Cover deductions use GetDouble(11) as a factor, while
                            ' Span and the X points count them once. For example, with LengthX
                            ' 6.0, Tail 0.3, Cover 1.2 and a factor of 2, Depth is 3.0 and the
                            ' first point sits at X 1.5.
                            Reinforcements(row7).Depth = LengthX - BinaryResources.GetDouble(11) * Reinforcements(row7).Tail - BinaryResources.GetDouble(11) * Reinforcements(row7).Cover
                            ' Continuing the example above, Depth 3.0, Tail 0.3 at π/4 and Cover
                            ' 1.2 give a Span of 3.0 + 0.424 + 1.2 = 4.624.
                            Reinforcements(row7).Span = Reinforcements(row7).Depth + Reinforcements(row7).Tail / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(row7).Cover
                            ' This layer is anchored at the far edge. X is worked back from
                            ' LengthX so the last point lands exactly on LengthX, whatever Depth
                            ' comes out to.
                            Reinforcements(row7).Points(BinaryResources.GetInt(1)).X = LengthX - Reinforcements(row7).Cover - Reinforcements(row7).Tail - Reinforcements(row7).Depth
                            ' Each earlier X point takes one more segment off LengthX, working
                            ' back from the far edge.
                            Reinforcements(row7).Points(BinaryResources.GetInt(0)).X = LengthX - Reinforcements(row7).Cover - Reinforcements(row7).Tail
                            Reinforcements(row7).Points(BinaryResources.GetInt(3)).X = LengthX - Reinforcements(row7).Cover
                            Reinforcements(row7).Points(BinaryResources.GetInt(2)).X = LengthX
                            ' This layer starts at the upper level and drops at the far end, the
                            ' mirror of the first secondary layer.
                            Reinforcements(row7).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            Reinforcements(row7).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            ' Points GetInt(3) and GetInt(2) drop to OffsetX, so the last run
                            ' Cover lies at the lower level after the single bend.
                            Reinforcements(row7).Points(BinaryResources.GetInt(3)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            Reinforcements(row7).Points(BinaryResources.GetInt(2)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            If row7 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                                ' This start Y is the same TotalBarLen + firstOffset used by the
                                ' first secondary layer, so both secondary layers begin at the
                                ' same Y. They diverge only if their pitches differ.
                                Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y = TotalBarLen + firstOffset
                                Reinforcements(row7).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row7).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row7).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y
                            Else
                                ' Each later row chains off the previous row by this layer's
                                ' LenOfDivision, which was set from Sections(GetInt(15)).
                                Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row7 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                                Reinforcements(row7).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row7).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row7).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row7).Points(BinaryResources.GetInt(1)).Y
                            End If
                            ' Area is this layer's own section value, again without the
                            ' GetDouble(11) factor.
                            Reinforcements(row7).Area = Sections(BinaryResources.GetInt(15)).Areas(BinaryResources.GetInt(1))
                            ' The second secondary layer uses Kind GetInt(18).
                            Reinforcements(row7).Kind = BinaryResources.GetInt(18)
                        Next
                    End If

                ' Case 3 writes one main layer of straight bars at every row, with no bent rows
                ' and no secondary layers. Only iDivide_X0, RowNum, LineNumUntillBottom and
                ' TotalBarLen can change through the ByRef arguments.
                Case 3
                    '1***Boundary Slab Reinforcement !!!End
                    If Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' This is the same count and spread as case 0. For example, (5.0 - 0.1) /
                        ' 0.3 gives 16 bars to spread over 4.9.
                        iDivide_X0 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        LenOfDivision = (LengthY - sideCover) / iDivide_X0
                    End If
                    ' As in the other cases, the table window is sized from iDivide_X0 before any
                    ' row is written. If the guard failed, that is the value the caller passed in.
                    Define_Slab_reinforcement_table_length(iDivide_X0, RowNum, LineNumUntillBottom)
                    Dim row1 As Integer
                    ' Every row in the window gets a BarSegment with the main-layer flags and bar
                    ' size, the same as in case 0.
                    For row1 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                        Reinforcements(row1) = New BarSegment
                        Reinforcements(row1).IsSecondary = BinaryResources.GetInt(0) <> 0
                        Reinforcements(row1).HasStartHook = BinaryResources.GetInt(1) <> 0
                        Reinforcements(row1).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                    Next
                    ' Case 3 places only the main layer. TotalBarLen is reset, so any value the
                    ' caller passed in is not kept.
                    TotalBarLen = BinaryResources.GetDouble(8)
                    Dim row2 As Integer
                    ' Every row in this case is a straight bar at single pitch, with no bent rows
                    ' between them.
                    For row2 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                        ' Points gets GetInt(3) elements, and two of them are created, the same
                        ' layout as the straight rows in case 0.
                        ReDim Reinforcements(row2).Points(BinaryResources.GetInt(3) - 1)
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row2).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        ' The bar runs the full LengthX with no bends, so Span equals Depth.
                        Reinforcements(row2).Depth = LengthX
                        Reinforcements(row2).Span = Reinforcements(row2).Depth
                        Reinforcements(row2).HasHooks = BinaryResources.GetInt(1) <> 0
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).X = LengthX
                        ' Both ends sit at the upper level Height - OffsetX, scaled by Units.Span.
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        ' The first Y is TotalBarLen + firstOffset. Since TotalBarLen was just
                        ' reset, this reduces to firstOffset plus the GetDouble(8) constant.
                        If row2 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = TotalBarLen + firstOffset
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = TotalBarLen + firstOffset
                        Else
                            ' Rows chain at the step GetInt(0) with a full LenOfDivision, not
                            ' GetDouble(11) pitches. With 16 divisions of 0.30625, each bar is
                            ' 0.30625 past the previous one.
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row2 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y
                        End If
                        ' The area here is not multiplied by GetDouble(11), because no bent rows
                        ' share the layer.
                        Reinforcements(row2).Area = Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                        ' Kind GetInt(1) matches the straight main rows of the other cases, so
                        ' later code sees these rows as the same kind of bar.
                        Reinforcements(row2).Kind = BinaryResources.GetInt(1)
                    Next

                ' Case 1 builds a main layer whose bent rows rise only at the start. It then
                ' optionally appends the start-anchored secondary layer (Kind GetInt(17)); the
                ' far-end layer is not built.
                Case 1
                    ' The pitch guard and count work as in case 0. If this test fails, iDivide_X0
                    ' keeps the caller's value and LenOfDivision stays 0.
                    If Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        iDivide_X0 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        LenOfDivision = (LengthY - sideCover) / iDivide_X0
                    End If
                    ' The window is sized before any row is written, and the loops below rely on
                    ' it covering LineNumUntillBottom to RowNum.
                    Define_Slab_reinforcement_table_length(iDivide_X0, RowNum, LineNumUntillBottom)
                    Dim row1 As Integer
                    ' Rows are created with the main-layer flags, and the straight and bent loops
                    ' then add geometry to them.
                    For row1 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                        Reinforcements(row1) = New BarSegment
                        Reinforcements(row1).IsSecondary = BinaryResources.GetInt(0) <> 0
                        Reinforcements(row1).HasStartHook = BinaryResources.GetInt(1) <> 0
                        Reinforcements(row1).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                    Next
                    ' TotalBarLen is reset here, so the secondary layer's start depends only on
                    ' GetDouble(69).
                    TotalBarLen = BinaryResources.GetDouble(8)
                    Dim row2 As Integer
                    ' Straight rows step by GetInt(3), leaving room for the bent rows, the same
                    ' interleaving as case 0.
                    For row2 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(3)
                        ReDim Reinforcements(row2).Points(BinaryResources.GetInt(3) - 1)
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row2).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Reinforcements(row2).Depth = LengthX
                        Reinforcements(row2).Span = Reinforcements(row2).Depth
                        Reinforcements(row2).HasHooks = BinaryResources.GetInt(1) <> 0
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).X = LengthX
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        If row2 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                            ' The first straight row sits at TotalBarLen + firstOffset. With
                            ' TotalBarLen reset, this differs from case 0 by the GetDouble(8)
                            ' constant.
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = TotalBarLen + firstOffset
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = TotalBarLen + firstOffset
                        Else
                            ' Each straight row advances GetDouble(11) pitches from the previous
                            ' straight row, and the bent rows fill the gaps between them.
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row2 - BinaryResources.GetInt(3)).Points(BinaryResources.GetInt(1)).Y + BinaryResources.GetDouble(11) * LenOfDivision
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y
                        End If
                        ' Straight and bent rows each carry GetDouble(11) times the section area,
                        ' as in case 0.
                        Reinforcements(row2).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                        Reinforcements(row2).Kind = BinaryResources.GetInt(1)
                    Next
                    Dim row3 As Integer
                    ' The bent rows start at LineNumUntillBottom + GetInt(3) and use the same step
                    ' as the straight rows.
                    For row3 = LineNumUntillBottom + BinaryResources.GetInt(3) To RowNum Step BinaryResources.GetInt(3)
                        ReDim Reinforcements(row3).Points(BinaryResources.GetInt(17) - 1)
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(0)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(3)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(2)) = New SlabPoint
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(16)) = New SlabPoint
                        Reinforcements(row3).HasHooks = BinaryResources.GetInt(0) <> 0
                        ' Length1 is the GetDouble(82) fraction of LengthX, the lower start run
                        ' before the rise.
                        Reinforcements(row3).Length1 = BinaryResources.GetDouble(82) * LengthX
                        ' Cover and Tail take the same constant as the first point's X. The far
                        ' end has no bent leg, and points 15 and 16 stay at the upper level.
                        Reinforcements(row3).Cover = BinaryResources.GetDouble(8)
                        ' Length2 is the horizontal run of the single rise, using the same formula
                        ' as case 0.
                        Reinforcements(row3).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * Units.Span
                        Reinforcements(row3).Tail = BinaryResources.GetDouble(8)
                        ' With no far-end leg, Depth deducts Length1 and Length2 only once and
                        ' without the GetDouble(11) factor.
                        Reinforcements(row3).Depth = LengthX - Reinforcements(row3).Length1 - Reinforcements(row3).Length2
                        ' Span keeps the Cover and Tail terms, but both hold the GetDouble(8)
                        ' constant. Only Length2 contributes an inclined leg of Length2 / cos.
                        Reinforcements(row3).Span = Reinforcements(row3).Length1 + Reinforcements(row3).Depth + Reinforcements(row3).Cover + Reinforcements(row3).Length2 / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(row3).Tail / Math.Cos(BinaryResources.GetDouble(231))
                        ' Depth + Length1 + Length2 = LengthX, so point GetInt(16) lands at
                        ' LengthX plus Tail and Cover.
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).X = Reinforcements(row3).Length1
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth + Reinforcements(row3).Tail
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth + Reinforcements(row3).Tail + Reinforcements(row3).Cover
                        ' The start run sits at OffsetX and the middle run at Height - OffsetX, so
                        ' the bar rises once between points GetInt(0) and GetInt(3).
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        ' The bar bends only at the start. Both far-end points keep the upper Z,
                        ' unlike case 0.
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        ' Each bent bar sits one LenOfDivision past the straight row before it,
                        ' and all six points share that Y.
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row3 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        ' Area and Kind match the bent rows of case 0, so later code treats them
                        ' as the same bar kind.
                        Reinforcements(row3).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                        Reinforcements(row3).Kind = BinaryResources.GetInt(0)
                    Next
                    '2  2ndary Slab Reinforcement
                    If Sections(BinaryResources.GetInt(2)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The secondary count is taken from Sections(GetInt(2)), and LenOfDivision
                        ' is overwritten with this layer's spacing.
                        iDivide_X1 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(2)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        LenOfDivision = (LengthY - sideCover) / iDivide_X1
                        ' LineNumUntillBottom takes the old RowNum before RowNum grows, as in case
                        ' 0, so the appended window starts right after the main layer.
                        LineNumUntillBottom = RowNum
                        RowNum = RowNum + iDivide_X1 + BinaryResources.GetInt(0)
                        ' Preserve keeps the main layer while the table grows.
                        ReDim Preserve Reinforcements(RowNum + BinaryResources.GetInt(0) - 1)
                        Dim row4 As Integer
                        For row4 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ' Each appended row gets a new BarSegment with the secondary flags.
                            Reinforcements(row4) = New BarSegment
                            Reinforcements(row4).IsSecondary = BinaryResources.GetInt(0) <> 0
                            Reinforcements(row4).HasStartHook = BinaryResources.GetInt(0) <> 0
                            Reinforcements(row4).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                        Next
                        Dim row5 As Integer
                        ' Each secondary row gets four points, with the same near-edge layout as
                        ' the first secondary layer in case 0.
                        For row5 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ReDim Reinforcements(row5).Points(BinaryResources.GetInt(15) - 1)
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(0)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(3)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            Reinforcements(row5).HasHooks = BinaryResources.GetInt(0) <> 0
                            Reinforcements(row5).Length1 = BinaryResources.GetDouble(82) * LengthX
                            Reinforcements(row5).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * Units.Span
                            ' Depth is the fixed GetDouble(1) constant, so this bar's reach does
                            ' not follow LengthX except through Length1.
                            Reinforcements(row5).Depth = BinaryResources.GetDouble(1)
                            ' Span counts one inclined leg, Length2 / cos of GetDouble(231), plus
                            ' the two level runs.
                            Reinforcements(row5).Span = Reinforcements(row5).Length1 + Reinforcements(row5).Depth + Reinforcements(row5).Length2 / Math.Cos(BinaryResources.GetDouble(231))
                            ' X is laid out from the near edge: Length1, then the rise Length2,
                            ' then Depth.
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                            Reinforcements(row5).Points(BinaryResources.GetInt(0)).X = Reinforcements(row5).Length1
                            Reinforcements(row5).Points(BinaryResources.GetInt(3)).X = Reinforcements(row5).Length1 + Reinforcements(row5).Length2
                            Reinforcements(row5).Points(BinaryResources.GetInt(2)).X = Reinforcements(row5).Length1 + Reinforcements(row5).Length2 + Reinforcements(row5).Depth
                            ' The bar starts at OffsetX and rises to Height - OffsetX, bending
                            ' once near the start.
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(0)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(3)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(2)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            If row5 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                                ' The first Y uses GetDouble(69), not firstOffset, so the
                                ' unit-system override made at the top does not reach this layer.
                                Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y = TotalBarLen + BinaryResources.GetDouble(69)
                                Reinforcements(row5).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                            Else
                                ' Later rows chain off the previous row by this layer's
                                ' LenOfDivision.
                                Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row5 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                                Reinforcements(row5).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                            End If
                            ' Area is the secondary section's full value, and Kind GetInt(17)
                            ' marks the start-anchored secondary layer.
                            Reinforcements(row5).Area = Sections(BinaryResources.GetInt(2)).Areas(BinaryResources.GetInt(1))
                            Reinforcements(row5).Kind = BinaryResources.GetInt(17)
                        Next
                    End If

                ' Case 2 mirrors case 1. The bent main rows drop only at the far end, and only the
                ' far-end secondary layer (Kind GetInt(18)) may be appended.
                Case 2
                    ' The count and spread work as in the other cases. The guard leaves iDivide_X0
                    ' and LenOfDivision untouched when it fails.
                    If Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        iDivide_X0 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        LenOfDivision = (LengthY - sideCover) / iDivide_X0
                    End If
                    ' The window is sized from iDivide_X0 before any row is created.
                    Define_Slab_reinforcement_table_length(iDivide_X0, RowNum, LineNumUntillBottom)
                    Dim row1 As Integer
                    ' Every row is created with the main-layer flags before the straight and bent
                    ' loops run.
                    For row1 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                        Reinforcements(row1) = New BarSegment
                        Reinforcements(row1).IsSecondary = BinaryResources.GetInt(0) <> 0
                        Reinforcements(row1).HasStartHook = BinaryResources.GetInt(1) <> 0
                        Reinforcements(row1).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                    Next
                    ' TotalBarLen is reset, so the main layer starts at firstOffset plus this
                    ' constant, and the secondary layer at GetDouble(69) plus it.
                    TotalBarLen = BinaryResources.GetDouble(8)
                    Dim row2 As Integer
                    ' Straight rows step by GetInt(3) and alternate with the bent rows, as in
                    ' cases 0 and 1.
                    For row2 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(3)
                        ReDim Reinforcements(row2).Points(BinaryResources.GetInt(3) - 1)
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row2).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Reinforcements(row2).Depth = LengthX
                        Reinforcements(row2).Span = Reinforcements(row2).Depth
                        Reinforcements(row2).HasHooks = BinaryResources.GetInt(1) <> 0
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).X = LengthX
                        ' Straight bars sit at the upper level, matching the start and middle runs
                        ' of the bent bars in this case.
                        Reinforcements(row2).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row2).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        If row2 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = TotalBarLen + firstOffset
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = TotalBarLen + firstOffset
                        Else
                            ' Each straight row advances GetDouble(11) pitches, leaving a gap for
                            ' the bent row between.
                            Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row2 - BinaryResources.GetInt(3)).Points(BinaryResources.GetInt(1)).Y + BinaryResources.GetDouble(11) * LenOfDivision
                            Reinforcements(row2).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row2).Points(BinaryResources.GetInt(1)).Y
                        End If
                        ' Each row carries GetDouble(11) times the area, shared with the bent
                        ' rows.
                        Reinforcements(row2).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                        Reinforcements(row2).Kind = BinaryResources.GetInt(1)
                    Next
                    Dim row3 As Integer
                    ' The bent rows start at LineNumUntillBottom + GetInt(3) and interleave with
                    ' the straight rows.
                    For row3 = LineNumUntillBottom + BinaryResources.GetInt(3) To RowNum Step BinaryResources.GetInt(3)
                        ReDim Reinforcements(row3).Points(BinaryResources.GetInt(17) - 1)
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(0)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(3)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(2)) = New SlabPoint
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)) = New SlabPoint : Reinforcements(row3).Points(BinaryResources.GetInt(16)) = New SlabPoint
                        Reinforcements(row3).HasHooks = BinaryResources.GetInt(0) <> 0
                        ' Case 2 mirrors case 1: the start segments take a constant and the bar
                        ' drops only at the far end through Tail and Cover.
                        Reinforcements(row3).Length1 = BinaryResources.GetDouble(8)
                        ' Cover is the far-end lower run, the GetDouble(82) fraction of LengthX.
                        Reinforcements(row3).Cover = BinaryResources.GetDouble(82) * LengthX
                        Reinforcements(row3).Length2 = BinaryResources.GetDouble(8)
                        ' Tail is the far-end inclined run and uses the same formula as Length2
                        ' elsewhere.
                        Reinforcements(row3).Tail = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * Units.Span
                        ' With LengthX 6.0, Tail 0.3 and Cover 1.2, Depth is 4.5. Depth + Tail +
                        ' Cover = LengthX, so point GetInt(16) lands at LengthX plus Length1 and
                        ' Length2, both of which hold the GetDouble(8) constant.
                        Reinforcements(row3).Depth = LengthX - Reinforcements(row3).Tail - Reinforcements(row3).Cover
                        ' Only the Tail term adds a real inclined leg. Length2 holds the constant,
                        ' so its leg term is that constant divided by the cosine.
                        Reinforcements(row3).Span = Reinforcements(row3).Length1 + Reinforcements(row3).Depth + Reinforcements(row3).Cover + Reinforcements(row3).Length2 / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(row3).Tail / Math.Cos(BinaryResources.GetDouble(231))
                        ' X is built forward from the start: the two constant runs, then Depth,
                        ' then the drop Tail and the far run Cover.
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).X = Reinforcements(row3).Length1
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth + Reinforcements(row3).Tail
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).X = Reinforcements(row3).Length1 + Reinforcements(row3).Length2 + Reinforcements(row3).Depth + Reinforcements(row3).Tail + Reinforcements(row3).Cover
                        ' The start and middle points share the upper level. Only points 15 and 16
                        ' go down to the OffsetX level.
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                        ' Each bent bar sits one LenOfDivision past the straight row before it,
                        ' and every point shares that Y.
                        Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row3 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                        Reinforcements(row3).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(15)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        Reinforcements(row3).Points(BinaryResources.GetInt(16)).Y = Reinforcements(row3).Points(BinaryResources.GetInt(1)).Y
                        ' Area and Kind match the bent main rows of cases 0 and 1.
                        Reinforcements(row3).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                        Reinforcements(row3).Kind = BinaryResources.GetInt(0)
                    Next
                    ' Case 2 adds only the far-end secondary layer. The start-side layer with Kind
                    ' GetInt(17) is not created here.
                    If Sections(BinaryResources.GetInt(15)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The count comes from Sections(GetInt(15)), and LenOfDivision takes this
                        ' layer's spacing.
                        iDivide_X2 = CInt(Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(15)).Areas(BinaryResources.GetInt(1)) * Units.Span)))
                        LenOfDivision = (LengthY - sideCover) / iDivide_X2
                        ' The old RowNum becomes the window start before RowNum grows, so the new
                        ' rows follow the main layer directly.
                        LineNumUntillBottom = RowNum
                        RowNum = RowNum + iDivide_X2 + BinaryResources.GetInt(0)
                        ' Preserve keeps the main layer while the table is extended.
                        ReDim Preserve Reinforcements(RowNum + BinaryResources.GetInt(0) - 1)
                        Dim row4 As Integer
                        For row4 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ' Each appended row gets a new BarSegment with the secondary flags and
                            ' the main section's bar size.
                            Reinforcements(row4) = New BarSegment
                            Reinforcements(row4).IsSecondary = BinaryResources.GetInt(0) <> 0
                            Reinforcements(row4).HasStartHook = BinaryResources.GetInt(0) <> 0
                            Reinforcements(row4).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                        Next
                        Dim row5 As Integer
                        For row5 = LineNumUntillBottom + BinaryResources.GetInt(0) To RowNum Step BinaryResources.GetInt(0)
                            ' Four points are created per row, with the same far-edge layout as
                            ' the second secondary layer in case 0.
                            ReDim Reinforcements(row5).Points(BinaryResources.GetInt(15) - 1)
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(0)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(3)) = New SlabPoint : Reinforcements(row5).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            Reinforcements(row5).HasHooks = BinaryResources.GetInt(0) <> 0
                            ' Cover is the GetDouble(82) fraction of LengthX, the lower run at the
                            ' far edge.
                            Reinforcements(row5).Cover = BinaryResources.GetDouble(82) * LengthX
                            Reinforcements(row5).Tail = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * Units.Span
                            ' Depth deducts Tail and Cover GetDouble(11) times each, while X is
                            ' worked back from LengthX. This keeps the last point on the far edge.
                            Reinforcements(row5).Depth = LengthX - BinaryResources.GetDouble(11) * Reinforcements(row5).Tail - BinaryResources.GetDouble(11) * Reinforcements(row5).Cover
                            ' Span counts one inclined leg, Tail / cos, between the level Depth
                            ' and Cover runs.
                            Reinforcements(row5).Span = Reinforcements(row5).Depth + Reinforcements(row5).Tail / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(row5).Cover
                            ' X is worked back from LengthX, so the last point lands on LengthX
                            ' whatever Depth comes out to.
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)).X = LengthX - Reinforcements(row5).Cover - Reinforcements(row5).Tail - Reinforcements(row5).Depth
                            Reinforcements(row5).Points(BinaryResources.GetInt(0)).X = LengthX - Reinforcements(row5).Cover - Reinforcements(row5).Tail
                            Reinforcements(row5).Points(BinaryResources.GetInt(3)).X = LengthX - Reinforcements(row5).Cover
                            Reinforcements(row5).Points(BinaryResources.GetInt(2)).X = LengthX
                            ' The bar starts at the upper level and drops to OffsetX near the far
                            ' edge.
                            Reinforcements(row5).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(3)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            Reinforcements(row5).Points(BinaryResources.GetInt(2)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * Units.Span
                            If row5 = LineNumUntillBottom + BinaryResources.GetInt(0) Then
                                ' As in case 1, the secondary layer's first Y uses GetDouble(69),
                                ' not firstOffset.
                                Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y = TotalBarLen + BinaryResources.GetDouble(69)
                                Reinforcements(row5).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                            Else
                                ' Later rows chain off the previous row by this layer's
                                ' LenOfDivision.
                                Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y = Reinforcements(row5 - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + LenOfDivision
                                Reinforcements(row5).Points(BinaryResources.GetInt(0)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(3)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                                Reinforcements(row5).Points(BinaryResources.GetInt(2)).Y = Reinforcements(row5).Points(BinaryResources.GetInt(1)).Y
                            End If
                            ' Area is the far-end section's full value, and Kind GetInt(18) marks
                            ' the far-end secondary layer, as in case 0.
                            Reinforcements(row5).Area = Sections(BinaryResources.GetInt(15)).Areas(BinaryResources.GetInt(1))
                            Reinforcements(row5).Kind = BinaryResources.GetInt(18)
                        Next
                    End If
            End Select

        End Sub

#End Region 'Methods

    End Class

#End Region 'Classes

End Module
