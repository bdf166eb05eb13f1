''' <summary>
''' Turns a list of word tokens into numbers using a table of named entries. NumberParser fills its
''' table of ParseItem records (name, kind, value, scale) when it is built. It finds the first token
''' that is numeric or matches a table name, extends over the run of matching tokens after it, and
''' folds their entries into one Double. SynthesizeNumber reads one number and moves the caller's
''' Position to where the next search resumes, and SynthesizeNumberList calls it repeatedly to
''' collect successive numbers. The module-wide DefaultParser gives callers a ready instance that
''' shares one table.
''' </summary>
Module ParserModule
    ''' <summary>
    ''' Its constructor already loads the default table, so callers can use it with no further
    ''' setup.
    ''' </summary>
    Public DefaultParser As New NumberParser
    Public Class NumberParser
        ''' <summary>
        ''' Positions in this list are what ReturnMatchingIndex returns and what
        ''' SynthesizeNumberFromItemList reads back, so reordering or removing entries changes parse
        ''' results.
        ''' </summary>
        Public Items As List(Of ParseItem)
        ''' <summary>
        ''' SynthesizeNumberFromItemList's Select Case tests the literals 0, 1 and 3, matching
        ''' KindValue, KindScaled and KindBase. KindSkip (2) has no case there, so items of that
        ''' kind drop out of the combining loop without effect.
        ''' </summary>
        Public Const KindValue As Integer = 0, KindScaled As Integer = 1, KindSkip As Integer = 2, KindBase As Integer = 3
        Public Sub New()
            ' The list must exist before SetDefaultNumbers runs, because that method only appends
            ' to it.
            Items = New List(Of ParseItem)
            SetDefaultNumbers()
        End Sub
        ''' <summary>
        ''' Appends every default entry without clearing Items first, so calling it again after
        ''' construction adds a second copy of each. The lookups stop at the first matching name, so
        ''' a later copy is never returned. Each call passes name, kind, value and scale in that
        ''' order, matching the ParseItem constructor rather than SetVals.
        ''' </summary>
        Public Sub SetDefaultNumbers()
            Dim NewRef As ParseItem
            Dim NumName As String

            NumName = TextDecoder.Decode("", 61377)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(0), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62024)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(3), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 58965)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(2), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 59796)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(15), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 59354)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(16), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 59242)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(17), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 59242)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(18), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 60511)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(18), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 61951)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(19), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 60737)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(20), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 60313)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(21), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62053)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(22), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 63139)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(23), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62801)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(24), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 58922)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(25), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 57600)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(26), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 63435)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(27), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 59667)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(28), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 58391)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(14), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 60031)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(66), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 61407)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(42), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62506)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(76), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62559)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(37), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 57476)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(54), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 59804)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(290), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 61515)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(295), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 59254)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(364), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 63633)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(1), BinaryResources.GetInt(362), BinaryResources.GetInt(0))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62567)
            ' From here on, entries take their kind from a different resource index and pass the
            ' same resource value as both value and scale.
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(0), BinaryResources.GetInt(45), BinaryResources.GetInt(45))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 57977)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(0), BinaryResources.GetInt(1381), BinaryResources.GetInt(1381))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 61029)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(0), BinaryResources.GetInt(3435), BinaryResources.GetInt(3435))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62076)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(0), BinaryResources.GetInt(3435), BinaryResources.GetInt(3435))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 63208)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(2), BinaryResources.GetInt(1), BinaryResources.GetInt(1))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 58918)
            ' These two entries use the literal -1 as their value instead of a resource value.
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(3), -1, BinaryResources.GetInt(1))
            AddToItems(NewRef)

            NumName = TextDecoder.Decode("", 62541)
            NewRef = New ParseItem(NumName, BinaryResources.GetInt(3), -1, BinaryResources.GetInt(1))
            AddToItems(NewRef)
        End Sub
        ''' <summary>
        ''' Appends without checking for an existing name; the earlier entry with that name keeps
        ''' winning every lookup.
        ''' </summary>
        Public Sub AddToItems(ByRef NewItem As ParseItem)
            Items.Add(NewItem)
        End Sub
        ''' <summary>
        ''' Picks the search start, then reads either one numeric token through CDbl or a run of
        ''' table words combined by SynthesizeNumberFromItemList. Position is both input and output:
        ''' on return it holds the index the next call should resume from. If no qualifying token is
        ''' found, the initial value comes back and Position is left untouched.
        ''' </summary>
        Public Function SynthesizeNumber(ByRef Words As List(Of String), Optional ByRef Position As Integer = -1) As Double
            Dim ctr, PotIndx, LastIndx As Integer
            'are there valid entries
            Dim SynthNum As Double = BinaryResources.GetDouble(678)

            ' The default of -1 lets Find1stValidIndx use its own start index instead of a caller
            ' position.
            If Position < BinaryResources.GetInt(1) Then
                ctr = Find1stValidIndx(Words)
            Else
                ctr = Find1stValidIndx(Words, Position)
            End If
            If ctr >= BinaryResources.GetInt(1) Then
                ' IsNumeric and CDbl both follow the current culture, so decimal separators depend
                ' on the running system.
                If IsNumeric(Words(ctr)) Then
                    SynthNum = CDbl(Words(ctr))
                    ' A numeric token always ends the number here; digits are never merged with
                    ' the table words that follow them.
                    Position = ctr + BinaryResources.GetInt(0)
                Else
                    ' The run can only include tokens found in the table. A numeric token ends it,
                    ' and a result of -1 means nothing past the start matched.
                    LastIndx = FindLastNextValidIndx(Words, ctr)

                    If LastIndx < BinaryResources.GetInt(1) Then
                        ' Falls back to the single token at ctr. It already matched the table,
                        ' since it was chosen and is not numeric.
                        LastIndx = ctr
                    End If
                    'synthesize value
                    Dim Items As New List(Of Integer)
                    ' Every token in the run passed IsContained, and ReturnMatchingIndex scans the
                    ' same range with the same comparison, so no -1 index is stored here.
                    For PotIndx = ctr To LastIndx Step BinaryResources.GetInt(0)
                        Items.Add(ReturnMatchingIndex(Words(PotIndx)))
                    Next
                    'done
                    Position = LastIndx + BinaryResources.GetInt(0)
                    SynthNum = SynthesizeNumberFromItemList(Items)
                End If
            End If
            Return SynthNum
        End Function
        ''' <summary>
        ''' The first call uses k = -1 so the search starts at the default index. Each later call
        ''' resumes at the k written back by the previous one. Collection ends on a NaN result or
        ''' once k passes MaxIndx, and an empty list comes back if the first result is NaN.
        ''' </summary>
        Public Function SynthesizeNumberList(ByRef Words As List(Of String)) As List(Of Double)
            Dim o As New List(Of Double)
            Dim MaxIndx As Integer = Words.Count - BinaryResources.GetInt(0)
            Dim k As Integer = -1
            Dim tmpV As Double = SynthesizeNumber(Words, k)
            If Double.IsNaN(tmpV) = False Then
                'add value
                o.Add(tmpV)
                'set next
                Do While k <= MaxIndx
                    tmpV = SynthesizeNumber(Words, k)
                    If Double.IsNaN(tmpV) Then
                        Exit Do
                    End If
                    o.Add(tmpV)
                    If k > MaxIndx Then
                        Exit Do
                    End If
                Loop
            End If
            Return o
        End Function
        ''' <summary>
        ''' Returns the index of the first token that is numeric or names a table entry, ignoring
        ''' case, or -1 when none does. The two branches differ only in their start index: a fixed
        ''' resource index, or StartIndx when the caller supplies one.
        ''' </summary>
        Private Function Find1stValidIndx(ByRef Words As List(Of String), Optional ByVal StartIndx As Integer = -1) As Integer
            Dim InxVal As Integer = -1
            If StartIndx < BinaryResources.GetInt(1) Then
                For i = BinaryResources.GetInt(1) To Words.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If IsNumeric(Words(i)) Then
                        InxVal = i
                        Exit For
                    Else
                        If IsContained(Words(i).ToLower) Then
                            InxVal = i
                            Exit For
                        End If
                    End If
                Next
            Else
                For i = StartIndx To Words.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If IsNumeric(Words(i)) Then
                        InxVal = i
                        Exit For
                    Else
                        If IsContained(Words(i).ToLower) Then
                            InxVal = i
                            Exit For
                        End If
                    End If
                Next
            End If
            Return InxVal
        End Function
        ''' <summary>
        ''' Walks forward from StartIndx while tokens name table entries, and returns the last index
        ''' that matched. Numeric tokens end the run. It returns -1 when the first token it checks
        ''' does not match.
        ''' </summary>
        Private Function FindLastNextValidIndx(ByRef Words As List(Of String), ByRef StartIndx As Integer) As Integer
            Dim InxVal As Integer = -1
            For i = StartIndx + BinaryResources.GetInt(0) To Words.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If IsContained(Words(i).ToLower) Then
                    InxVal = i
                Else
                    Exit For
                End If
            Next
            Return InxVal
        End Function
        ''' <summary>
        ''' Compares the lowercased word with each stored Name by exact string equality. An entry
        ''' whose stored name has uppercase letters therefore never matches.
        ''' </summary>
        Public Function IsContained(ByRef Word As String) As Boolean
            For i = BinaryResources.GetInt(1) To Items.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Items(i).Name = Word.ToLower Then
                    Return True
                End If
            Next
            Return False
        End Function
        ''' <summary>
        ''' Uses the same scan and comparison as IsContained, but returns the entry's position. The
        ''' first match wins, and -1 means absent.
        ''' </summary>
        Public Function ReturnMatchingIndex(ByRef Word As String) As Integer
            For i = BinaryResources.GetInt(1) To Items.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Items(i).Name = Word.ToLower Then
                    Return i
                End If
            Next
            Return -1
        End Function
        ''' <summary>
        ''' Builds Check as a list of parts. A Kind 0 item adds a new part from its Value, and a
        ''' Kind 1 item multiplies the part at CkIndx by its Scale, so a part of 3 followed by a
        ''' Scale of 100 becomes 300. A Kind 3 item after the start stops part building. The parts
        ''' are then summed and multiplied by FstFct, and powrsum is added when it parses as a
        ''' number.
        ''' </summary>
        Private Function SynthesizeNumberFromItemList(ByRef ItemIndxs As List(Of Integer)) As Double
            Dim FirstIndx As Integer
            Dim OutVal As Double = BinaryResources.GetDouble(678)
            Dim Check As New List(Of Double)
            'process 1st parts
            Dim LastIndx As Integer
            Dim FstFct As Double = BinaryResources.GetDouble(9)
            ' Later Kind 0 values are appended to this string as text, one after another.
            Dim powrsum As String = TextDecoder.Decode("", 59525)

            LastIndx = ItemIndxs.Count - BinaryResources.GetInt(0)
            ' When the first item has this kind, its Value replaces the factor FstFct and part
            ' building starts at a later item. If that item is the whole run, the initial OutVal
            ' is returned at once. Otherwise FirstIndx keeps the Integer default of 0.
            If Items(ItemIndxs(BinaryResources.GetInt(1))).Kind = BinaryResources.GetInt(3) Then
                FstFct = Items(ItemIndxs(BinaryResources.GetInt(1))).Value
                FirstIndx = BinaryResources.GetInt(0)
                If LastIndx = 0 Then
                    Return OutVal
                End If
            End If

            ' Parts are built only when the item at FirstIndx has Kind 0. If it has any other
            ' kind, Check stays empty and the sum block below is skipped.
            If Items(ItemIndxs(FirstIndx)).Kind = 0 Then
                Check.Add(Items(ItemIndxs(FirstIndx)).Value)
                Dim CkIndx As Integer = Check.Count - BinaryResources.GetInt(0)

                If FirstIndx <> LastIndx Then
                    For Indx = FirstIndx + BinaryResources.GetInt(0) To LastIndx Step BinaryResources.GetInt(0)
                        Select Case Items(ItemIndxs(Indx)).Kind
                            Case 3
                                ' A Kind 3 item in last place ends processing and adds no digits.
                                If Indx = LastIndx Then
                                    Exit For
                                Else
                                    ' The Value of each Kind 0 item after the Kind 3 one is
                                    ' appended as text: for values 4 then 7 the string gains "47".
                                    ' Items of other kinds are ignored here.
                                    For Indx2 = Indx + BinaryResources.GetInt(0) To LastIndx Step BinaryResources.GetInt(0)
                                        If Items(ItemIndxs(Indx2)).Kind = 0 Then
                                            powrsum &= Items(ItemIndxs(Indx2)).Value
                                        End If
                                    Next
                                End If
                                ' The outer loop always stops after a Kind 3 item, so the items
                                ' after it count only as appended digits and never as parts.
                                Exit For
                            Case 1

                                Check(CkIndx) *= Items(ItemIndxs(Indx)).Scale

                            Case 0

                                Check.Add(Items(ItemIndxs(Indx)).Value)
                                ' CkIndx now points at the new part, so a following Kind 1 item
                                ' scales this part rather than an earlier one.
                                CkIndx = Check.Count - BinaryResources.GetInt(0)

                        End Select
                    Next
                End If
            End If
            'process secondary parts
            If Check.Count > BinaryResources.GetInt(1) Then
                OutVal = BinaryResources.GetDouble(8)
                For i = BinaryResources.GetInt(1) To Check.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    OutVal += Check(i)
                Next
                OutVal *= FstFct
                Dim PowrVal As Double
                ' If powrsum does not parse, for example because no digits were appended to a text
                ' that is not a number, TryParse fails and OutVal keeps the scaled sum.
                If Double.TryParse(powrsum, PowrVal) Then
                    OutVal += PowrVal
                End If
            End If
            Return OutVal
        End Function
    End Class

    ''' <summary>
    ''' One table entry. Kind selects how SynthesizeNumberFromItemList uses Value and Scale.
    ''' </summary>
    Public Class ParseItem
        Public Name As String
        Public Kind As Integer
        ''' <summary>
        ''' This default applies only to objects built with the parameterless constructor, because
        ''' SetVals always overwrites it.
        ''' </summary>
        Public Scale As Double = BinaryResources.GetDouble(9)
        ''' <summary>
        ''' Stored as Integer, so a table entry cannot hold a fractional value.
        ''' </summary>
        Public Value As Integer
        Public Sign As Integer = BinaryResources.GetInt(0)
        Public Const KindValue As Integer = 0, KindScaled As Integer = 1, KindSkip As Integer = 2, KindBase As Integer = 3
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The parameter order is name, kind, value, scale, while SetVals takes name, kind, scale,
        ''' value. The call below swaps the last two arguments to match, so changing either
        ''' signature needs this call changed too.
        ''' </summary>
        Public Sub New(ByRef ItemName As String, ByRef ItemKind As Integer, ByVal ItemValue As Integer, ByRef ItemScale As Integer)
            SetVals(ItemName, ItemKind, ItemScale, ItemValue)
        End Sub
        Public Sub SetVals(ByRef ItemName As String, ByRef ItemKind As Integer, ByRef ItemScale As Integer, Optional ItemValue As Integer = 0)
            Name = ItemName
            Kind = ItemKind
            ' The Integer scale is widened to Double here. A scaled item can only multiply by a
            ' whole number.
            Scale = ItemScale
            Me.Value = ItemValue
        End Sub
    End Class
End Module
