Option Strict Off
Option Explicit On

Imports System.Math

Partial Friend Module CostReports
    ''' <summary>
    ''' Loads defaults from a text file into Gnc, iniFLD and many cost fields of inputs. The whole
    ''' file is read into one string and then cut into consecutive pieces. Most pieces end where a
    ''' line break is followed by a line starting with "#"; some end at the next plain line break.
    ''' Fields are matched only by their position in that sequence, so adding or removing one step
    ''' shifts every later field. Pieces reach numeric fields through implicit conversion, which
    ''' throws on text that is not a number.
    ''' </summary>
    Public Sub Open_Default_GeneralCost(ByRef inputs As CostInputs, _
                                       ByVal FileName As String, _
                                        ByRef Gnc As Currency, _
                                        ByRef iniFLD As Integer)


        Dim fn As Integer

        Dim FILE_NAME As String = ""
        Dim TEXT_LINES As String = ""
        Dim TEXT_LINE As String
        Dim TEXT_LINE_READ As String
        ' TextBreak marks the end of a piece: CR LF followed by "#". d1 is the start of the
        ' current piece and d2 is the position of the next break.
        Dim TextBreak As String = vbCrLf & "#"
        Dim d1 As Integer
        Dim d2 As Integer
        Dim d3 As Double
        FILE_NAME = FileName
        Try

            ' A fixed file number, 1, is used. If the open fails, number 1 is closed and the open
            ' is tried once more, which covers that number still being held open. A second failure
            ' goes to the outer Catch.
            fn = 1
            Try
                FileOpen(fn, FILE_NAME, OpenMode.Input)
            Catch ex As Exception
                FileClose(fn)
                FileOpen(fn, FILE_NAME, OpenMode.Input)

            End Try
            ' LineInput drops each line's terminator, and CR LF is appended again. As a result
            ' every line in TEXT_LINES ends in CR LF whatever the file itself used, and TextBreak
            ' depends on this.
            Do While Not EOF(fn)


                TEXT_LINE_READ = LineInput(fn)
                TEXT_LINES = TEXT_LINES + TEXT_LINE_READ + vbCrLf

            Loop
            Dim size As Integer = TEXT_LINES.Length
        Catch ex As Exception

            ' On an open or read failure the user is told and every output is left as it was. This
            ' includes UnitSystem, because the jump lands past the clamp at the end.
            MsgBox("Error IN Open File " & FILE_NAME, MsgBoxStyle.OkOnly)
            GoTo PROC_EXITXX
        Finally

        End Try

        ' Each step takes the text from d1 up to the next break, then moves d1 one past that text,
        ' onto the line feed of the break. For "A", CR LF, "#x", CR LF, "5", CR LF, "#y", the
        ' first piece is "A" and the second is that line feed, "#x", CR LF and "5". If no break
        ' follows, IndexOf returns -1 and Substring throws on the negative length. This part is
        ' not in a Try, so the exception goes to the caller. An empty file reads without error and
        ' then fails here in the same way.
        d1 = 0

        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        ' The first piece, from the start of the file to the first break, becomes Gnc.DES.
        Gnc.DES = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        ' Handles the decimal separator. d3 comes from BinaryResources, and ToString formats it
        ' with the current culture. When its second character is not ".", the separators in the
        ' whole text are swapped. Each replacement exchanges one character for one, so d1 and all
        ' later offsets stay valid. Any exception here, for example a d3 text shorter than two
        ' characters, leaves the text unchanged.
        Try
            ' The test looks for a dot anywhere in the file, not only in the current piece.
            If TEXT_LINES.IndexOf(".") >= 0 Then
                d3 = BinaryResources.GetDouble(16)
                If d3.ToString().Substring(1, 1) <> "." Then
                    TEXT_LINES = TEXT_LINES.Replace(".", ",")
                    ' TEXT_LINE is changed too, because it was cut out before the swap and is the
                    ' next value stored.
                    TEXT_LINE = TEXT_LINE.Replace(".", ",")
                End If
            ElseIf TEXT_LINES.IndexOf(",") >= 0 Then
                ' This branch runs only when the file has no dot at all. It applies the same test
                ' on d3 and turns commas into dots.
                d3 = BinaryResources.GetDouble(16)
                If d3.ToString().Substring(1, 1) <> "." Then
                    TEXT_LINES = TEXT_LINES.Replace(",", ".")
                    TEXT_LINE = TEXT_LINE.Replace(",", ".")
                End If
            End If
        Catch ex As Exception

        Finally

        End Try

        ' CurveValue gets the second piece, after the swap. Every later piece is cut from the
        ' rewritten TEXT_LINES and so carries the same separators.
        Gnc.CurveValue = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        ' The third piece is cut and not stored; the fourth becomes iniFLD.
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        iniFLD = TEXT_LINE

        ' From here on, "skipped" means a piece is cut but not stored. Four pieces are skipped
        ' before SP_INST(0), and the second of them ends at a plain CR LF instead of a break.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        ' SP_INST gets two elements, indices 0 and 1, and both are filled below.
        inputs.C_WALL.SP_INST = New Double(1) {}
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SP_INST(0) = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        ' The piece right after SP_INST(0) becomes SP_ST_D.
        inputs.C_WALL.SP_ST_D = TEXT_LINE

        ' Four pieces are skipped before SP_INST(1), and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SP_INST(1) = TEXT_LINE

        ' Four pieces are skipped before the SHP values, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        ' SHP_MAT and SHP_INST get two elements each. Index 0 of each is filled now, and index 1
        ' after three more skipped pieces.
        inputs.C_WALL.SHP_MAT = New Double(1) {}
        inputs.C_WALL.SHP_INST = New Double(1) {}
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SHP_MAT(0) = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SHP_INST(0) = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SHP_ST_D = TEXT_LINE

        ' Three pieces are skipped here, and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SHP_MAT(1) = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SHP_INST(1) = TEXT_LINE

        ' Five pieces are skipped, and the third ends at a plain CR LF. SCP_INST is then created
        ' with two elements and its index 0 is filled.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SCP_INST = New Double(1) {}
        inputs.C_WALL.SCP_INST(0) = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SCP_ST_D = TEXT_LINE
        ' Four pieces are skipped before SCP_INST(1), and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SCP_INST(1) = TEXT_LINE
        ' Five pieces are skipped before SW_Trench_SOIL and SW_ST_D, which come from two
        ' consecutive pieces. The third skipped piece ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SW_Trench_SOIL = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SW_ST_D = TEXT_LINE

        ' Four pieces are skipped before SW_Trench_ROCK, and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SW_Trench_ROCK = TEXT_LINE

        ' Four pieces are skipped before grout_MAT and grout_INST, and the third ends at a plain
        ' CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.grout_MAT = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.grout_INST = TEXT_LINE

        ' Five pieces are skipped, and the third ends at a plain CR LF. RC is then created with
        ' three elements.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        ' RC is filled out of index order: index 1 here, then 0 and 2 further down, each after its
        ' own run of skipped pieces.
        inputs.C_TB.RC = New Double(2) {}
        inputs.C_TB.RC(1) = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.ST_D = TEXT_LINE

        ' Four pieces are skipped before RC(0), and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.RC(0) = TEXT_LINE

        ' Five pieces are skipped before RC(2), and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.RC(2) = TEXT_LINE
        ' Five pieces are skipped, and the third ends at a plain CR LF. SC is then created with
        ' three elements and filled in index order 0, 1, 2.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.SC = New Double(2) {}

        inputs.C_TB.SC(0) = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.ST_D = TEXT_LINE
        ' Four pieces are skipped before SC(1), and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.SC(1) = TEXT_LINE

        ' Five pieces are skipped before SC(2), and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.SC(2) = TEXT_LINE

        ' Four pieces are skipped, and the third ends at a plain CR LF. Strand_MAT is then created
        ' with 16 elements; only indices 0 to 3 are filled below, and the rest stay 0.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.Strand_MAT = New Double(15) {}
        inputs.C_TB.Strand_MAT(0) = TEXT_LINE

        ' The same five-piece pattern comes before Strand_MAT(1), (2), (3) and StrutRateA. Three
        ' pieces end at breaks, the fourth ends at a plain CR LF and the fifth at a break.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.Strand_MAT(1) = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.Strand_MAT(2) = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_TB.Strand_MAT(3) = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        ' StrutRateA and INST come from two consecutive pieces.
        inputs.C_STR.StrutRateA = TEXT_LINE

        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_STR.INST = TEXT_LINE
        ' Four pieces are skipped before StrutRateB, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_STR.StrutRateB = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_STR.INST = TEXT_LINE
        ' Four pieces are skipped before C_SLB.C_MAT and C_INST, and the third ends at a plain CR
        ' LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_SLB.C_MAT = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_SLB.C_INST = TEXT_LINE
        ' Four pieces are skipped before R_MAT and R_INST, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_SLB.R_MAT = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_SLB.R_INST = TEXT_LINE
        ' Ten pieces, the longest run in the file, lie between R_INST and WaleRateA. The third and
        ' ninth of them end at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_WALE.WaleRateA = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_WALE.INST = TEXT_LINE
        ' Four pieces are skipped before WaleRateB, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        inputs.C_WALE.WaleRateB = TEXT_LINE
        ' Five pieces are skipped before C_EXC.B_M and B_L, and the fourth ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_EXC.B_M = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_EXC.B_L = TEXT_LINE
        ' Four pieces are skipped before C_M and C_L, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_EXC.C_M = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_EXC.C_L = TEXT_LINE
        ' Five pieces are skipped before S_L and ST_D, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_EXC.S_L = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_EXC.ST_D = TEXT_LINE
        ' Four pieces are skipped before R_L, and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        inputs.C_EXC.R_L = TEXT_LINE
        ' Five pieces are skipped before H_E, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_EXC.H_E = TEXT_LINE
        ' Four pieces are skipped, and the third ends at a plain CR LF. The three C_WTR wells
        ' values then come from consecutive pieces.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_WTR.Wells_MAT = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WTR.Wells_INST = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WTR.Wells_ST_D = TEXT_LINE
        ' Four pieces are skipped before Pumps_INST, and the second ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WTR.Pumps_INST = TEXT_LINE
        ' Four pieces are skipped before SP_Lagging_M and SP_Lagging_I, and the third ends at a
        ' plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_WALL.SP_Lagging_M = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SP_Lagging_I = TEXT_LINE
        ' Four pieces are skipped before SW_Tremie_MAT and SW_Tremie_INST, and the third ends at a
        ' plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SW_Tremie_MAT = TEXT_LINE
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        inputs.C_WALL.SW_Tremie_INST = TEXT_LINE
        ' Five pieces are skipped before C_TB.Header, and the third ends at a plain CR LF.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)


        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)

        inputs.C_TB.Header = TEXT_LINE
        ' Three more pieces are skipped, and the last ends at a plain CR LF. d1 then points at the
        ' line feed of that CR LF, where the unit-system read starts.
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(TextBreak, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        d2 = TEXT_LINES.IndexOf(vbCrLf, d1)
        TEXT_LINE = TEXT_LINES.Substring(d1, d2 - d1)
        d1 = d1 + TEXT_LINE.Length + 1
        Try

            ' The last value runs from d1 up to a delimiter character whose code comes from
            ' BinaryResources. If that read or its conversion throws, UnitSystem keeps its
            ' previous value.
            TEXT_LINE = UnitConversions.GetTextToCharNew(TEXT_LINES, d1, ChrW(BinaryResources.GetInt(24)))
            inputs.UnitSystem = TEXT_LINE
        Catch ex As Exception

        End Try

        ' UnitSystem is raised to at least 1: 0 or a negative value becomes 1, while 2 stays 2.
        ' This runs only on the normal path, because an open failure jumps past it.
        inputs.UnitSystem = Max(inputs.UnitSystem, 1)

PROC_EXITXX:
        Try

            ' Releases file number 1. A close error is ignored, so no error surfaces when nothing
            ' is open.
            FileClose(fn)
        Catch ex As Exception

        End Try
    End Sub

End Module
