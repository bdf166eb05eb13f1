' Reads rows of separator-delimited numbers from lines fetched through
' UnitConversions.ReadFileLineAndResetN and stores up to eight columns, A to H, into the caller's
' Double arrays, one element per row. Both overloads use the same per-row routine: cut the line at
' a delimiter, skip runs of separator characters, convert each field with CType, and stop after
' the field chosen by _numberOfSubLoops. The arrays are passed ByRef because they can be reset at
' entry and are regrown with ReDim Preserve as each row arrives, with _counter as the shared row
' index. The first overload stops at a sentinel line, while the second can step over sentinel
' lines and the lines after them to read several blocks into the same arrays.
Option Strict Off

Partial Module SlopeStability
    ''' <summary>
    ''' Fills the column arrays row by row until a line whose leading text equals the sentinel, and
    ''' returns _openBracket_position as it stands when that line ends the loop. The eight _have
    ''' flags say which of columns B to H are stored, and _numberOfSubLoops says after which column
    ''' a row stops being parsed. n goes to every ReadFileLineAndResetN call by reference, so
    ''' whatever that call does to it carries back to the caller.
    ''' </summary>
    Public Function PAR_ToPARAM_upTo8_NEW(ByRef _PARAM_blockLines_A As Double(),
                                          ByRef _PARAM_blockLines_B As Double(),
                                          ByRef _PARAM_blockLines_C As Double(),
                                          ByRef _PARAM_blockLines_D As Double(),
                                          ByRef _PARAM_blockLines_E As Double(),
                                          ByRef _PARAM_blockLines_F As Double(),
                                          ByRef _PARAM_blockLines_G As Double(),
                                          ByRef _PARAM_blockLines_H As Double(),
                                          _haveA As Boolean,
                                          _haveB As Boolean,
                                          _haveC As Boolean,
                                          _haveD As Boolean,
                                          _haveE As Boolean,
                                          _haveF As Boolean,
                                          _haveG As Boolean,
                                          _haveH As Boolean,
                                          ByVal _numberOfSubLoops As Integer,
                                          ByRef n As Integer) As Integer


        Dim _tmpString As String = ""
        Dim _VARIABLE As String
        Dim _openBracket_position As Integer
        Dim _closeBracket_position, _nextNumberSeparator As Integer
        Dim _s2, _nextString As String

        ' Before any row is read, each wanted array is ReDim'd to an upper bound of GetInt(0) - 1.
        ' The test is True only when its _have flag is set and the 1/0 result of comparing
        ' _numberOfSubLoops with that column's threshold equals GetInt(1). Each column's threshold
        ' here is the same GetInt value that later decides whether parsing stops after that
        ' column.
        If _haveA And If(_numberOfSubLoops < BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_A(-1 + BinaryResources.GetInt(0))
        If _haveB And If(_numberOfSubLoops < BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_B(-1 + BinaryResources.GetInt(0))
        If _haveC And If(_numberOfSubLoops < BinaryResources.GetInt(2), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_C(-1 + BinaryResources.GetInt(0))
        If _haveD And If(_numberOfSubLoops < BinaryResources.GetInt(15), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_D(-1 + BinaryResources.GetInt(0))
        If _haveE And If(_numberOfSubLoops < BinaryResources.GetInt(16), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_E(-1 + BinaryResources.GetInt(0))
        If _haveF And If(_numberOfSubLoops < BinaryResources.GetInt(17), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_F(-1 + BinaryResources.GetInt(0))
        If _haveG And If(_numberOfSubLoops < BinaryResources.GetInt(18), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_G(-1 + BinaryResources.GetInt(0))
        If _haveH And If(_numberOfSubLoops < BinaryResources.GetInt(19), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_H(-1 + BinaryResources.GetInt(0))

        ' _counter is the index of the row being filled and starts at -1, so the first row's
        ' increment gives its index. Every array write uses _counter, and the growth step keeps
        ' each resized array's upper bound at _counter + GetInt(0) - 1.
        Dim _counter As Integer = -1
        Do
            'lEGGO RIGA
            _openBracket_position = BinaryResources.GetInt(1)
            ' The line is read with the start position set first. Everything after this works on
            ' _tmpString from _openBracket_position, so a call that leaves the position elsewhere
            ' shifts every field cut from this line.
            UnitConversions.ReadFileLineAndResetN(_tmpString, n, _openBracket_position)
            ' The row text runs from the start position to the first delimiter. If the delimiter
            ' is missing, IndexOf returns -1, the Substring length below is negative and an
            ' ArgumentOutOfRangeException ends the read.
            _closeBracket_position = _tmpString.IndexOf(TextDecoder.Decode("", 63109), _openBracket_position)
            _s2 = _tmpString.Substring(_openBracket_position, _closeBracket_position - _openBracket_position)
            ' A row whose leading text equals the sentinel goes to the Else branch and ends the
            ' loop. Any other text is parsed as a row of numbers.
            If _s2 <> TextDecoder.Decode("", 58158) Then
                ' _tmpString is replaced by the extracted row plus a decoded suffix, so all field
                ' positions below are offsets into this rebuilt text. This is not the raw line.
                _tmpString = _s2 & TextDecoder.Decode("", 59045)
                _counter += BinaryResources.GetInt(0)
                ' The arrays grow by one row with ReDim Preserve, which keeps the values already
                ' stored. Only arrays that pass the same flag and threshold test as the entry
                ' reset are grown, so an array that fails the test keeps its current size while
                ' rows are added.
                If _haveA And If(_numberOfSubLoops < BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_A(_counter + BinaryResources.GetInt(0) - 1)
                End If
                If _haveB And If(_numberOfSubLoops < BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_B(_counter + BinaryResources.GetInt(0) - 1)
                End If
                If _haveC And If(_numberOfSubLoops < BinaryResources.GetInt(2), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_C(_counter + BinaryResources.GetInt(0) - 1)
                End If
                If _haveD And If(_numberOfSubLoops < BinaryResources.GetInt(15), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_D(_counter + BinaryResources.GetInt(0) - 1)
                End If
                If _haveE And If(_numberOfSubLoops < BinaryResources.GetInt(16), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_E(_counter + BinaryResources.GetInt(0) - 1)
                End If
                If _haveF And If(_numberOfSubLoops < BinaryResources.GetInt(17), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_F(_counter + BinaryResources.GetInt(0) - 1)
                End If
                If _haveG And If(_numberOfSubLoops < BinaryResources.GetInt(18), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_G(_counter + BinaryResources.GetInt(0) - 1)
                End If
                If _haveH And If(_numberOfSubLoops < BinaryResources.GetInt(19), 1, 0) = BinaryResources.GetInt(1) Then
                    ReDim Preserve _PARAM_blockLines_H(_counter + BinaryResources.GetInt(0) - 1)
                End If

                ' Each column is preceded by this scan, which moves past every single-character
                ' run equal to the separator, so several separators between numbers act as one. If
                ' the text runs out during the scan, Substring throws.
                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'A
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                ' The field is the text from the scan position up to the next separator. A field
                ' must therefore be followed by a separator within the rebuilt text, or IndexOf
                ' returns -1 and Substring throws.
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                ' Column A is written whatever _haveA says, and only the resize depends on the
                ' flag. CType from String to Double under Option Strict Off follows the current
                ' culture's number format and throws InvalidCastException on text that is not a
                ' number.
                _PARAM_blockLines_A(_counter) = CType(_nextString, Double)
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
                ' Parsing of this row stops after column A when _numberOfSubLoops equals
                ' GetInt(0). The same pattern follows every column up to G, each with the
                ' threshold used in that column's resize test, so _numberOfSubLoops picks the last
                ' column read.
                If _numberOfSubLoops = BinaryResources.GetInt(0) Then GoTo GoToEndOfString

                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'B
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                ' Column B and the later columns are stored only when their _have flag is set.
                ' Even when a column is not stored, it is still cut out and stepped over, so the
                ' positions of the columns after it stay right.
                If _haveB Then
                    _PARAM_blockLines_B(_counter) = CType(_nextString, Double)
                    _VARIABLE = String.Concat(_VARIABLE, _nextString, TextDecoder.Decode("", 63109))
                End If
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
                If _numberOfSubLoops = BinaryResources.GetInt(3) Then GoTo GoToEndOfString

                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'C
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                ' The C to G steps repeat the same skip, cut, store-if-wanted and early-stop
                ' pattern. The stop values are GetInt(2), GetInt(15), GetInt(16), GetInt(17) and
                ' GetInt(18) in that order.
                If _haveC Then _PARAM_blockLines_C(_counter) = CType(_nextString, Double)
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
                If _numberOfSubLoops = BinaryResources.GetInt(2) Then GoTo GoToEndOfString

                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'D
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                If _haveD Then _PARAM_blockLines_D(_counter) = CType(_nextString, Double)
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
                If _numberOfSubLoops = BinaryResources.GetInt(15) Then GoTo GoToEndOfString

                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'E
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                If _haveE Then _PARAM_blockLines_E(_counter) = CType(_nextString, Double)
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
                If _numberOfSubLoops = BinaryResources.GetInt(16) Then GoTo GoToEndOfString

                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'F
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                If _haveF Then _PARAM_blockLines_F(_counter) = CType(_nextString, Double)
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
                If _numberOfSubLoops = BinaryResources.GetInt(17) Then GoTo GoToEndOfString

                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'G
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                If _haveG Then _PARAM_blockLines_G(_counter) = CType(_nextString, Double)
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
                If _numberOfSubLoops = BinaryResources.GetInt(18) Then GoTo GoToEndOfString

                Do
                    _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                    If _nextString <> TextDecoder.Decode("", 60168) Then Exit Do
                    _openBracket_position += BinaryResources.GetInt(0)
                Loop

                'H
                _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 60168), _openBracket_position)
                _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
                ' Column H is the last one handled, and no stop test follows it. A row that
                ' reaches this point has had all eight fields cut from it.
                If _haveH Then _PARAM_blockLines_H(_counter) = CType(_nextString, Double)
                _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)

            Else
                ' Exit Do leaves the loop at once, so the sentinel row skips the GoToEndOfString
                ' step. It also adds no array element.
                Exit Do
            End If
GoToEndOfString:
            ' Every early stop and the full eight-column path meet here before the next row. The
            ' position is set past the next delimiter, but the top of the loop resets it before
            ' the next read.
            _openBracket_position = _tmpString.IndexOf(TextDecoder.Decode("", 63109), _openBracket_position) + BinaryResources.GetInt(3)
        Loop
        ' The sentinel row is the only way out of the loop. This returns the position from that
        ' last read, not a count of rows.
        Return _openBracket_position
    End Function

    ''' <summary>
    ''' Same row parsing as the overload above, with block handling added. When _multipleBlocks is
    ''' False, a sentinel row ends the read. When it is True, each sentinel row counts as a block
    ''' boundary until _maxBlocks boundaries have been passed, and rows from every block keep going
    ''' into the same arrays at increasing _counter indexes. _multipleBlocks, _maxBlocks and
    ''' _linesToSkip are passed ByRef but are only read here.
    ''' </summary>
    Public Function PAR_ToPARAM_upTo8_NEW(ByRef _PARAM_blockLines_A As Double(),
                                          ByRef _PARAM_blockLines_B As Double(),
                                          ByRef _PARAM_blockLines_C As Double(),
                                          ByRef _PARAM_blockLines_D As Double(),
                                          ByRef _PARAM_blockLines_E As Double(),
                                          ByRef _PARAM_blockLines_F As Double(),
                                          ByRef _PARAM_blockLines_G As Double(),
                                          ByRef _PARAM_blockLines_H As Double(),
                                          _haveA As Boolean,
                                          _haveB As Boolean,
                                          _haveC As Boolean,
                                          _haveD As Boolean,
                                          _haveE As Boolean,
                                          _haveF As Boolean,
                                          _haveG As Boolean,
                                          _haveH As Boolean,
                                          ByVal _numberOfSubLoops As Integer,
                                          ByRef n As Integer,
                                          ByRef _multipleBlocks As Boolean,
                                          ByRef _maxBlocks As Integer,
                                          ByRef _linesToSkip As Integer) As Integer


        ' _blockCounter starts at the Integer default of zero and counts the sentinel rows already
        ' stepped over in multi-block mode.
        Dim _blockCounter As Integer
        Dim _VARIABLE As String
        Dim _s2, _nextString As String
        Dim _counter, _closeBracket_position, _nextNumberSeparator, _openBracket_position, _skipLine As Integer
        Dim _tmpString As String = ""

        If _haveA And If(_numberOfSubLoops < BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_A(-1 + BinaryResources.GetInt(0))
        If _haveB And If(_numberOfSubLoops < BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_B(-1 + BinaryResources.GetInt(0))
        If _haveC And If(_numberOfSubLoops < BinaryResources.GetInt(2), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_C(-1 + BinaryResources.GetInt(0))
        If _haveD And If(_numberOfSubLoops < BinaryResources.GetInt(15), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_D(-1 + BinaryResources.GetInt(0))
        If _haveE And If(_numberOfSubLoops < BinaryResources.GetInt(16), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_E(-1 + BinaryResources.GetInt(0))
        If _haveF And If(_numberOfSubLoops < BinaryResources.GetInt(17), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_F(-1 + BinaryResources.GetInt(0))
        If _haveG And If(_numberOfSubLoops < BinaryResources.GetInt(18), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_G(-1 + BinaryResources.GetInt(0))
        If _haveH And If(_numberOfSubLoops < BinaryResources.GetInt(19), 1, 0) = BinaryResources.GetInt(1) Then ReDim Preserve _PARAM_blockLines_H(-1 + BinaryResources.GetInt(0))

        _counter = -1
        Do
            'lEGGO RIGA
            _openBracket_position = BinaryResources.GetInt(1)
            UnitConversions.ReadFileLineAndResetN(_tmpString, n, _openBracket_position)
            ' This overload finds the end of the row with its own decoded delimiter. If the
            ' delimiter is missing, the Substring below throws, as in the first overload.
            _closeBracket_position = _tmpString.IndexOf(TextDecoder.Decode("", 62227), _openBracket_position)
            _s2 = _tmpString.Substring(_openBracket_position, _closeBracket_position - _openBracket_position)
            ' In single-block mode the sentinel works as in the first overload. Any other row is
            ' rebuilt with the decoded suffix before parsing.
            If Not _multipleBlocks Then
                If _s2 = TextDecoder.Decode("", 57501) Then Exit Do
                _tmpString = _s2 & TextDecoder.Decode("", 62823)
            Else
                ' In multi-block mode a sentinel row is never parsed as data. It either ends the
                ' read or starts a skip over the lines that follow it.
                If _s2 = TextDecoder.Decode("", 57501) Then
                    ' The count is checked before it is raised, so the read stops at the first
                    ' sentinel found once _maxBlocks boundaries have been passed. With _maxBlocks
                    ' at zero or below, the first sentinel ends the read.
                    If _blockCounter >= _maxBlocks Then Exit Do
                    _blockCounter += BinaryResources.GetInt(0)
                    ' Lines after the sentinel are read and dropped, for loop values GetInt(0)
                    ' through _linesToSkip + GetInt(3). Each read uses the same reset start
                    ' position and the same n as a normal row read.
                    For _skipLine = BinaryResources.GetInt(0) To _linesToSkip + BinaryResources.GetInt(3)
                        _openBracket_position = BinaryResources.GetInt(1)
                        UnitConversions.ReadFileLineAndResetN(_tmpString, n, _openBracket_position)
                        ' A skipped line that starts with the decoded prefix cuts the skip short.
                        ' Continue Do goes back to the top of the outer loop, so the next row read
                        ' starts with a fresh ReadFileLineAndResetN call and the matching line is
                        ' not parsed as a row.
                        If _tmpString.StartsWith(TextDecoder.Decode("", 57345)) Then Continue Do
                    Next
                    ' When the whole skip runs without a prefix match, control also goes back to
                    ' the top of the outer loop. _counter is unchanged, so the next data row is
                    ' appended right after the last row of the previous block.
                    Continue Do
                End If
                ' A data row in multi-block mode is rebuilt the same way as in single-block mode.
                ' Both modes then share the column parsing below.
                _tmpString = _s2 & TextDecoder.Decode("", 62823)
            End If

            ' The row index and the array growth work as in the first overload. Because _counter
            ' never resets between blocks, the arrays end up holding the rows of all blocks read,
            ' in file order.
            _counter += BinaryResources.GetInt(0)
            If _haveA And If(_numberOfSubLoops < BinaryResources.GetInt(0), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_A(_counter + BinaryResources.GetInt(0) - 1)
            End If
            If _haveB And If(_numberOfSubLoops < BinaryResources.GetInt(3), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_B(_counter + BinaryResources.GetInt(0) - 1)
            End If
            If _haveC And If(_numberOfSubLoops < BinaryResources.GetInt(2), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_C(_counter + BinaryResources.GetInt(0) - 1)
            End If
            If _haveD And If(_numberOfSubLoops < BinaryResources.GetInt(15), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_D(_counter + BinaryResources.GetInt(0) - 1)
            End If
            If _haveE And If(_numberOfSubLoops < BinaryResources.GetInt(16), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_E(_counter + BinaryResources.GetInt(0) - 1)
            End If
            If _haveF And If(_numberOfSubLoops < BinaryResources.GetInt(17), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_F(_counter + BinaryResources.GetInt(0) - 1)
            End If
            If _haveG And If(_numberOfSubLoops < BinaryResources.GetInt(18), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_G(_counter + BinaryResources.GetInt(0) - 1)
            End If
            If _haveH And If(_numberOfSubLoops < BinaryResources.GetInt(19), 1, 0) = BinaryResources.GetInt(1) Then
                ReDim Preserve _PARAM_blockLines_H(_counter + BinaryResources.GetInt(0) - 1)
            End If

            ' This is the separator-skip scan before column A, using this overload's separator.
            ' Runs of separators between numbers act as one.
            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'A
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            ' Column A is stored without checking _haveA, with the same culture-aware CType
            ' conversion and the same InvalidCastException on text that is not a number.
            _PARAM_blockLines_A(_counter) = CType(_nextString, Double)
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
            ' The early stop after each column uses the same GetInt thresholds as the first
            ' overload. A given _numberOfSubLoops value therefore selects the same last column in
            ' both overloads.
            If _numberOfSubLoops = BinaryResources.GetInt(0) Then GoTo GoToEndOfString

            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'B
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            ' Columns B to H are stored only when their _have flag is set, but they are always cut
            ' out so the later positions stay right.
            If _haveB Then
                _PARAM_blockLines_B(_counter) = CType(_nextString, Double)
                _VARIABLE = String.Concat(_VARIABLE, _nextString, TextDecoder.Decode("", 62227))
            End If
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
            If _numberOfSubLoops = BinaryResources.GetInt(3) Then GoTo GoToEndOfString

            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'C
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            If _haveC Then _PARAM_blockLines_C(_counter) = CType(_nextString, Double)
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
            If _numberOfSubLoops = BinaryResources.GetInt(2) Then GoTo GoToEndOfString

            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'D
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            If _haveD Then _PARAM_blockLines_D(_counter) = CType(_nextString, Double)
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
            If _numberOfSubLoops = BinaryResources.GetInt(15) Then GoTo GoToEndOfString

            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'E
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            If _haveE Then _PARAM_blockLines_E(_counter) = CType(_nextString, Double)
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
            If _numberOfSubLoops = BinaryResources.GetInt(16) Then GoTo GoToEndOfString

            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'F
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            If _haveF Then _PARAM_blockLines_F(_counter) = CType(_nextString, Double)
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
            If _numberOfSubLoops = BinaryResources.GetInt(17) Then GoTo GoToEndOfString

            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'G
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            If _haveG Then _PARAM_blockLines_G(_counter) = CType(_nextString, Double)
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)
            If _numberOfSubLoops = BinaryResources.GetInt(18) Then GoTo GoToEndOfString

            Do
                _nextString = _tmpString.Substring(_openBracket_position, BinaryResources.GetInt(0))
                If _nextString <> TextDecoder.Decode("", 58899) Then Exit Do
                _openBracket_position += BinaryResources.GetInt(0)
            Loop

            'H
            _nextNumberSeparator = _tmpString.IndexOf(TextDecoder.Decode("", 58899), _openBracket_position)
            _nextString = _tmpString.Substring(_openBracket_position, _nextNumberSeparator - _openBracket_position)
            If _haveH Then _PARAM_blockLines_H(_counter) = CType(_nextString, Double)
            ' After column H the position is past its separator. The row is complete and control
            ' goes on to the shared end step.
            _openBracket_position = _nextNumberSeparator + BinaryResources.GetInt(0)

GoToEndOfString:
            ' This is the meeting point for early stops and full rows. The position it computes is
            ' replaced when the next iteration resets it before reading.
            _openBracket_position = _tmpString.IndexOf(TextDecoder.Decode("", 62227), _openBracket_position) + BinaryResources.GetInt(3)
        Loop
        ' The loop ends only through Exit Do, on a sentinel in single-block mode or on a sentinel
        ' after the block limit. The value returned is the position from that last read.
        Return _openBracket_position
    End Function
End Module
