' Builds the bar layouts of a rectangular slab and appends them to the shared Reinforcements array
' of RcSlab, one call per layer and direction. Each routine grows the array, creates the
' BarSegment objects with their flags and rebar in a first loop, and fills the two SlabPoints,
' lengths, area and kind code of each bar in a second loop. Bar counts come from dividing LengthX
' or LengthY by a pitch read from Sections and scaled by a span factor. Each bar's cross
' coordinate is the previous bar's plus that pitch, so slots must be filled in ascending index
' order. firstIndex and lastIndex are passed by reference so a caller can chain passes, and on
' return they bound the last range appended.
Partial Friend Module SlabReinforcement

    Partial Public Class RcSlab

        ''' <summary>
        ''' Appends one run of straight X-direction bars spread across LengthY, using the pitch
        ''' Sections(GetInt(1)).Areas(GetInt(1)). On entry lastIndex must be the last slot already
        ''' used in Reinforcements. On return firstIndex holds that old value, lastIndex holds the
        ''' end of the new run, and startOffset is reset.
        ''' </summary>
        Public Sub Pass_secondary_SlabReinf_Xdir(ByRef lastIndex As Double, ByRef firstIndex As Double, ByRef startOffset As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim barIndex As Integer

            ' edgeDistance is added to startOffset to place the first bar. When info.UnitSystem
            ' equals the table integer at index 0, a second table value replaces it, so both unit
            ' systems run through the same code.
            Dim edgeDistance = BinaryResources.GetDouble(69)
            If info.UnitSystem = BinaryResources.GetInt(0) Then edgeDistance = BinaryResources.GetDouble(1739)

            Dim barCount As Integer
            ' The count is only computed when the pitch is above the threshold at GetDouble(8).
            ' Otherwise barCount stays 0 and the range still grows by GetDouble(9) slots. Example:
            ' LengthY 6.0, pitch 0.35 and Span 1 give Int(17.14) = 17, because Int floors and
            ' drops the partial pitch.
            If Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                barCount = Int(LengthY / (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * info.Span))
            End If

            ' The new run starts right after the caller's previous end. lastIndex is a Double
            ' here, so CInt is needed when it sizes the array.
            firstIndex = lastIndex
            lastIndex = lastIndex + barCount + BinaryResources.GetDouble(9)

            startOffset = BinaryResources.GetDouble(8)

            ' Preserve keeps the bars written by earlier passes, and only the new slots past the
            ' old end start out empty.
            ReDim Preserve Reinforcements(CInt(lastIndex) + BinaryResources.GetInt(0) - 1)

            ' The first loop only allocates segments and sets flags. Geometry is filled in a
            ' separate loop so that every slot in the range exists before any bar reads its
            ' predecessor.
            For barIndex = firstIndex + BinaryResources.GetDouble(9) To lastIndex Step BinaryResources.GetInt(0)
                Reinforcements(barIndex) = New BarSegment
                Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(0))
                Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).IsBent2 = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
            Next
            For barIndex = firstIndex + BinaryResources.GetDouble(9) To lastIndex Step BinaryResources.GetInt(0)
                ' Points is sized from the table integer at index 3, but only the entries at
                ' GetInt(1) and GetInt(0) receive SlabPoint objects. Those two entries are the
                ' bar's ends.
                ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint

                ' A straight bar covers the whole slab along X, so Depth and Span are both
                ' LengthX.
                Reinforcements(barIndex).Depth = LengthX
                Reinforcements(barIndex).Span = Reinforcements(barIndex).Depth

                Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))

                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = LengthX

                ' Both ends sit at the same level, Height minus OffsetX. In the secondary passes
                ' this level is not multiplied by info.Span.
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX

                ' Only the first bar of the run is anchored absolutely, at startOffset plus
                ' edgeDistance. startOffset was reset just before, so the anchor depends only on
                ' edgeDistance.
                If barIndex = firstIndex + BinaryResources.GetDouble(9) Then
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = startOffset + edgeDistance
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = startOffset + edgeDistance
                Else
                    ' Each later bar adds one pitch times Span to the previous bar's Y. Example:
                    ' first Y 0.05, pitch 0.2 and Span 1 give 0.25, 0.45, 0.65 and so on. Both
                    ' ends share the Y, which keeps the bar parallel to X.
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * info.Span
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y
                End If

                ' Area stores the pitch value itself, and Kind takes the table integer at index 1
                ' as the code for this run.
                Reinforcements(barIndex).Area = Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Kind = BinaryResources.GetInt(1)

            Next

        End Sub

        ''' <summary>
        ''' Mirrors the X-direction secondary pass with the axes swapped. It spreads bars over
        ''' LengthX using Diameters(GetInt(1)) as the pitch, takes rebar from BottomRebars2, sets
        ''' the level from OffsetY and uses kind code GetInt(3). startOffset is reset after the
        ''' segments are created but still before any position is computed.
        ''' </summary>
        Public Sub Pass_secondary_SlabReinf_Ydir(ByRef lastIndex As Double, ByRef firstIndex As Double, ByRef startOffset As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim barIndex As Integer

            ' The same unit-dependent edge distance as in the X pass offsets the first bar's X.
            Dim edgeDistance = BinaryResources.GetDouble(69)
            If info.UnitSystem = BinaryResources.GetInt(0) Then edgeDistance = BinaryResources.GetDouble(1739)

            Dim barCount As Integer
            ' Example: LengthX 4.5, pitch 0.15 and Span 1 give 30 bars. A pitch at or below the
            ' threshold leaves barCount at 0.
            If Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                barCount = Int(LengthX / (Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * info.Span))
            End If

            firstIndex = lastIndex
            lastIndex = lastIndex + barCount + BinaryResources.GetDouble(9)

            ReDim Preserve Reinforcements(CInt(lastIndex) + BinaryResources.GetInt(0) - 1)

            For barIndex = firstIndex + BinaryResources.GetDouble(9) To lastIndex Step BinaryResources.GetInt(0)
                Reinforcements(barIndex) = New BarSegment
                ' IsSecondary is read from a different table index than in the X pass, which marks
                ' the bars of the two directions differently.
                Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).IsBent2 = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(1))

                Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
            Next

            startOffset = BinaryResources.GetDouble(8)
            For barIndex = firstIndex + BinaryResources.GetDouble(9) To lastIndex Step BinaryResources.GetInt(0)
                ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint

                Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))
                ' Bars run the full LengthY, from Y = GetDouble(8) to Y = LengthY.
                Reinforcements(barIndex).Depth = LengthY
                Reinforcements(barIndex).Span = Reinforcements(barIndex).Depth

                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = LengthY

                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY

                ' The first bar's X is startOffset plus edgeDistance. Each later X adds
                ' Diameters(GetInt(1)) times Span to its predecessor's X.
                If barIndex = firstIndex + BinaryResources.GetDouble(9) Then
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = startOffset + edgeDistance
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = startOffset + edgeDistance
                Else
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * info.Span
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X
                End If

                ' Area again holds the pitch value, and Kind uses index 3 so later code can tell
                ' these bars from the X run.
                Reinforcements(barIndex).Area = Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Kind = BinaryResources.GetInt(3)
            Next

        End Sub

        ''' <summary>
        ''' Lays out the main X-direction bars across LengthY, with optional broken bars between
        ''' them and optional edge bars at the start and end of the span, chosen by X_Edges. The
        ''' order of steps matters. Flags are chosen first, then the main count, the table length,
        ''' the main bars and the broken bars, and only then the start and end runs, which overwrite
        ''' barSpacing, firstIndex and lastIndex. mainCount, startCount, endCount and edgeOffset are
        ''' written back to the caller.
        ''' </summary>
        Public Sub Pass_to_slabReinf_X_dir_NoBrokenReinforcement(ByRef mainCount As Integer, ByRef startCount As Integer, ByRef endCount As Integer, ByRef lastIndex As Integer, ByRef firstIndex As Integer, ByRef edgeOffset As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim barIndex As Integer
            Dim barSpacing As Double
            ' sideCover is subtracted from LengthY before bars are counted, and firstBarY is the Y
            ' of the first main bar. Both switch to other table values for the second unit system.
            Dim sideCover = BinaryResources.GetDouble(434)
            Dim firstBarY = BinaryResources.GetDouble(134)
            If info.UnitSystem = BinaryResources.GetInt(0) Then sideCover = BinaryResources.GetDouble(1739) : firstBarY = BinaryResources.GetDouble(1740)

            ' All three flags start as False, so any X_Edges value not matched below yields plain
            ' main bars only.
            Dim hasBrokenBars = False : Dim hasStartBars = False : Dim hasEndBars = False

            ' The X_Edges mapping: 0 sets all three flags, 1 sets broken and start bars, 2 sets
            ' broken and end bars, and 3 sets only the broken flag, from a different table index.
            Select Case X_Edges
                Case 0
                    hasBrokenBars = CBool(BinaryResources.GetInt(0)) : hasStartBars = CBool(BinaryResources.GetInt(0)) : hasEndBars = CBool(BinaryResources.GetInt(0))
                Case 3
                    hasBrokenBars = CBool(BinaryResources.GetInt(1))
                Case 1
                    hasBrokenBars = CBool(BinaryResources.GetInt(0)) : hasStartBars = CBool(BinaryResources.GetInt(0))
                Case 2
                    hasBrokenBars = CBool(BinaryResources.GetInt(0)) : hasEndBars = CBool(BinaryResources.GetInt(0))
            End Select

            ' The defaults for spacingFactor and barStep assume broken bars are present. They are
            ' reset below when broken bars are dropped.
            Dim spacingFactor = BinaryResources.GetDouble(11)

            Dim barStep As Integer = BinaryResources.GetInt(3)

            ' Broken bars are kept only when the main pitch exceeds GetDouble(17) times the
            ' section's Ratio. Example: if that product is 0.3, a pitch of 0.2 falls back to plain
            ' bars.
            If hasBrokenBars Then
                If Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(17) * Sections(BinaryResources.GetInt(1)).Ratio Then
                    hasBrokenBars = CBool(BinaryResources.GetInt(1))
                Else
                    hasBrokenBars = False
                End If
            End If

            ' Without broken bars the main loop must visit every slot, so the stride and the area
            ' factor switch to their single-bar values.
            If hasBrokenBars = False Then
                spacingFactor = BinaryResources.GetDouble(9) : barStep = BinaryResources.GetInt(0)
            End If

            ' Example: LengthY − sideCover = 4.9 with pitch 0.15 and Span 1 gives mainCount
            ' Int(32.67) = 32, and barSpacing 4.9 / 32 ≈ 0.153 spreads the remainder evenly. If
            ' the pitch fails the test, mainCount keeps the caller's value and barSpacing stays 0.
            If Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                mainCount = Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * info.Span))
                barSpacing = (LengthY - sideCover) / mainCount  'Added 29/03/2017
            End If

            ' The loops that follow run from firstIndex to lastIndex as they stand after this
            ' call.
            Define_Slab_reinforcement_table_length(mainCount, lastIndex, firstIndex)
            ' Every slot in the range gets a fresh segment, including slots the broken-bar pass
            ' rewrites later. That pass replaces only the points and geometry, so Rebar and
            ' HasStartHook set here carry over.
            For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                Reinforcements(barIndex) = New BarSegment
                Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(0))
                Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
            Next

            ' edgeOffset is the width left over after mainCount whole pitches, divided by
            ' GetDouble(11). Example: LengthY 5.0, 32 bars and pitch 0.15 leave 0.2 before the
            ' division. The main bars do not use it, but the first start and end bars add it to
            ' firstBarY.
            edgeOffset = (LengthY - mainCount * (Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * info.Span)) / BinaryResources.GetDouble(11)
            ' With broken bars the stride is barStep, so skipped slots keep only their bare
            ' segment here. Each placed bar lies barStep pitches beyond the slot barStep below it.
            For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step barStep
                ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint

                Reinforcements(barIndex).Depth = LengthX
                Reinforcements(barIndex).Span = Reinforcements(barIndex).Depth
                Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = LengthX
                ' The main bars' level and pitch are scaled by CountryLookup.GeneralInfo().Span,
                ' while the broken and edge bars in the same routine use info.Span.
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * CountryLookup.GeneralInfo().Span
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * CountryLookup.GeneralInfo().Span

                ' The first main bar sits at firstBarY with no edgeOffset added.
                If barIndex = firstIndex + BinaryResources.GetInt(0) Then
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = firstBarY
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = firstBarY
                Else
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = Reinforcements(barIndex - barStep).Points(BinaryResources.GetInt(1)).Y + barStep * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1)) * CountryLookup.GeneralInfo().Span
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y
                End If

                ' Area is the pitch times spacingFactor, so with broken bars active each straight
                ' bar records the factored share.
                Reinforcements(barIndex).Area = spacingFactor * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Kind = BinaryResources.GetInt(1)
            Next


            ' The broken-bar pass walks from firstIndex + GetInt(3) with stride GetInt(3). Each
            ' bar reads the Y of slot barIndex − GetInt(0), which the main loop must already have
            ' given Points. The pass has to run before the start block, which replaces barSpacing
            ' with the start layer's value.
            If hasBrokenBars Then
                For barIndex = firstIndex + BinaryResources.GetInt(3) To lastIndex Step BinaryResources.GetInt(3)
                    ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint

                    Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(0))
                    Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))
                    ' Length1 and Cover are the flat end pieces, GetDouble(82) times LengthX at
                    ' each end. Length2 and Tail are the same rise, derived from the section
                    ' Height and OffsetX and scaled by info.Span.
                    Reinforcements(barIndex).Length1 = BinaryResources.GetDouble(82) * LengthX
                    Reinforcements(barIndex).Cover = BinaryResources.GetDouble(82) * LengthX
                    Reinforcements(barIndex).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * info.Span
                    Reinforcements(barIndex).Tail = Reinforcements(barIndex).Length2
                    ' Depth is what remains of LengthX after subtracting GetDouble(11) times each
                    ' end piece and each rise.
                    Reinforcements(barIndex).Depth = LengthX - BinaryResources.GetDouble(11) * Reinforcements(barIndex).Length1 - BinaryResources.GetDouble(11) * Reinforcements(barIndex).Length2
                    ' Span is the bar's developed length. Each sloped leg is divided by Math.Cos
                    ' of the angle at GetDouble(231), in radians. Example: a rise of 0.1 at cosine
                    ' 0.707 adds about 0.141.
                    Reinforcements(barIndex).Span = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Depth + Reinforcements(barIndex).Cover + Reinforcements(barIndex).Length2 / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(barIndex).Tail / Math.Cos(BinaryResources.GetDouble(231))

                    ' The stored points start at Length1 and end at Length1 + Length2 + Depth
                    ' along X.
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = Reinforcements(barIndex).Length1
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Length2 + Reinforcements(barIndex).Depth
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * info.Span
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX) * info.Span
                    ' The Y comes from the neighbouring slot plus the evenly spread barSpacing,
                    ' not the raw pitch, so broken bars sit between main bars on the adjusted
                    ' grid.
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + barSpacing 'Modified 29/03/2017
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y


                    ' Broken bars record GetDouble(11) times the pitch as their area and get kind
                    ' code GetInt(19).
                    Reinforcements(barIndex).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Areas(BinaryResources.GetInt(1))
                    Reinforcements(barIndex).Kind = BinaryResources.GetInt(19)
                Next
            End If



            ' The start bars use the X layer area of Sections(GetInt(2)) as their pitch. When that
            ' area is not above the threshold, nothing is appended and startCount keeps the
            ' caller's value.
            If hasStartBars Then


                If Sections(BinaryResources.GetInt(2)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                    ' Example: LengthY − sideCover = 4.9 with a layer pitch of 0.25 gives
                    ' Int(19.6) = 19 bars, and barSpacing becomes 4.9 / 19 ≈ 0.258.
                    startCount = Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(2)).LayerAreaX(BinaryResources.GetInt(1)) * info.Span))
                    barSpacing = (LengthY - sideCover) / startCount  'Added 29/03/2017
                    ' The run is appended after the current end, and the table is grown with
                    ' Preserve so the main and broken bars survive. The caller's firstIndex and
                    ' lastIndex now describe this run.
                    firstIndex = lastIndex
                    lastIndex = lastIndex + startCount + BinaryResources.GetInt(0)
                    ReDim Preserve Reinforcements(lastIndex + BinaryResources.GetInt(0) - 1)

                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        Reinforcements(barIndex) = New BarSegment
                        Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(0))
                        Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(0))
                        Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                    Next

                    ' hookExtra is the start section's bar diameter times GetDouble(359) and
                    ' info.Span. It is rounded by Math.Round to GetInt(0) decimals, with midpoints
                    ' going to the even digit, and it extends the bar's far end.
                    Dim hookExtra As Double = Math.Round(Sections(BinaryResources.GetInt(2)).BottomRebars(BinaryResources.GetInt(1)).Diameter * BinaryResources.GetDouble(359) * info.Span, BinaryResources.GetInt(0))
                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint

                        Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))

                        ' A start bar has a flat piece of GetDouble(82) times LengthX and a rise
                        ' computed as for broken bars. Its Depth is fixed to GetDouble(1), and its
                        ' Span adds only one sloped leg.
                        Reinforcements(barIndex).Length1 = BinaryResources.GetDouble(82) * LengthX
                        Reinforcements(barIndex).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * info.Span

                        Reinforcements(barIndex).Depth = BinaryResources.GetDouble(1)
                        Reinforcements(barIndex).Span = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Depth + Reinforcements(barIndex).Length2 / Math.Cos(BinaryResources.GetDouble(231))

                        ' The bar runs from X = GetDouble(8) to Length1 + Length2 + hookExtra. Its
                        ' level is OffsetX times Span rather than Height minus OffsetX.
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = BinaryResources.GetDouble(8)
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Length2 + hookExtra
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * info.Span
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z

                        ' The first start bar sits at edgeOffset plus firstBarY. Later bars add
                        ' the start layer's barSpacing to the previous slot.
                        If barIndex = firstIndex + BinaryResources.GetInt(0) Then
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = edgeOffset + firstBarY
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y
                        Else
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + barSpacing 'Modified 29/03/2017
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y
                        End If

                        ' Area is the start layer's area, and Kind GetInt(17) marks start-edge
                        ' bars.
                        Reinforcements(barIndex).Area = Sections(BinaryResources.GetInt(2)).LayerAreaX(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).Kind = BinaryResources.GetInt(17)
                    Next
                End If
            End If

            ' The end bars mirror the start bars at the far X edge. Their pitch is the X layer
            ' area of Sections(GetInt(15)), and they are appended after whatever was written last.
            If hasEndBars = True Then


                If Sections(BinaryResources.GetInt(15)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                    endCount = Int((LengthY - sideCover) / (Sections(BinaryResources.GetInt(15)).LayerAreaX(BinaryResources.GetInt(1)) * info.Span))
                    barSpacing = (LengthY - sideCover) / endCount 'Added 29/03/2017
                    firstIndex = lastIndex
                    lastIndex = lastIndex + endCount + BinaryResources.GetInt(0)
                    ReDim Preserve Reinforcements(lastIndex + BinaryResources.GetInt(0) - 1)

                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        Reinforcements(barIndex) = New BarSegment
                        Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(0))
                        Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(0))
                        Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars(BinaryResources.GetInt(1))
                    Next

                    ' hookExtra is computed as for the start bars but from the end section's
                    ' diameter. Here it moves the bar's near end back toward the slab interior.
                    Dim hookExtra As Double = Math.Round(Sections(BinaryResources.GetInt(15)).BottomRebars(BinaryResources.GetInt(1)).Diameter * BinaryResources.GetDouble(359) * info.Span, BinaryResources.GetInt(0))
                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))

                        Reinforcements(barIndex).Cover = BinaryResources.GetDouble(82) * LengthX
                        Reinforcements(barIndex).Tail = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetX)) * info.Span
                        ' Depth is LengthX less GetDouble(11) times Tail and Cover, and Span adds
                        ' one sloped leg plus the flat Cover.
                        Reinforcements(barIndex).Depth = LengthX - BinaryResources.GetDouble(11) * Reinforcements(barIndex).Tail - BinaryResources.GetDouble(11) * Reinforcements(barIndex).Cover
                        Reinforcements(barIndex).Span = Reinforcements(barIndex).Depth + Reinforcements(barIndex).Tail / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(barIndex).Cover

                        ' The bar hangs back from the far edge. Example: LengthX 6.0, Cover 0.9,
                        ' Tail 0.15 and hookExtra 0.1 put the ends at X = 4.85 and X = 6.0.
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = LengthX - Reinforcements(barIndex).Cover - Reinforcements(barIndex).Tail - hookExtra
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = LengthX
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetX * info.Span
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z

                        ' Y placement matches the start bars: edgeOffset plus firstBarY for the
                        ' first bar, then the end layer's barSpacing.
                        If barIndex = firstIndex + BinaryResources.GetInt(0) Then
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = edgeOffset + firstBarY
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y
                        Else
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).Y + barSpacing  'Modified 29/03/2017
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y
                        End If

                        ' Kind GetInt(18) marks end-edge bars, and Area stores the end layer's
                        ' pitch value.
                        Reinforcements(barIndex).Area = Sections(BinaryResources.GetInt(15)).LayerAreaX(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).Kind = BinaryResources.GetInt(18)
                    Next
                End If
            End If
        End Sub

        ''' <summary>
        ''' The Y-direction counterpart lays main bars across LengthX with optional broken, start
        ''' and end bars. sideCover is always GetDouble(434), with no unit switch. The pitch is
        ''' Diameters(GetInt(1)), and edgeOffset is set to a fixed table value rather than a
        ''' leftover width. The broken-bar test runs after the segments are created, but still
        ''' before any geometry is placed.
        ''' </summary>
        Public Sub Pass_to_slabReinf_Y_dir_NoBrokenReinforcement(ByRef mainCount As Integer, ByRef startCount As Integer, ByRef endCount As Integer, ByRef lastIndex As Integer, ByRef firstIndex As Integer, ByRef edgeOffset As Double, ByRef info As ProjectInfoHelper.ProjectInfo2)
            Dim barIndex As Integer
            Dim barSpacing As Double
            ' Booleans declared without a value start False, so an unmatched Y_Edges value or case
            ' 3 leaves plain main bars only.
            Dim hasStartBars, hasEndBars, hasBrokenBars As Boolean

            ' Y_Edges is shifted down by GetInt(15) before matching. Case 0 enables all three
            ' flags, 1 end and broken bars, and 2 start and broken bars, which pairs 1 and 2 the
            ' other way round from X_Edges.
            Select Case Y_Edges - BinaryResources.GetInt(15)
                Case 0
                    hasStartBars = CBool(BinaryResources.GetInt(0)) : hasEndBars = CBool(BinaryResources.GetInt(0)) : hasBrokenBars = CBool(BinaryResources.GetInt(0))
                Case 1
                    hasEndBars = CBool(BinaryResources.GetInt(0)) : hasBrokenBars = CBool(BinaryResources.GetInt(0))
                Case 2
                    hasStartBars = CBool(BinaryResources.GetInt(0)) : hasBrokenBars = CBool(BinaryResources.GetInt(0))
                Case 3

            End Select

            ' Example: LengthX − GetDouble(434) = 5.9 with pitch 0.2 and Span 1 gives Int(29.5) =
            ' 29 bars and barSpacing ≈ 0.203.
            If Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                mainCount = Int((LengthX - BinaryResources.GetDouble(434)) / (Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * info.Span))
                barSpacing = (LengthX - BinaryResources.GetDouble(434)) / mainCount 'Added 29/03/2017
            End If
            ' Table sizing happens here, before the broken-bar decision, so the range size does
            ' not depend on it.
            Define_Slab_reinforcement_table_length(mainCount, lastIndex, firstIndex)
            For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                Reinforcements(barIndex) = New BarSegment
                Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
            Next
            ' edgeOffset is written here for the caller and for the first X of the main, start and
            ' end bars.
            edgeOffset = BinaryResources.GetDouble(8)
            Dim spacingFactor As Double = BinaryResources.GetDouble(11)
            Dim barStep As Integer = BinaryResources.GetInt(3)

            'Added 18/10/2017
            If hasBrokenBars Then
                ' The same keep-or-drop test as in the X direction, applied to the Diameters
                ' pitch.
                If Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(17) * Sections(BinaryResources.GetInt(1)).Ratio Then
                    hasBrokenBars = CBool(BinaryResources.GetInt(1))
                Else
                    hasBrokenBars = False
                End If
            End If

            ' When broken bars are dropped, the factor and the stride are reset in two separate
            ' checks. Both must be done before the main loop.
            If hasBrokenBars = False Then
                spacingFactor = BinaryResources.GetDouble(9)
            End If

            If hasBrokenBars = False Then
                barStep = BinaryResources.GetInt(0)
            End If

            ' With broken bars the stride skips slots that the broken pass fills afterwards.
            For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step barStep
                ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint

                Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Depth = LengthY
                Reinforcements(barIndex).Span = Reinforcements(barIndex).Depth
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = LengthY
                ' The level is Height minus OffsetY, scaled by info.Span.
                Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY) * info.Span
                Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY) * info.Span
                If barIndex = firstIndex + BinaryResources.GetInt(0) Then
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = edgeOffset + BinaryResources.GetDouble(134)
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = edgeOffset + BinaryResources.GetDouble(134)
                Else
                    ' The next X adds spacingFactor pitches to the slot barStep below. Each bar's
                    ' Area uses the same factor.
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = Reinforcements(barIndex - barStep).Points(BinaryResources.GetInt(1)).X + spacingFactor * Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * info.Span
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X
                End If

                Reinforcements(barIndex).Area = spacingFactor * Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                Reinforcements(barIndex).Kind = BinaryResources.GetInt(3)
            Next
            ' Broken bars take their X from the neighbouring slot plus barSpacing, so they rely on
            ' that slot already holding Points from the main loop.
            If hasBrokenBars Then
                For barIndex = firstIndex + BinaryResources.GetInt(3) To lastIndex Step BinaryResources.GetInt(3)
                    ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint

                    Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(1))
                    Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))
                    ' The end pieces are fractions of LengthY, and the rise uses OffsetY. Depth
                    ' and Span follow the same formula as in the X direction.
                    Reinforcements(barIndex).Length1 = BinaryResources.GetDouble(82) * LengthY
                    Reinforcements(barIndex).Cover = BinaryResources.GetDouble(82) * LengthY
                    Reinforcements(barIndex).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY)) * info.Span
                    Reinforcements(barIndex).Tail = Reinforcements(barIndex).Length2
                    Reinforcements(barIndex).Depth = LengthY - BinaryResources.GetDouble(11) * Reinforcements(barIndex).Length1 - BinaryResources.GetDouble(11) * Reinforcements(barIndex).Length2
                    Reinforcements(barIndex).Span = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Depth + Reinforcements(barIndex).Cover + Reinforcements(barIndex).Length2 / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(barIndex).Tail / Math.Cos(BinaryResources.GetDouble(231))
                    ' The stored Y runs from Length1 + Length2 to Length1 + Length2 + Depth +
                    ' Tail.
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Length2
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Length2 + Reinforcements(barIndex).Depth + Reinforcements(barIndex).Tail
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY) * info.Span
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + barSpacing 'Modified 29/03/2017
                    Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X

                    ' Area is GetDouble(11) times the pitch, and Kind GetInt(20) marks Y broken
                    ' bars.
                    Reinforcements(barIndex).Area = BinaryResources.GetDouble(11) * Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                    Reinforcements(barIndex).Kind = BinaryResources.GetInt(20)
                Next
            End If
            ' The start bars use the X layer area of Sections(GetInt(3)). If it is not above the
            ' threshold, nothing is appended and the indices stay as the main pass left them.
            If hasStartBars Then


                If Sections(BinaryResources.GetInt(3)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                    ' barSpacing is recomputed here, but the placement loop below steps by the raw
                    ' layer pitch times Span.
                    startCount = Int((LengthX - BinaryResources.GetDouble(434)) / (Sections(BinaryResources.GetInt(3)).LayerAreaX(BinaryResources.GetInt(1)) * info.Span))
                    barSpacing = (LengthX - BinaryResources.GetDouble(434)) / startCount  'Added 29/03/2017
                    firstIndex = lastIndex
                    lastIndex = lastIndex + startCount + BinaryResources.GetInt(0)
                    ReDim Preserve Reinforcements(lastIndex + BinaryResources.GetInt(0) - 1)

                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        Reinforcements(barIndex) = New BarSegment
                        Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(0))
                        Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                    Next
                    ' The second loop sets IsSecondary again after recreating Points. The value
                    ' matches the first loop.
                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                        Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).Length1 = BinaryResources.GetDouble(82) * LengthY
                        Reinforcements(barIndex).Length2 = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY)) * info.Span
                        ' Depth is fixed to GetDouble(1), and Span is the flat piece plus one
                        ' sloped leg plus Depth.
                        Reinforcements(barIndex).Depth = BinaryResources.GetDouble(1)
                        Reinforcements(barIndex).Span = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Length2 / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(barIndex).Depth

                        ' The bar runs from Y = GetDouble(8) to Length1 + Length2 + Depth, at
                        ' level OffsetY times Span.
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = Reinforcements(barIndex).Length1 + Reinforcements(barIndex).Length2 + Reinforcements(barIndex).Depth
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetY * info.Span
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z

                        ' The first start bar sits at edgeOffset plus GetDouble(134). Each later
                        ' bar adds the layer area of Sections(GetInt(3)) times Span. Example: a
                        ' pitch of 0.25 gives X offsets of 0.25, 0.50 and so on from the first
                        ' bar.
                        If barIndex = firstIndex + BinaryResources.GetInt(0) Then
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = edgeOffset + BinaryResources.GetDouble(134)
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X
                        Else
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Sections(BinaryResources.GetInt(3)).LayerAreaX(BinaryResources.GetInt(1)) * info.Span
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X
                        End If

                        ' Area is taken from Diameters(GetInt(1)) of the start section, and Kind
                        ' GetInt(16) marks Y start bars.
                        Reinforcements(barIndex).Area = Sections(BinaryResources.GetInt(3)).Diameters(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).Kind = BinaryResources.GetInt(16)
                    Next
                End If
            End If

            ' The end bars use Sections(GetInt(0)) for both the count and the pitch, and are
            ' appended after the last range written.
            If hasEndBars Then


                If Sections(BinaryResources.GetInt(0)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                    endCount = Int((LengthX - BinaryResources.GetDouble(434)) / (Sections(BinaryResources.GetInt(0)).LayerAreaX(BinaryResources.GetInt(1)) * info.Span))
                    barSpacing = (LengthX - BinaryResources.GetDouble(434)) / endCount  'Added 29/03/2017
                    firstIndex = lastIndex
                    lastIndex = lastIndex + endCount + BinaryResources.GetInt(0)
                    ReDim Preserve Reinforcements(lastIndex + BinaryResources.GetInt(0) - 1)

                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        Reinforcements(barIndex) = New BarSegment
                        Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).HasStartHook = CBool(BinaryResources.GetInt(0))
                        Reinforcements(barIndex).Rebar = Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                    Next

                    For barIndex = firstIndex + BinaryResources.GetInt(0) To lastIndex Step BinaryResources.GetInt(0)
                        ReDim Reinforcements(barIndex).Points(BinaryResources.GetInt(3) - 1)
                        Reinforcements(barIndex).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        ' HasHooks is read from index 0 here, while the other runs in this file
                        ' read index 1.
                        Reinforcements(barIndex).HasHooks = CBool(BinaryResources.GetInt(0))
                        Reinforcements(barIndex).Cover = BinaryResources.GetDouble(82) * LengthY
                        Reinforcements(barIndex).Tail = (Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Sections(BinaryResources.GetInt(1)).Height - Sections(BinaryResources.GetInt(1)).OffsetY)) * info.Span
                        Reinforcements(barIndex).Depth = BinaryResources.GetDouble(1)
                        Reinforcements(barIndex).Span = Reinforcements(barIndex).Depth + Reinforcements(barIndex).Tail / Math.Cos(BinaryResources.GetDouble(231)) + Reinforcements(barIndex).Cover
                        ' The first point sits at the far edge LengthY. The second is pulled back
                        ' by Cover, Tail and Depth. Example: LengthY 5.0, Cover 0.75, Tail 0.15
                        ' and a Depth of 1.0 end at Y = 3.1.
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Y = LengthY
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Y = LengthY - Reinforcements(barIndex).Cover - Reinforcements(barIndex).Tail - Reinforcements(barIndex).Depth
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z = Sections(BinaryResources.GetInt(1)).OffsetY * info.Span
                        Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).Z = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).Z

                        ' X placement starts at edgeOffset plus GetDouble(134) and steps by the
                        ' end section's layer area times Span.
                        If barIndex = firstIndex + BinaryResources.GetInt(0) Then
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = edgeOffset + BinaryResources.GetDouble(134)
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X
                        Else
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X = Reinforcements(barIndex - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Sections(BinaryResources.GetInt(0)).LayerAreaX(BinaryResources.GetInt(1)) * info.Span
                            Reinforcements(barIndex).Points(BinaryResources.GetInt(0)).X = Reinforcements(barIndex).Points(BinaryResources.GetInt(1)).X
                        End If

                        ' Area comes from the end section's Diameters(GetInt(1)), and Kind
                        ' GetInt(15) marks Y end bars.
                        Reinforcements(barIndex).Area = Sections(BinaryResources.GetInt(0)).Diameters(BinaryResources.GetInt(1))
                        Reinforcements(barIndex).Kind = BinaryResources.GetInt(15)
                    Next
                End If
            End If
        End Sub

    End Class

    Partial Public Class BarSegment
    End Class

End Module
