' Manages arrays of load combinations: deep-copying one array into another, writing an array to
' text as its upper bound followed by each element's own text, and reading it back by advancing a
' shared position index. Generate_LoadCombinationPermutations rebuilds a combination array from
' the largest per-section group counts, and Generate_NewLoadCombination appends one combination
' sized the same way. LoadCombinations_GenerateAllDS clones a design section and the sections
' linked to it once per combination after the user confirms. LoadCombinations_ExamineDS keeps each
' section's combination index within the array. Many steps swallow exceptions, so a failure shows
' up as an empty, partial or unchanged array rather than an error.
Partial Module FootingLoadFactors

    Public LoadCombinations() As LoadCombination

    ''' <summary>
    ''' Set at module initialization; True when the resource integer is nonzero.
    ''' </summary>
    Public IsEnabled As Boolean = CBool(BinaryResources.GetInt(0))

    ''' <summary>
    ''' Replaces the caller's target variable, because it is ByRef, with fresh LoadCombination
    ''' objects, and has each source element copy its values into its counterpart.
    ''' </summary>
    Public Sub CopyLoadCombinations(ByRef source() As LoadCombination, ByRef target() As LoadCombination, clearIfEmpty As Boolean)

        'get upper bound
        Dim i As Integer

        Try
            ' A Nothing source makes GetUpperBound throw; the catch turns that into -1 so the
            ' clearing step below still runs.
            i = source.GetUpperBound(BinaryResources.GetInt(1))
            ReDim target(i)
            For n = BinaryResources.GetInt(1) To i
                target(n) = New LoadCombination
                source(n).CopyLoadCombination(source(n), target(n))
            Next
        Catch ex As Exception
            ' A failure part-way through also lands here, so target can be left partly filled, and
            ' it is then cleared when clearIfEmpty is set.
            i = -1
        End Try

        ' And evaluates both sides. Target is set to Nothing only when clearIfEmpty is set and the
        ' upper bound is below the resource value the copy loop starts from.
        If i < BinaryResources.GetInt(1) And clearIfEmpty Then
            Try
                target = Nothing
            Catch ex As Exception
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Converts "loadCombs()" into string
    ''' </summary>
    ''' <returns>Return a string that contains the values for the load combinations.</returns>
    Public Function LoadCombinationsToString(ByRef loadCombs() As LoadCombination, ByRef format As String) As String

        'get upper bound
        Dim i As Integer
        Dim d As String
        Dim doneupto As Integer

        Try
            ' A Nothing array gives -1, so the result is only the prefix and the loop is skipped.
            doneupto = loadCombs.GetUpperBound(BinaryResources.GetInt(1))
        Catch ex As Exception
            doneupto = -1
        End Try

        ' The upper bound goes first, followed by a delimiter, so StringToLoadCombinations can
        ' read how many elements follow before parsing any of them.
        LoadCombinationsToString = CStr(doneupto) & TextDecoder.Decode("", 62127)

        If doneupto < BinaryResources.GetInt(1) Then Exit Function
        For i = BinaryResources.GetInt(1) To doneupto
            ' No separator is added between elements here, so parsing back depends on the text
            ' each element writes for itself.
            d = loadCombs(i).ToString(format)
            LoadCombinationsToString = LoadCombinationsToString & d
        Next

    End Function

    ''' <summary>
    ''' Retrieves the values of "loadCombs()" from string "text", starting from index "position"
    ''' </summary>
    Public Sub StringToLoadCombinations(ByRef loadCombs() As LoadCombination, ByRef position As Integer, ByRef text As String,
                               ByRef format As String, ByRef version As Double)

        Dim i, j As Integer
        Dim f As String


        ' Looks for the delimiter only from position onward. If it is missing, IndexOf gives -1
        ' and the Substring call throws; nothing here catches that.
        j = text.IndexOf(TextDecoder.Decode("", 57858), position)
        f = text.Substring(position, j - position)
        ' A prefix that is not numeric makes CInt throw.
        i = CInt(f)
        ' Moves position past the digits and a resource-supplied width for the delimiter, so each
        ' element starts reading at its own text.
        position += f.Length + BinaryResources.GetInt(3)

        If i >= BinaryResources.GetInt(1) Then
            ReDim loadCombs(i)
            For x = BinaryResources.GetInt(1) To i
                loadCombs(x) = New LoadCombination
                ' Each element reads its own text and advances the shared ByRef position, so
                ' elements must be read in the order they were written.
                loadCombs(x).FromString(loadCombs(x), format, position, text, version)
            Next
        Else
            Try
                ' A prefix below the start index means the writer had no elements, so the caller's
                ' array becomes Nothing instead of keeping old contents.
                loadCombs = Nothing
            Catch ex As Exception
            End Try
            Exit Sub
        End If

    End Sub

    Public Sub Generate_LoadCombinationPermutations(ByRef surcharges() As SummaryTableBuilder.DesignSection,
                                                    ByRef q As Integer,
                                                    ByRef lc() As LoadCombination,
                                                    ByRef lci As Integer,
                                                    ByRef exa As Boolean)

        Dim i, n, nsc, nr, nlcs, nlck, nmax As Integer
        Dim curarray() As Integer
        Dim pot() As Integer
        Dim rtl As String
        Dim nall As Integer
        Dim includequake As Boolean
        Dim cpermuts(,) As Integer
        Dim nall2, i1, i2, i3, i4, j As Integer

        'for each surcharge type, retrieve maximum nr & nsc
        nmax = surcharges.GetUpperBound(BinaryResources.GetInt(1))
        For i = BinaryResources.GetInt(1) To nmax
            ' nsc and nlcs begin at the Integer default of zero, so Math.Max never lets them fall
            ' below zero even when every section's count is lower.
            nr = surcharges(i).LineLoads.Count - BinaryResources.GetInt(0)
            nsc = System.Math.Max(nr, nsc)
            Try
                ' A section whose Surcharges is Nothing gives -1 here, so it cannot raise nlcs.
                nr = surcharges(i).Surcharges.Count - BinaryResources.GetInt(0)
            Catch ex As Exception
                nr = -1
            End Try
            nlcs = System.Math.Max(nr, nlcs)
        Next

        nall = -1
        includequake = CBool(BinaryResources.GetInt(1))

        nr = BinaryResources.GetInt(1)

        'for loads
        If nlcs >= BinaryResources.GetInt(1) Then
            ' nall tracks the last slot index. The first group gets nlcs slots, and the group
            ' below is appended after it.
            nall += nlcs + BinaryResources.GetInt(0)
            includequake = CBool(BinaryResources.GetInt(0))
            ReDim curarray(nall)
            ReDim pot(nall)
            For i = nr To nall
                curarray(i) = BinaryResources.GetInt(0)
                ' pot holds each slot's index within its own group, and curarray holds a resource
                ' value that marks which group the slot belongs to.
                pot(i) = i
            Next

            ' nr becomes the first slot index of the second group, so that group's pot values
            ' count from its own start.
            nr = nall + BinaryResources.GetInt(0)
        End If

        'for surcharges
        If nsc >= BinaryResources.GetInt(1) Then
            nall += nsc + BinaryResources.GetInt(0)
            includequake = CBool(BinaryResources.GetInt(0))
            ReDim Preserve curarray(nall)
            ReDim Preserve pot(nall)
            For i = nr To nall
                curarray(i) = BinaryResources.GetInt(1)
                pot(i) = i - nr
            Next
        End If

        ' Caps the slot count at lci and keeps it no lower than the start index. The ReDim
        ' Preserve lines below then drop any trailing slots beyond the cap.
        nall = System.Math.Min(nall, lci - BinaryResources.GetInt(0))
        nall = System.Math.Max(nall, BinaryResources.GetInt(1))

        ReDim Preserve curarray(nall)
        ReDim Preserve pot(nall)

        If includequake Then
            ' A resource base raised to the number of slots gives the combination count; otherwise
            ' only the start index is allocated.
            nlck = CInt(BinaryResources.GetDouble(11) ^ CDbl(nall + BinaryResources.GetInt(0)))
        Else
            nlck = BinaryResources.GetInt(1)
        End If

        ' Preserve keeps existing elements, but the loop below replaces every element from the
        ' start index with a new combination.
        ReDim Preserve lc(nlck)

        For i = BinaryResources.GetInt(1) To nlck
            lc(i) = New LoadCombination(BinaryResources.GetInt(1), TextDecoder.Decode("", 62824) & CStr(i), nsc, nlcs, CBool(BinaryResources.GetInt(0)))
        Next

        'total number of permutations
        If includequake Then
            If nlck > BinaryResources.GetInt(1) Then
                nlcs = nlck - BinaryResources.GetInt(0)
                i1 = BinaryResources.GetInt(1)
                ' One row per slot and one column per combination; each cell records whether that
                ' slot is marked in that combination.
                ReDim cpermuts(nall, nlcs)
                Try
                    For n = nall To BinaryResources.GetInt(1) Step -1
                        i2 = nall - n
                        ' For slot n the marked block is i1 columns wide and repeats every nall2
                        ' columns, so the last slot gets the shortest blocks and the first slot
                        ' the longest.
                        i1 = CInt(BinaryResources.GetDouble(11) ^ CDbl(i2))
                        nall2 = CInt(BinaryResources.GetDouble(11) ^ CDbl(i2 + BinaryResources.GetInt(0)))
                        i3 = i1
                        i4 = nlcs - (i1 - BinaryResources.GetInt(0))
                        For i = i3 To i4 Step nall2
                            For j = i To i + (i1 - BinaryResources.GetInt(0))
                                Try
                                    ' The inner Try drops writes where a block runs past the last
                                    ' column.
                                    cpermuts(n, j) = BinaryResources.GetInt(0)
                                Catch ex As Exception
                                End Try
                            Next
                        Next
                    Next
                Catch ex As Exception
                    rtl = rtl
                    ' On failure the combinations keep their constructor defaults and get no names
                    ' or slot data.
                    Exit Sub
                End Try

                i4 = BinaryResources.GetInt(1)
                For i = BinaryResources.GetInt(1) To nlcs
                    i4 += BinaryResources.GetInt(0)
                    ' Each name is built from a running counter plus one marker per slot, with a
                    ' separator between slots and a closing text after the last.
                    rtl = TextDecoder.Decode("", 62824) & CStr(i4) & TextDecoder.Decode("", 62158)
                    For n = BinaryResources.GetInt(1) To nall
                        If cpermuts(n, i) = BinaryResources.GetInt(0) Then
                            rtl += TextDecoder.Decode("", 60383)
                        Else
                            rtl += TextDecoder.Decode("", 58871)
                        End If
                        If n < nall Then
                            rtl += TextDecoder.Decode("", 59972)
                        Else
                            rtl += TextDecoder.Decode("", 60509)
                        End If
                        ' Hands the combination the slot's group marker, its index within the
                        ' group and whether it is marked in this column.
                        lc(i4).PassToBehavior(lc(i4), curarray(n), pot(n), cpermuts(n, i))
                    Next
                    lc(i4).Name = rtl
                Next
                If exa Then
                    ' Reports the final counter value.
                    rtl = CStr(i4) & TextDecoder.Decode("", 59616)
                    MsgBox(rtl, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 57951))
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends one combination sized from the largest line-load and surcharge counts, which start
    ''' at -1 here so an empty section array gives -1 for both.
    ''' </summary>
    Public Sub Generate_NewLoadCombination(ByRef surcharges() As SummaryTableBuilder.DesignSection,
                                           ByVal q As Integer,
                                           ByRef lc() As LoadCombination,
                                           ByRef project As CountryLookup.ProjectModel)

        'Purpose:

        'This subroutine adds a NEW load combination...


        Dim i, nsc, lcs, ndone As Integer
        Dim nmax As Integer

        nsc = -1
        lcs = -1
        nmax = surcharges.GetUpperBound(BinaryResources.GetInt(1))

        For i = BinaryResources.GetInt(1) To nmax
            nsc = System.Math.Max(surcharges(i).LineLoads.Count - BinaryResources.GetInt(0), nsc)
            lcs = System.Math.Max(surcharges(i).Surcharges.Count - BinaryResources.GetInt(0), lcs)
        Next

        ndone = BinaryResources.GetInt(1)
        Try
            ndone = lc.GetUpperBound(BinaryResources.GetInt(1))
        Catch ex As Exception
            ' A Nothing lc gives -1 before the increment, so the new element goes at the resulting
            ' index.
            ndone = -1
        End Try
        ndone += BinaryResources.GetInt(0)

        ReDim Preserve lc(ndone)

        Try
            ' Any failure while building the combination is swallowed, which leaves the new slot
            ' as Nothing.
            lc(ndone) = New LoadCombination(q, TextDecoder.Decode("", 63671) & CStr(ndone), nsc, lcs, CBool(BinaryResources.GetInt(0)))
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Checks for any design sections that are linked to the design section with index "q".
    ''' Will create new design sections at the end of the design section array, linked to the load combinations.
    ''' </summary>
    Public Function LoadCombinations_GenerateAllDS(ByRef sections() As SummaryTableBuilder.DesignSection, ByRef q As Integer,
                                                   ByRef lc() As LoadCombination, ByRef project As CountryLookup.ProjectModel) As Boolean

        Dim i, n, ds, ndone As Integer
        Dim v() As Integer
        Dim rtl As String
        Dim doneupto As Integer

        ' The result changes only after every clone has been added, so each early exit or throw
        ' keeps this initial value.
        LoadCombinations_GenerateAllDS = CBool(BinaryResources.GetInt(1))

        Try
            ' With no combination array the user gets a message and nothing is created.
            doneupto = lc.GetUpperBound(BinaryResources.GetInt(1))
        Catch ex As Exception
            rtl = TextDecoder.Decode("", 61837)
            MsgBox(rtl, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 63203))
            Exit Function
        End Try

        Try

            ' q must not itself be a linked section; this case shows a message and throws to the
            ' swallowing catch below.
            If sections(q).LinkToDesignSection Then
                rtl = TextDecoder.Decode("", 60073) & CStr(sections(q).LinkIndex) & TextDecoder.Decode("", 57942) & sections(sections(q).LinkIndex).Name & TextDecoder.Decode("", 60704)
                rtl += TextDecoder.Decode("", 58779)
                MsgBox(rtl, CType(BinaryResources.GetInt(1), MsgBoxStyle), TextDecoder.Decode("", 59684))
                Throw New System.Exception
            End If

            'find out the linked design sections first
            i = BinaryResources.GetInt(1) 'take into account the existing design section
            ReDim Preserve v(i)
            v(i) = q
            ' Collects q first and then every other section linked to q, so the clones cover the
            ' whole linked group.
            For n = BinaryResources.GetInt(1) To project.DesignSections.GetUpperBound(BinaryResources.GetInt(1))
                If n = q Then Continue For 'skip "q" that we have already treated
                If sections(n).LinkToDesignSection And sections(n).LinkIndex = q Then
                    i += BinaryResources.GetInt(0)
                    ReDim Preserve v(i)
                    v(i) = n
                End If
            Next

            'if i==0 then that means that we are going to add lc.GetUpperBound(0)+1 new design sections..
            Dim potod As Integer = (doneupto + BinaryResources.GetInt(0)) * (i + BinaryResources.GetInt(0))

            rtl = TextDecoder.Decode("", 58246) & potod & TextDecoder.Decode("", 61150)

            rtl += TextDecoder.Decode("", 62865) & q & TextDecoder.Decode("", 61382)
            If i > BinaryResources.GetInt(1) Then
                For n = BinaryResources.GetInt(0) To i 'for each design section of the v()
                    rtl += TextDecoder.Decode("", 59549) & v(n) & TextDecoder.Decode("", 62307) & project.DesignSections(v(n)).Name & TextDecoder.Decode("", 60704)
                Next
            End If

            rtl += TextDecoder.Decode("", 61005)
            rtl += TextDecoder.Decode("", 59325)

            ' Any answer other than the one matching the resource value aborts without adding
            ' sections.
            If MsgBox(rtl, CType(BinaryResources.GetInt(2), MsgBoxStyle), TextDecoder.Decode("", 60161)) <> BinaryResources.GetInt(17) Then
                Throw New System.Exception
            End If

            For ds = BinaryResources.GetInt(1) To doneupto
                For n = BinaryResources.GetInt(1) To i
                    ' ADD_DesignSection appends a copy of v(n), and the copy is then taken as the
                    ' last element.
                    SummaryTableBuilder.ADD_DesignSection(project.DesignSections, v(n), CBool(BinaryResources.GetInt(1)))
                    ndone = project.DesignSections.GetUpperBound(BinaryResources.GetInt(1))

                    ' Each clone is linked back to q and tied to combination ds, and its name
                    ' combines ds with the name of the section it copies.
                    sections(ndone).LinkToDesignSection = CBool(BinaryResources.GetInt(0))
                    sections(ndone).LinkIndex = q
                    sections(ndone).Name =
                        TextDecoder.Decode("", 57444) & CStr(ds) &
                        TextDecoder.Decode("", 57751) & project.DesignSections(v(n)).Name
                    sections(ndone).LoadCombinationIndex = ds
                    sections(ndone).UseLoadCombination = CBool(BinaryResources.GetInt(0))
                Next
            Next

            LoadCombinations_GenerateAllDS = CBool(BinaryResources.GetInt(0))
        Catch ex As Exception
        End Try

    End Function

    Public Function LoadCombinations_ExamineDS(ByRef sections() As SummaryTableBuilder.DesignSection, ByRef lc() As LoadCombination) As Object

        Dim i, upb As Integer

        Try
            upb = lc.GetUpperBound(BinaryResources.GetInt(1))
        Catch ex As Exception
            upb = -1
        End Try

        Try
            For i = BinaryResources.GetInt(1) To sections.GetUpperBound(BinaryResources.GetInt(1))
                If upb >= BinaryResources.GetInt(1) Then
                    ' With combinations present, only the upper side is clamped, so an index below
                    ' the start stays as it is.
                    sections(i).LoadCombinationIndex = System.Math.Min(upb, sections(i).LoadCombinationIndex)
                Else
                    ' With no combinations, every section is switched off and given -1 as its
                    ' index.
                    sections(i).UseLoadCombination = CBool(BinaryResources.GetInt(1))
                    sections(i).LoadCombinationIndex = -1
                End If
            Next
        Catch ex As Exception
        End Try

    End Function

End Module
