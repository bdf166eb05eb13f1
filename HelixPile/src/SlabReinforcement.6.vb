' Builds the bars that run along Y for the slab and stores them in Me.Reinforcements, choosing one
' of four layouts by Y_Edges. Each layout works in the same order. It divides the clear X length
' by a per-section product to get a bar count, and Define_Slab_reinforcement_table_length bounds
' the slot range s..e. A BarSegment is created in every slot, and each bar then gets a polyline of
' SlabPoint vertices with its run lengths, Span, Area and Kind. Some layouts then append edge
' groups: s moves to the old e, e advances by the group's count, and ReDim Preserve grows the
' array so bars already placed keep their slots. The counts, s, e and SW are ByRef, so the caller
' reads back the final range and the counts.
Imports System.Math

Partial Friend Module SlabReinforcement

    Partial Public Class RcSlab

        ''' <summary>
        ''' Segma, Segmai and Segmak receive the bar counts of the main set, the first edge group
        ''' and the last edge group. Each keeps the value the caller passed when its guard or branch
        ''' is not taken. On return, s and e bound the group placed last. SW is reset inside every
        ''' matching branch and anchors X for the first bar of every group. Ud supplies the unit
        ''' system and Span, which multiplies every Diameters, Height and OffsetY value before it is
        ''' combined with LengthX or LengthY.
        ''' </summary>
        Public Sub Pass_to_slabReinf_Y_dir(ByRef Segma As Integer, ByRef Segmai As Integer, ByRef Segmak As Integer, ByRef e As Integer, ByRef s As Integer, ByRef SW As Double, ByRef Ud As ProjectInfoHelper.ProjectInfo2)

            ' l is the slot index shared by every loop in every branch. Its value between loops is
            ' never reused; each loop restarts it from s.
            Dim l As Integer
            ' Spacing is the X pitch of the group being built and is recomputed before each group.
            ' If a branch's diameter guard fails, it keeps the Double default 0 or the pitch of
            ' the previous group.
            Dim Spacing As Double
            ' Kalypt is taken off LengthX before bars are counted, and Diac is added to SW to
            ' place the first bar of each group. Both start from one pair of resource values.
            Dim Kalypt As Double = BinaryResources.GetDouble(434)
            Dim Diac As Double = BinaryResources.GetDouble(134)
            ' When the unit system equals the resource integer GetInt(0), both offsets switch to a
            ' second pair of resource values, so every branch below uses the unit-specific pair.
            If Ud.UnitSystem = BinaryResources.GetInt(0) Then
                Kalypt = BinaryResources.GetDouble(1739)
                Diac = BinaryResources.GetDouble(1740)
            End If

            ' Exactly one of four layouts is chosen. A Y_Edges value matching none of the labels
            ' leaves Reinforcements and every ByRef argument as the caller passed them.
            Select Case Y_Edges

                ' First layout: bent bars inclined at both ends, interleaved with straight bars,
                ' then an optional edge group from Sections(GetInt(3)) at the start of Y and one
                ' from Sections(GetInt(0)) at the far end.
                Case BinaryResources.GetInt(15)
                    'Αν δεν έχοχμε εντολή trough εξεταζουμε άνω πλευρά
                    If Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The bar count is the clear X length divided by the product of the
                        ' Diameters entry and Ud.Span, truncated with Int and converted with CInt.
                        ' With a clear length of 480 and a product of 25, the quotient 19.2 gives
                        ' Segma = 19.
                        Segma = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        ' Spacing spreads the clear length evenly over the truncated count, so for
                        ' a positive clear length it is never below the product used above. In the
                        ' example, 480 / 19 ≈ 25.26, so the 19 pitches fill the whole clear
                        ' length.
                        Spacing = (LengthX - Kalypt) / Segma
                    End If
                    ' Segma, e and s are handed over before any slot is touched, and every loop in
                    ' this branch takes its bounds from s and e as they stand after the call.
                    Call Define_Slab_reinforcement_table_length(Segma, e, s)

                    'ΕΔΩ ΥΠΟΘΕΤΩ ΟΤΙ ΕΧΩ ΕΝΤΟΛΗ ΣΧΕΔΙΑΣΗΣ ΚΑΤΑ Υ
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                        ' Every slot in the range gets a fresh BarSegment before any geometry is
                        ' written, because the loops below dereference Reinforcements(l) and ReDim
                        ' its Points without creating it. IsSecondary, HasStartHook and Rebar are
                        ' the same for both families of the main set.
                        Me.Reinforcements(l) = New BarSegment
                        Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                    Next


                    ' SW is reset here and becomes the X origin. The first straight bar, and later
                    ' the first bar of each edge group in this branch, sits at SW + Diac.
                    SW = BinaryResources.GetDouble(8)
                    ' Straight bars. This loop steps by GetInt(3) from s + GetInt(0), and the
                    ' bent-bar loop below uses the same step from s + GetInt(3), so the two
                    ' families occupy differently offset slots of one range.
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(3)
                        ' Points gets an upper bound of GetInt(3) - 1. Only the vertices indexed
                        ' GetInt(1) (start) and GetInt(0) (end) are created and set.
                        ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(3) - 1)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(1))
                        ' A straight bar runs the whole LengthY, so Depth and Span both equal
                        ' LengthY, and its vertices sit at Y = GetDouble(8) and Y = LengthY.
                        Me.Reinforcements(l).Depth = LengthY
                        Me.Reinforcements(l).Span = Me.Reinforcements(l).Depth
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = LengthY
                        ' Both ends lie on the (Height − OffsetY) level scaled by Ud.Span, so the
                        ' straight bar stays level along its run.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        ' Only the first slot of the range is anchored to SW + Diac. Every later
                        ' straight bar is positioned from the straight bar GetInt(3) slots back.
                        If l = s + BinaryResources.GetInt(0) Then
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = SW + Diac
                        Else
                            ' Each straight bar is GetDouble(11) × Spacing past the start X of the
                            ' straight bar GetInt(3) slots back. The end vertex copies that X, so
                            ' the bar runs parallel to Y.
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(3)).Points(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(11) * Spacing
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        End If
                        ' In this set, Area is GetDouble(11) times the Diameters entry for
                        ' straight and bent bars alike. The edge groups store the plain Diameters
                        ' entry of their own section instead.
                        Me.Reinforcements(l).Area = BinaryResources.GetDouble(11) * Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Kind = BinaryResources.GetInt(3)
                    Next

                    ' Bent bars. Six vertices describe, in order along Y, a flat run, an inclined
                    ' run, a flat middle, a second inclined run and a closing flat run.
                    For l = s + BinaryResources.GetInt(3) To e Step BinaryResources.GetInt(3)
                        ' Points gets an upper bound of GetInt(17) - 1. The six vertices indexed
                        ' GetInt(1), GetInt(0), GetInt(3), GetInt(2), GetInt(15) and GetInt(16)
                        ' are created in their order of travel along Y.
                        ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(17) - 1)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)) = New SlabPoint
                        Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(0))
                        ' Length1 and Cover are both the GetDouble(82) fraction of LengthY and
                        ' form the flat runs at the two ends. With LengthY 600 and a fraction of
                        ' 0.1, each would be 60.
                        Me.Reinforcements(l).Length1 = BinaryResources.GetDouble(82) * LengthY
                        Me.Reinforcements(l).Cover = BinaryResources.GetDouble(82) * LengthY
                        ' Length2 is derived from Height and OffsetY with the GetDouble(11) factor
                        ' and scaled by Ud.Span, like the Z levels. Tail copies it, so both
                        ' inclined runs share one Y extent.
                        Me.Reinforcements(l).Length2 = (Me.Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY)) * Ud.Span
                        Me.Reinforcements(l).Tail = Me.Reinforcements(l).Length2
                        ' Depth is the middle flat run: LengthY less GetDouble(11) times Length1
                        ' and GetDouble(11) times Length2. It shrinks as the end runs grow, and
                        ' the last vertex's Y depends on it.
                        Me.Reinforcements(l).Depth = LengthY - BinaryResources.GetDouble(11) * Me.Reinforcements(l).Length1 - BinaryResources.GetDouble(11) * Me.Reinforcements(l).Length2
                        ' Span is the developed length of the bar. Flat runs are added as they
                        ' are, and the two inclined runs are divided by Cos of the GetDouble(231)
                        ' angle, in radians as System.Math.Cos expects. If that cosine were 0.8, a
                        ' Length2 of 12 would add 15.
                        Me.Reinforcements(l).Span = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Cover + Me.Reinforcements(l).Length2 / Cos(BinaryResources.GetDouble(231)) + Me.Reinforcements(l).Tail / Cos(BinaryResources.GetDouble(231))

                        ' Each vertex's Y is a running sum of the runs in the order Length1,
                        ' Length2, Depth, Tail, Cover, starting from GetDouble(8).
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = Me.Reinforcements(l).Length1
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail + Me.Reinforcements(l).Cover

                        ' Z profile: the first two vertices are on the OffsetY level, the middle
                        ' two on the (Height − OffsetY) level and the last two back on OffsetY.
                        ' This makes Length2 and Tail the inclined runs that Span divides by the
                        ' cosine.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span

                        ' A bent bar's X is Spacing past the start X of the slot GetInt(0) back,
                        ' which the straight-bar loop has already filled. The straight-bar loop
                        ' must therefore run first, or that slot's Points would still be Nothing.
                        ' All six vertices share this X.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X

                        ' Area uses the same doubled-by-factor rule as the straight bars. Kind
                        ' GetInt(2) differs from the Kind GetInt(3) given to straight bars, so the
                        ' two families in one range can be told apart by Kind as well as by
                        ' HasHooks.
                        Me.Reinforcements(l).Area = BinaryResources.GetDouble(11) * Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Kind = BinaryResources.GetInt(2)
                    Next

                    'Σειρά εντολών είτε απο δεξιά στά αριστερα είτε από αριστερά στά δεξιά στϊς ορατότατες πλευρές την πρώτη πλαϊνή 
                    If Me.Sections(BinaryResources.GetInt(3)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The first edge group is built only when Sections(GetInt(3)) has a
                        ' LayerAreaX entry above the GetDouble(8) threshold. Its count and Spacing
                        ' come from that section's Diameters entry in the same
                        ' truncate-then-spread way as the main set.
                        Segmai = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(3)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        Spacing = (LengthX - Kalypt) / Segmai
                        ' The new group is appended after the previous range: s takes the old e,
                        ' and e advances by Segmai plus GetInt(0), so earlier bars keep their
                        ' slots.
                        s = e
                        e = e + Segmai + BinaryResources.GetInt(0)
                        ' ReDim Preserve grows Reinforcements to an upper bound of e + GetInt(0) -
                        ' 1 and keeps every earlier BarSegment; a plain ReDim would discard the
                        ' main set.
                        ReDim Preserve Me.Reinforcements(e + BinaryResources.GetInt(0) - 1)

                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            ' As in the main set, the new slots are created before any geometry is
                            ' written. Here HasStartHook takes CBool(GetInt(0)) rather than the
                            ' main set's CBool(GetInt(1)), while Rebar still comes from
                            ' Sections(GetInt(1)).
                            Me.Reinforcements(l) = New BarSegment
                            Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(0))
                            Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                        Next
                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            ' Four vertices (upper bound GetInt(15) - 1) describe a bar with a
                            ' flat run, one inclined run and an end piece.
                            ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(15) - 1)
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(0))
                            ' Length1 and Length2 use the main bent bars' formulas. Depth is the
                            ' fixed resource value GetDouble(1) instead of a remainder of LengthY,
                            ' so this bar stops one Depth past its incline rather than spanning
                            ' LengthY.
                            Me.Reinforcements(l).Length1 = BinaryResources.GetDouble(82) * LengthY
                            Me.Reinforcements(l).Length2 = (Me.Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY)) * Ud.Span
                            Me.Reinforcements(l).Depth = BinaryResources.GetDouble(1)
                            ' Span adds the slant length of Length2, divided by Cos of the
                            ' GetDouble(231) angle, to the two flat runs. The start piece Length1
                            ' and the end piece Depth count as they are.
                            Me.Reinforcements(l).Span = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 / Cos(BinaryResources.GetDouble(231)) + Me.Reinforcements(l).Depth

                            ' Y again accumulates from GetDouble(8): Length1, then Length2, then
                            ' Depth, so the last vertex sits at Length1 + Length2 + Depth.
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = Me.Reinforcements(l).Length1
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth

                            ' Z uses OffsetY, like the main bars and Length2 above.
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span

                            ' The first bar of the group restarts at SW + Diac, reusing the SW
                            ' reset earlier in this branch. The others step by the plain Spacing
                            ' from the slot GetInt(0) back, since this group has no interleaved
                            ' second family.
                            If l = s + BinaryResources.GetInt(0) Then
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            Else
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            End If

                            ' Area is this section's Diameters entry without the GetDouble(11)
                            ' factor used in the main set, and Kind GetInt(16) marks bars of this
                            ' group.
                            Me.Reinforcements(l).Area = Me.Sections(BinaryResources.GetInt(3)).Diameters(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).Kind = BinaryResources.GetInt(16)

                        Next
                    End If

                    'Σειρά εντολών είτε απο δεξιά στά αριστερα είτε από αριστερά στά δεξιά στϊς ορατότατες πλευρές την πλαϊνή τελευταία
                    If Me.Sections(BinaryResources.GetInt(0)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The last edge group is taken from Sections(GetInt(0)) when its
                        ' LayerAreaX entry passes the GetDouble(8) test. It is appended after
                        ' whichever group ended at e, either the main set or the first edge group
                        ' if that one was built.
                        Segmak = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(0)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        Spacing = (LengthX - Kalypt) / Segmak
                        ' This follows the same append pattern as the first edge group: s moves to
                        ' the old e, e advances by Segmak plus GetInt(0), and Preserve keeps
                        ' everything placed so far.
                        s = e
                        e = e + Segmak + BinaryResources.GetInt(0)
                        ReDim Preserve Me.Reinforcements(e + BinaryResources.GetInt(0) - 1)

                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            Me.Reinforcements(l) = New BarSegment
                            Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(0))
                            Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                        Next
                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            ' Four vertices again, but this bar mirrors the first edge group: its
                            ' runs are Depth, Tail and Cover, ending at LengthY.
                            ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(15) - 1)
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(0))
                            ' Cover uses the GetDouble(82) fraction of LengthY, and Tail the same
                            ' Height/OffsetY formula as Length2 elsewhere. Depth is LengthY less
                            ' GetDouble(11) copies of each, as in the first layout's bent bars.
                            Me.Reinforcements(l).Cover = BinaryResources.GetDouble(82) * LengthY
                            Me.Reinforcements(l).Tail = (Me.Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY)) * Ud.Span
                            Me.Reinforcements(l).Depth = LengthY - BinaryResources.GetDouble(11) * Me.Reinforcements(l).Tail - BinaryResources.GetDouble(11) * Me.Reinforcements(l).Cover
                            ' Span counts the inclined Tail by its slant length, dividing by Cos
                            ' of the GetDouble(231) angle, and adds Depth and Cover as they are.
                            Me.Reinforcements(l).Span = Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail / Cos(BinaryResources.GetDouble(231)) + Me.Reinforcements(l).Cover
                            ' Y values are measured back from LengthY, so the final vertex always
                            ' lands on LengthY whatever Depth comes to. The first vertex sits at
                            ' LengthY − Cover − Tail − Depth.
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = LengthY - Me.Reinforcements(l).Cover - Me.Reinforcements(l).Tail - Me.Reinforcements(l).Depth
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = LengthY - Me.Reinforcements(l).Cover - Me.Reinforcements(l).Tail
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Y = LengthY - Me.Reinforcements(l).Cover
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Y = LengthY
                            ' Z drops from (Height − OffsetY) to OffsetY between the second and
                            ' third points, so Tail is the inclined run. This group uses OffsetY,
                            ' as the first-edge group does.
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            ' X placement repeats the first edge group's pattern: SW + Diac for
                            ' the first slot, then Spacing per slot from the slot GetInt(0) back.
                            If l = s + BinaryResources.GetInt(0) Then
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            Else
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            End If
                            ' Area comes from Sections(GetInt(0)), and Kind GetInt(15) separates
                            ' this group from the first edge group, which uses Kind GetInt(16) and
                            ' the area of Sections(GetInt(3)).
                            Me.Reinforcements(l).Area = Me.Sections(BinaryResources.GetInt(0)).Diameters(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).Kind = BinaryResources.GetInt(15)
                        Next
                    End If

                ' Straight-bar-only layout. No bent bars or edge groups are added, so on return
                ' s..e is the range left by Define_Slab_reinforcement_table_length, and Segmai and
                ' Segmak keep the caller's values.
                Case BinaryResources.GetInt(15) + 3
                    If Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        Segma = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        Spacing = (LengthX - Kalypt) / Segma
                    End If
                    ' This is the same count-then-size handoff as the first layout, and the only
                    ' sizing this branch does.
                    Call Define_Slab_reinforcement_table_length(Segma, e, s)

                    'ΕΔΩ ΥΠΟΘΕΤΩ ΟΤΙ ΕΧΩ ΕΝΤΟΛΗ ΣΧΕΔΙΑΣΗΣ ΚΑΤΑ Υ
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                        ' Every slot gets its BarSegment here with the main set's flags before any
                        ' Points are allocated below.
                        Me.Reinforcements(l) = New BarSegment
                        Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                    Next


                    ' SW is reset so the first straight bar starts at SW + Diac, as in the other
                    ' layouts.
                    SW = BinaryResources.GetDouble(8)
                    ' Every slot is visited here with step GetInt(0), so each straight bar is
                    ' Spacing past the one before it, unlike the interleaved step of the layouts
                    ' that also have bent bars.
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                        ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(3) - 1)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Depth = LengthY
                        Me.Reinforcements(l).Span = Me.Reinforcements(l).Depth
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = LengthY


                        ' Both vertices sit on the (Height − OffsetY) level, as in the first
                        ' layout's straight bars.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        If l = s + BinaryResources.GetInt(0) Then
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = SW + Diac
                        Else
                            ' X is taken from the start vertex of the previous slot, which this
                            ' same loop filled one pass earlier.
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        End If
                        ' Area is the plain Diameters entry, without the GetDouble(11) factor that
                        ' the interleaved layouts apply.
                        Me.Reinforcements(l).Area = Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Kind = BinaryResources.GetInt(3)
                    Next

                ' Third layout: bent bars inclined only at the far Y end, interleaved with
                ' straight bars, then the last edge group from Sections(GetInt(0)). There is no
                ' first edge group, so Segmai keeps the caller's value.
                Case BinaryResources.GetInt(15) + 1
                    'Αν δεν έχοχμε εντολή trough εξεταζουμε άνω πλευρά
                    If Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The main-set count and Spacing are computed as in the first layout, and
                        ' only when the Diameters entry passes the GetDouble(8) test.
                        Segma = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        Spacing = (LengthX - Kalypt) / Segma
                    End If
                    Call Define_Slab_reinforcement_table_length(Segma, e, s)


                    'ΕΔΩ ΥΠΟΘΕΤΩ ΟΤΙ ΕΧΩ ΕΝΤΟΛΗ ΣΧΕΔΙΑΣΗΣ ΚΑΤΑ Υ
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                        ' The slots are created with the main set's flags before either family
                        ' writes geometry into them.
                        Me.Reinforcements(l) = New BarSegment
                        Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                    Next


                    ' SW is reset so the straight bars and the later edge group share one X
                    ' origin.
                    SW = BinaryResources.GetDouble(8)
                    ' Straight bars at the interleaved step, placed exactly as in the first
                    ' layout: level at (Height − OffsetY), with X advancing by GetDouble(11) ×
                    ' Spacing.
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(3)
                        ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(3) - 1)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Depth = LengthY
                        Me.Reinforcements(l).Span = Me.Reinforcements(l).Depth
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = LengthY
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        If l = s + BinaryResources.GetInt(0) Then
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = SW + Diac
                        Else
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(3)).Points(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(11) * Spacing
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        End If
                        Me.Reinforcements(l).Area = BinaryResources.GetDouble(11) * Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Kind = BinaryResources.GetInt(3)
                    Next

                    'Σειρά εντολών είτε απο δεξιά στά αριστερα είτε από αριστερά στά δεξιά στϊς ορατότατες πλευρές
                    For l = s + BinaryResources.GetInt(3) To e Step BinaryResources.GetInt(3)
                        ' Six vertices as in the first layout's bent bars. Only the run lengths
                        ' and the Z profile differ.
                        ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(17) - 1)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)) = New SlabPoint
                        Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(0))
                        ' Length1 and Length2 take the GetDouble(8) value used for the start Y,
                        ' instead of the fraction and incline of the first layout. Cover and Tail
                        ' keep those formulas.
                        Me.Reinforcements(l).Length1 = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Cover = BinaryResources.GetDouble(82) * LengthY
                        Me.Reinforcements(l).Length2 = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Tail = (Me.Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY)) * Ud.Span
                        ' Depth subtracts one Tail and one Cover, the single far-end incline and
                        ' its flat run, rather than GetDouble(11) copies of each as in the first
                        ' layout.
                        Me.Reinforcements(l).Depth = LengthY - Me.Reinforcements(l).Tail - Me.Reinforcements(l).Cover
                        ' Span uses the same five-term sum as the first layout, so Length1 and
                        ' Length2 still enter it, with Length2 divided by the cosine.
                        Me.Reinforcements(l).Span = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Cover + Me.Reinforcements(l).Length2 / Cos(BinaryResources.GetDouble(231)) + Me.Reinforcements(l).Tail / Cos(BinaryResources.GetDouble(231))
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = Me.Reinforcements(l).Length1
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail + Me.Reinforcements(l).Cover

                        ' Z stays on the (Height − OffsetY) level for the first four vertices and
                        ' drops to OffsetY only for the last two, so Tail is the one inclined run.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span

                        ' X follows the start vertex of the slot GetInt(0) back by Spacing, which
                        ' requires the straight-bar loop above to have filled that slot already.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X

                        Me.Reinforcements(l).Area = BinaryResources.GetDouble(11) * Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Kind = BinaryResources.GetInt(2)
                    Next

                    'Σειρά εντολών είτε απο δεξιά στά αριστερα είτε από αριστερά στά δεξιά στϊς ορατότατες πλευρές την πλαϊνή τελευταία
                    If Me.Sections(BinaryResources.GetInt(0)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The last edge group is built and appended exactly as in the first
                        ' layout, after the main range instead of after a first edge group.
                        Segmak = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(0)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        Spacing = (LengthX - Kalypt) / Segmak
                        ' s takes the end of the main range, so the edge bars follow the
                        ' interleaved set without overlap.
                        s = e
                        e = e + Segmak + BinaryResources.GetInt(0)
                        ReDim Preserve Me.Reinforcements(e + BinaryResources.GetInt(0) - 1)

                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            Me.Reinforcements(l) = New BarSegment
                            Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(0))
                            Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                        Next
                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(15) - 1)
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(0))
                            Me.Reinforcements(l).Cover = BinaryResources.GetDouble(82) * LengthY
                            Me.Reinforcements(l).Tail = (Me.Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY)) * Ud.Span
                            Me.Reinforcements(l).Depth = LengthY - BinaryResources.GetDouble(11) * Me.Reinforcements(l).Tail - BinaryResources.GetDouble(11) * Me.Reinforcements(l).Cover
                            Me.Reinforcements(l).Span = Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail / Cos(BinaryResources.GetDouble(231)) + Me.Reinforcements(l).Cover
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = LengthY - Me.Reinforcements(l).Cover - Me.Reinforcements(l).Tail - Me.Reinforcements(l).Depth
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = LengthY - Me.Reinforcements(l).Cover - Me.Reinforcements(l).Tail
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Y = LengthY - Me.Reinforcements(l).Cover
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Y = LengthY
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            If l = s + BinaryResources.GetInt(0) Then
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            Else
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            End If
                            Me.Reinforcements(l).Area = Me.Sections(BinaryResources.GetInt(0)).Diameters(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).Kind = BinaryResources.GetInt(15)
                        Next
                    End If

                ' Fourth layout: bent bars inclined only at the start of Y, interleaved with
                ' straight bars, then the first edge group from Sections(GetInt(3)). Segmak is not
                ' touched in this branch.
                Case BinaryResources.GetInt(15) + 2
                    If Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        Segma = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        Spacing = (LengthX - Kalypt) / Segma
                    End If
                    ' This is the same count-then-size handoff as the other layouts.
                    Call Define_Slab_reinforcement_table_length(Segma, e, s)

                    'ΕΔΩ ΥΠΟΘΕΤΩ ΟΤΙ ΕΧΩ ΕΝΤΟΛΗ ΣΧΕΔΙΑΣΗΣ ΚΑΤΑ Υ
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                        ' The slots are created with the main set's flags before the two families
                        ' fill them.
                        Me.Reinforcements(l) = New BarSegment
                        Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                    Next


                    ' SW is reset so the straight bars and the following edge group start from SW
                    ' + Diac.
                    SW = BinaryResources.GetDouble(8)
                    ' Straight bars at the interleaved step, level on (Height − OffsetY), with X
                    ' advancing by GetDouble(11) × Spacing from the straight bar GetInt(3) slots
                    ' back.
                    For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(3)
                        ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(3) - 1)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Depth = LengthY
                        Me.Reinforcements(l).Span = Me.Reinforcements(l).Depth
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = LengthY
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        If l = s + BinaryResources.GetInt(0) Then
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = SW + Diac
                        Else
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(3)).Points(BinaryResources.GetInt(1)).X + BinaryResources.GetDouble(11) * Spacing
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        End If
                        Me.Reinforcements(l).Area = BinaryResources.GetDouble(11) * Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Kind = BinaryResources.GetInt(3)
                    Next

                    'Σειρά εντολών είτε απο δεξιά στά αριστερα είτε από αριστερά στά δεξιά 
                    For l = s + BinaryResources.GetInt(3) To e Step BinaryResources.GetInt(3)
                        ' Six vertices, as for the other bent bars, are built with the runs of
                        ' this layout.
                        ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(17) - 1)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)) = New SlabPoint
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)) = New SlabPoint
                        Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(0))
                        ' Here Cover and Tail take the GetDouble(8) value, while Length1 and
                        ' Length2 keep the first layout's formulas. Depth removes one Length1 and
                        ' one Length2 from LengthY.
                        Me.Reinforcements(l).Length1 = BinaryResources.GetDouble(82) * LengthY
                        Me.Reinforcements(l).Cover = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Length2 = (Me.Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY)) * Ud.Span
                        Me.Reinforcements(l).Tail = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Depth = LengthY - Me.Reinforcements(l).Length1 - Me.Reinforcements(l).Length2
                        ' Span keeps the five-term sum, so Cover and the slant of Tail still enter
                        ' it alongside Length1, Depth and Length2's slant length.
                        Me.Reinforcements(l).Span = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Cover + Me.Reinforcements(l).Length2 / Cos(BinaryResources.GetDouble(231)) + Me.Reinforcements(l).Tail / Cos(BinaryResources.GetDouble(231))
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = Me.Reinforcements(l).Length1
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth + Me.Reinforcements(l).Tail + Me.Reinforcements(l).Cover

                        ' Z starts on OffsetY for the first two vertices and stays on (Height −
                        ' OffsetY) from the third vertex to the last, so Length2 is the only
                        ' inclined run.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span

                        ' Each bent bar sits Spacing past the slot GetInt(0) back, which the
                        ' straight-bar loop above has already placed.
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(15)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                        Me.Reinforcements(l).Points(BinaryResources.GetInt(16)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X

                        Me.Reinforcements(l).Area = BinaryResources.GetDouble(11) * Me.Sections(BinaryResources.GetInt(1)).Diameters(BinaryResources.GetInt(1))
                        Me.Reinforcements(l).Kind = BinaryResources.GetInt(2)
                    Next

                    'Σειρά εντολών είτε απο δεξιά στά αριστερα είτε από αριστερά στά δεξιά στην πλαϊνή επόμενη 
                    If Me.Sections(BinaryResources.GetInt(3)).LayerAreaX(BinaryResources.GetInt(1)) > BinaryResources.GetDouble(8) Then
                        ' The first edge group uses the same construction as in the first layout,
                        ' appended after the main set with ReDim Preserve.
                        Segmai = CInt(Int((LengthX - Kalypt) / (Me.Sections(BinaryResources.GetInt(3)).Diameters(BinaryResources.GetInt(1)) * Ud.Span)))
                        Spacing = (LengthX - Kalypt) / Segmai
                        ' s takes the end of the main range before e advances by Segmai plus
                        ' GetInt(0), so the new slots follow the interleaved bars.
                        s = e
                        e = e + Segmai + BinaryResources.GetInt(0)
                        ReDim Preserve Me.Reinforcements(e + BinaryResources.GetInt(0) - 1)


                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            Me.Reinforcements(l) = New BarSegment
                            Me.Reinforcements(l).IsSecondary = CBool(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).HasStartHook = CBool(BinaryResources.GetInt(0))
                            Me.Reinforcements(l).Rebar = Me.Sections(BinaryResources.GetInt(1)).BottomRebars2(BinaryResources.GetInt(1))
                        Next
                        ' Four-vertex bars with a flat run, a rise to (Height − OffsetY) and an
                        ' end piece of fixed length GetDouble(1), as in the first layout's first
                        ' edge group.
                        For l = s + BinaryResources.GetInt(0) To e Step BinaryResources.GetInt(0)
                            ReDim Me.Reinforcements(l).Points(BinaryResources.GetInt(15) - 1)
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)) = New SlabPoint
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)) = New SlabPoint
                            Me.Reinforcements(l).HasHooks = CBool(BinaryResources.GetInt(0))
                            Me.Reinforcements(l).Length1 = BinaryResources.GetDouble(82) * LengthY
                            Me.Reinforcements(l).Length2 = (Me.Sections(BinaryResources.GetInt(1)).Height - BinaryResources.GetDouble(11) * (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY)) * Ud.Span
                            Me.Reinforcements(l).Depth = BinaryResources.GetDouble(1)
                            Me.Reinforcements(l).Span = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 / Cos(BinaryResources.GetDouble(231)) + Me.Reinforcements(l).Depth

                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Y = BinaryResources.GetDouble(8)
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Y = Me.Reinforcements(l).Length1
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Y = Me.Reinforcements(l).Length1 + Me.Reinforcements(l).Length2 + Me.Reinforcements(l).Depth

                            Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).Z = Me.Sections(BinaryResources.GetInt(1)).OffsetY * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span
                            Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).Z = (Me.Sections(BinaryResources.GetInt(1)).Height - Me.Sections(BinaryResources.GetInt(1)).OffsetY) * Ud.Span

                            ' The first bar of the group restarts at SW + Diac, and the rest step
                            ' by Spacing from the previous slot of this group.
                            If l = s + BinaryResources.GetInt(0) Then
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = SW + Diac
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            Else
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X = Me.Reinforcements(l - BinaryResources.GetInt(0)).Points(BinaryResources.GetInt(1)).X + Spacing
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(0)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(3)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                                Me.Reinforcements(l).Points(BinaryResources.GetInt(2)).X = Me.Reinforcements(l).Points(BinaryResources.GetInt(1)).X
                            End If

                            ' Area and Kind GetInt(16) match the first layout's first edge group,
                            ' so bars from either layout's start-edge group carry the same Kind.
                            Me.Reinforcements(l).Area = Me.Sections(BinaryResources.GetInt(3)).Diameters(BinaryResources.GetInt(1))
                            Me.Reinforcements(l).Kind = BinaryResources.GetInt(16)

                        Next
                    End If

            End Select

        End Sub

    End Class

End Module
