''' <summary>
''' Writes plain-text log and report files through the Visual Basic numbered-file functions, and
''' compares two batch result files block by block. Each LogFile holds a file number and a path: a
''' StartFile overload opens the file and truncates it, WriteMSG and the table writers print lines
''' unless IsMuted is set, and CloseFile releases the number. The constructors copy the shared
''' RootPath into FilePath, so RootPath has to be set before a log is built. CompareBatchFiles pairs
''' Start:/End: blocks from both inputs, parses the blocks that differ, lists the differing cells,
''' and sends all of it to a log that an external editor then opens.
''' </summary>
Module FileUtilities
    ''' <summary>
    ''' Module fields are set up when the module is first used, so each log's FilePath keeps
    ''' whatever RootPath held at that moment.
    ''' </summary>
    Public DefaultLog As New LogFile()
    Public NumberedLog As New LogFile(BinaryResources.GetInt(332))
    ' Sub-folder of the documents folder that the application log (applog.txt) always lies in.
    Public subProjectAllwayInFolder As String = "\"

    Public Class LogFile
        ' The editors the batch comparison logs are opened in (guess: Notepad, and WordPad for the word editor)
        Private Const ShellEditorString As String = "notepad.exe"
        Private Const EditorWord As String = "write.exe"
        ''' <summary>
        ''' Number passed to FileOpen, PrintLine and FileClose; zero means no number was assigned,
        ''' and the parameterless StartFile overloads replace it with the default.
        ''' </summary>
        Public FileNumber As Integer
        Public BasePath As String
        ''' <summary>
        ''' Shared by every LogFile and copied only when one is constructed, so changing it later
        ''' does not move logs that already exist.
        ''' </summary>
        Public Shared RootPath As String
        Public FilePath As String
        ''' <summary>
        ''' When True, WriteMSG, WriteSoilCodeCaseTable and every WriteTableDataString overload
        ''' write nothing; the line that StartFile(value) writes is not muted.
        ''' </summary>
        Public IsMuted As Boolean
        ''' <summary>
        ''' Design-section index: StartFile(DSindex) stores it, SetDefault sets it to 0 and
        ''' SetDefaultApplog to -1; Status follows the same pattern.
        ''' </summary>
        Public DSindex As Integer
        Public Status As Integer

        Public Sub New()
            FileNumber = BinaryResources.GetInt(312)
            FilePath = RootPath
        End Sub
        Public Sub New(ByVal i As Integer)
            FileNumber = i
            FilePath = RootPath
        End Sub
        ''' <summary>
        ''' RootPath and filename are joined with no separator, so one of them must supply it.
        ''' </summary>
        Public Sub New(ByVal i As Integer, ByVal filename As String)
            FileNumber = i
            BasePath = RootPath
            FilePath = BasePath & filename
        End Sub
        Public Sub SetDefault()
            FileNumber = BinaryResources.GetInt(312)
            BasePath = UnitConversions.DemoSettings & "\Temp\"
            ' FilePath is emptied, so a path must be assigned before StartFile() can open
            ' anything.
            FilePath = ""
            DSindex = 0
            Status = 0
        End Sub
        ''' <summary>
        ''' Points the log at applog.txt in the sub-folder under the documents folder, and deletes
        ''' any earlier copy so the next open starts with an empty file.
        ''' </summary>
        Public Sub SetDefaultApplog()
            FileNumber = BinaryResources.GetInt(811)
            BasePath = GetDeepEXDocumentsFolder() & "\" & UnitConversions.FileNameZ & subProjectAllwayInFolder
            FilePath = BasePath & "applog.txt"

            Try
                If My.Computer.FileSystem.FileExists(FilePath) Then
                    My.Computer.FileSystem.DeleteFile(FilePath)
                End If
            Catch ex As Exception

            End Try
            DSindex = -1
            Status = -1
        End Sub
        ''' <summary>
        ''' Opens one output file for each design section. For example, DSindex 2 gives file number
        ''' 12 and RootPath\Output.DS2.txt.
        ''' </summary>
        Public Sub StartFile(ByRef DSindex As Integer)
            FilePath = RootPath & "\Output.DS" & CStr(DSindex) & ".txt"
            Me.DSindex = DSindex
            Status = 0
            FileNumber = 10 + DSindex
            ' The number is closed first in case an earlier run left it open, and any error from
            ' that close is ignored.
            Try
                FileClose(FileNumber)
            Catch ex As Exception

            End Try
            Try
                FileOpen(FileNumber, FilePath, OpenMode.Output)
            Catch ex As Exception
                ' When the fixed number cannot be opened, a free number is taken and appended to
                ' the name. If FreeFile returns 3 for section 2, the file is Output.DS23.txt, and
                ' FileNumber keeps 3 for later writes.
                FileNumber = FreeFile()
                FilePath = RootPath & "\Output.DS" & CStr(DSindex) & "" & CStr(FileNumber) & ".txt"
                FileOpen(FileNumber, FilePath, OpenMode.Output)
            End Try
            ' Header text is read from the current project's design section at that index, so the
            ' index must be valid there.
            Dim header As String = vbTab & "Design sections name : " & CountryLookup.Project3D.DesignSections(Me.DSindex).Name
            PrintLine(FileNumber, header)
            header = vbTab & "Date : " & CStr(Today)
            PrintLine(FileNumber, header)
        End Sub
        Public Sub StartFile()
            If FileNumber = 0 Then
                FileNumber = BinaryResources.GetInt(312)
            End If
            Try
                FileClose(FileNumber)
            Catch ex As Exception
            End Try
            ' An open failure is shown in a message box and not raised, so the caller carries on,
            ' and later writes to the unopened number are dropped by WriteMSG's catch.
            Try
                FileOpen(FileNumber, FilePath, OpenMode.Output)
            Catch ex As Exception
                MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "Error When Start File")
            End Try
        End Sub
        Public Sub StartFile(ByVal value As String)
            If FileNumber = 0 Then
                FileNumber = BinaryResources.GetInt(312)
            End If
            Try
                FileClose(FileNumber)
            Catch ex As Exception
            End Try
            Try
                FileOpen(FileNumber, FilePath, OpenMode.Output)
            Catch ex As Exception
                MsgBox(ex.ToString(), MsgBoxStyle.OkOnly, "Error When Start File")
            End Try
            ' Printed directly and not through WriteMSG, so this first line is written even when
            ' IsMuted is set.
            PrintLine(FileNumber, value)
        End Sub
        Public Sub CloseFile()
            FileClose(FileNumber)
        End Sub
        Public Sub WriteMSG(ByRef msg As String)
            If IsMuted = False Then
                ' Write errors, for example on a closed file number, are swallowed, and the
                ' message is lost.
                Try
                    PrintLine(FileNumber, msg)
                Catch ex As Exception
                    ex.ToString()
                End Try


            End If
        End Sub
        ''' <summary>
        ''' Heads the lines that follow in the log with the stage they belong to.
        ''' </summary>
        Public Sub WriteStageNumber(ByVal stage As Integer, ByRef project As CountryLookup.ProjectModel)
            ' Goes through WriteMSG, so muting applies here too.
            WriteMSG("Stage " & stage)
        End Sub
        ''' <summary>
        ''' Writes the factors of one case of a soil code set, a line each.
        ''' </summary>
        Public Sub WriteSoilCodeCaseTable(ByRef Code As SoilCodeDefaults.SoilCodeSet, ByVal CaseIndex As Integer)
            If Me.IsMuted = True Then Exit Sub
            WriteMSG("Soil code: " & Code.Name & ", case " & CaseIndex)
            Dim Table(,) As String = Nothing
            ' The table is filled by GenerateSoilCodeCaseTableVertical. Row 0 is read as names and
            ' row 1 as values; cells whose name is Nothing are skipped. A name "c" with value "10"
            ' prints as "c = 10".
            SoilCodeDefaults.GenerateSoilCodeCaseTableVertical(Table, Code.Cases(CaseIndex), False, Code.Name, False, False, False, False, False, False, False)
            For j As Integer = 0 To Table.GetUpperBound(1)
                If Table(0, j) IsNot Nothing Then WriteMSG(Table(0, j) & " = " & Table(1, j))
            Next
        End Sub
        ''' <summary>
        ''' Writes one line for each index of the first dimension, joining the cells with no
        ''' separator.
        ''' </summary>
        Public Sub WriteTableDataString(ByRef TableData(,) As String)
            If Me.IsMuted = True Then
                Exit Sub
            End If
            If TableData Is Nothing Then
                Exit Sub
            End If
            Dim i, l, nr, nc As Integer
            Dim r As String
            nr = TableData.GetUpperBound(1)
            For l = 0 To TableData.GetUpperBound(0)
                r = ""
                For i = 0 To nr '   Split the row into indevidual cells
                    r = r & TableData(i, l)
                Next i
                PrintLine(FileNumber, r)
            Next l
        End Sub
        ''' <summary>
        ''' Lines start with SpaceString. With charcounter above zero, each cell is padded with
        ''' spaces and cut to exactly charcounter characters; with zero or less, the cells are
        ''' joined as they are.
        ''' </summary>
        Public Sub WriteTableDataString(ByRef TableData(,) As String, ByVal charcounter As Integer, ByVal SpaceString As String)
            If TableData Is Nothing Then
                Exit Sub
            End If
            If Me.IsMuted = True Then
                Exit Sub
            End If
            Dim i, l, nr, nc As Integer
            Dim r, temp, t As String
            nr = TableData.GetUpperBound(1)
            nc = TableData.GetUpperBound(0)
            If charcounter > 0 Then
                ' Padding string: charcounter cannot exceed a cell's length plus the length of
                ' this string, or Substring throws.
                t = "                                                                                                            "
                For l = 0 To nc
                    r = SpaceString  '   Split the row into indevidual cells
                    For i = 0 To nr
                        temp = TableData(i, l) & t
                        ' With charcounter 6, "Load" becomes "Load  " and "Moment12" becomes
                        ' "Moment", so the columns line up.
                        temp = temp.Substring(0, charcounter)
                        r = r & temp
                    Next i
                    PrintLine(FileNumber, r)
                Next l
            Else
                For l = 0 To nc
                    r = SpaceString  '   Split the row into indevidual cells
                    For i = 0 To nr
                        r = r & TableData(i, l)
                    Next i
                    PrintLine(FileNumber, r)
                Next l
            End If
        End Sub
        ''' <summary>
        ''' Puts SpaceString between cells but not after the last one: cells "a", "b", "c" with ";"
        ''' give "a;b;c".
        ''' </summary>
        Public Sub WriteTableDataString(ByRef TableData(,) As String, ByVal SpaceString As String)
            If Me.IsMuted = True Then
                Exit Sub
            End If
            If TableData Is Nothing Then
                Exit Sub
            End If
            Dim i, l, nr, nc As Integer
            Dim r, temp As String
            nr = TableData.GetUpperBound(1)
            nc = TableData.GetUpperBound(0)
            r = ""
            For l = 0 To nc
                For i = 0 To nr - 1  '   Split the row into indevidual cells
                    r = r & TableData(i, l) & SpaceString
                Next i
                r = r & TableData(nr, l)
                PrintLine(FileNumber, r)
                r = ""
            Next l
        End Sub
        ''' <summary>
        ''' Compares two batch files one block at a time and writes each block's verdict, numbered
        ''' from 1, to applog.txt in FileNameOutPut, then opens that log in the editor named by
        ''' ShellEditorString.
        ''' </summary>
        Public Sub CompareBatchFiles(ByRef FileName1 As String, ByRef FileName2 As String, ByRef FileNameOutPut As String)
            Dim i, j As Integer
            Dim s1, s2 As String
            Dim ResultData1, ResultData2 As String(,)
            Dim calcRessult1, calcRessult2 As Boolean
            Dim CalcString1, CalcString2, s3, s4 As String
            Dim q As Process
            Dim fo As LogFile
            ' Each input number is closed before it is opened so that a handle left over from an
            ' earlier run cannot block the open.
            FileClose(BinaryResources.GetInt(1098))
            FileOpen(BinaryResources.GetInt(1098), FileName1, OpenMode.Input)
            FileClose(BinaryResources.GetInt(1525))
            FileOpen(BinaryResources.GetInt(1525), FileName2, OpenMode.Input)
            FileClose(BinaryResources.GetInt(870))
            fo = New LogFile
            fo.FileNumber = BinaryResources.GetInt(870)
            fo.BasePath = FileNameOutPut
            ' FileNameOutPut is joined directly to the file name, so it must end with a path
            ' separator.
            fo.FilePath = FileNameOutPut & "applog.txt"
            fo.StartFile()
            fo.WriteMSG("Start Baching:")
            fo.WriteMSG("Batch Input File 1: " & FileName1)
            fo.WriteMSG("Batch Input File 2: " & FileName2)
            j = 0
            Try
                ' Only the first file's end stops the loop; once the second file is exhausted, its
                ' reader returns Nothing, and each later block of file 1 is reported as a problem.
                Do While Not EOF(BinaryResources.GetInt(1098))
                    s1 = BatchReadFromStartToEnd(BinaryResources.GetInt(1098))
                    s2 = BatchReadFromStartToEnd(BinaryResources.GetInt(1525))
                    j = j + 1
                    If s1 <> s2 Then
                        ' Cell-by-cell comparison runs only when both blocks were parsed and both
                        ' report a calcRessult of True.
                        BatchReadCalcString(s1, ResultData1, calcRessult1, CalcString1)
                        BatchReadCalcString(s2, ResultData2, calcRessult2, CalcString2)
                        fo.WriteMSG("Problem in row Number:" & CStr(j) & " App Nonconformites Calc  " & CalcString1)
                        If ((calcRessult1 = True) And (calcRessult2 = True)) Then
                            s3 = BatchCompareResultTable(ResultData1, ResultData2)
                            fo.WriteMSG(s3)
                        End If
                    Else
                        ' In this branch CalcString1 is not parsed again; it still holds the value
                        ' from the most recent mismatch, or nothing if none has occurred.
                        fo.WriteMSG("OK- Row Number:" & CStr(j) & " App Nonconformites Calc  " & CalcString1)
                    End If
                Loop
            Catch ex As Exception
            End Try
            fo.CloseFile()
            FileClose(BinaryResources.GetInt(1098))
            FileClose(BinaryResources.GetInt(1525))
            q = New Process()
            q.StartInfo = New ProcessStartInfo(ShellEditorString, fo.FilePath)
            q.Start()
        End Sub
        ''' <summary>
        ''' Same comparison, but it also records each block's result in Batch.CellFlags and opens
        ''' the log only when at least one block differs.
        ''' </summary>
        Public Sub CompareBatchFiles(ByRef FileName1 As String, ByRef FileName2 As String, ByRef FileNameOutPut As String, ByRef Batch As ReportExporter.ResultTable, ByRef FileDir As String)
            Dim i, j As Integer
            Dim s1, s2 As String
            Dim ResultData1, ResultData2 As String(,)
            Dim calcRessult1, calcRessult2 As Boolean
            Dim CalcString1, CalcString2, s3, s4 As String
            Dim q As Process
            Dim fo As LogFile
            Dim StartOpenEditor As Boolean
            FileClose(BinaryResources.GetInt(1098))
            FileOpen(BinaryResources.GetInt(1098), FileName1, OpenMode.Input)
            FileClose(BinaryResources.GetInt(1525))
            FileOpen(BinaryResources.GetInt(1525), FileName2, OpenMode.Input)
            FileClose(BinaryResources.GetInt(870))
            fo = New LogFile
            fo.FileNumber = BinaryResources.GetInt(870)
            fo.BasePath = FileNameOutPut
            ' FileDir serves as the log's extension: FileNameOutPut "C:\out\" with "txt" gives
            ' C:\out\applog.txt.
            fo.FilePath = FileNameOutPut & "applog." & FileDir
            fo.StartFile()
            fo.WriteMSG("Start Baching:")
            fo.WriteMSG("Batch Input File 1: " & FileName1)
            fo.WriteMSG("Batch Input File 2: " & FileName2)
            j = 0
            ' Flags are written into the last index of the first dimension, at the row index j -
            ' 1, so CellFlags needs at least as many rows as there are blocks, or the loop stops
            ' at the first row past the end.
            i = Batch.CellFlags.GetUpperBound(0)
            Try
                Do While Not EOF(BinaryResources.GetInt(1098))
                    s1 = BatchReadFromStartToEnd(BinaryResources.GetInt(1098))
                    s2 = BatchReadFromStartToEnd(BinaryResources.GetInt(1525))
                    j = j + 1
                    If s1 <> s2 Then
                        BatchReadCalcString(s1, ResultData1, calcRessult1, CalcString1)
                        BatchReadCalcString(s2, ResultData2, calcRessult2, CalcString2)
                        fo.WriteMSG("Problem in row Number:" & CStr(j) & " App Nonconformites Calc  " & CalcString1)
                        Batch.CellFlags(i, j - 1) = True
                        StartOpenEditor = True
                        If ((calcRessult1 = True) And (calcRessult2 = True)) Then
                            s3 = BatchCompareResultTable(ResultData1, ResultData2)
                            fo.WriteMSG(s3)
                        End If
                    Else
                        fo.WriteMSG("OK- Row Number:" & CStr(j) & " App Nonconformites Calc " & CalcString1)
                        Batch.CellFlags(i, j - 1) = False
                    End If
                Loop
            Catch ex As Exception
            End Try
            fo.CloseFile()
            FileClose(BinaryResources.GetInt(1098))
            FileClose(BinaryResources.GetInt(1525))
            ' StartOpenEditor is set only when a block differs, so a run in which every block
            ' matches opens no editor.
            If StartOpenEditor = True Then
                q = New Process()
                q.StartInfo = New ProcessStartInfo(EditorWord, fo.FilePath)
                q.Start()
            End If
        End Sub
        ''' <summary>
        ''' Skips lines until one that starts with "Start:", then gathers that line and those after
        ''' it, each ending in vbCrLf, up to and including the next line that starts with "End:".
        ''' Lines "x", "Start: 1", "a", "End: 1" return the last three and leave the file just after
        ''' "End: 1". With no Start: line the result is Nothing.
        ''' </summary>
        Public Function BatchReadFromStartToEnd(ByRef Frf As Integer) As String
            Dim Str, sTemp As String
            Do While Not EOF(Frf)
                Str = LineInput(Frf)
                If Str.StartsWith("Start:") Then
                    BatchReadFromStartToEnd = BatchReadFromStartToEnd & Str & vbCrLf
                    Do While Not EOF(Frf)
                        Str = LineInput(Frf)
                        BatchReadFromStartToEnd = BatchReadFromStartToEnd & Str & vbCrLf
                        If Str.StartsWith("End:") Then
                            Exit Function
                        End If
                    Loop
                End If
            Loop
        End Function
        ''' <summary>
        ''' The ByRef outputs are set only when their marker line is present, so values from an
        ''' earlier call stay when a marker is absent.
        ''' </summary>
        Public Sub BatchReadCalcString(ByRef inStr As String, ByRef ResultData(,) As String, ByRef calcRessult As Boolean, ByRef CalcString As String)
            Dim sr, ss As String
            Dim i, c As Integer
            Dim r, k, GetCurentRow As Integer
            Dim temp, Temp2 As String
            sr = ""
            GetCurentRow = -1
            i = 0
            Do While Not sr.StartsWith("End Calc.")
                sr = UnitConversions.GetTextToCharNew(inStr, i, Chr(13)) & vbCrLf
                ' Pieces that begin with "GetTextToChar.." are passed over and not parsed.
                If Not sr.StartsWith("GetTextToChar..") Then
                    If sr.StartsWith("CalcString:") Then
                        c = sr.IndexOf(":") + 1
                        ' Keeps everything after the first colon, including the vbCrLf added
                        ' above.
                        CalcString = sr.Substring(c, sr.Length - c)
                    ElseIf sr.StartsWith("ResultData ColumnCount:") Then
                        c = sr.IndexOf(":") + 1
                        k = CInt(sr.Substring(c, sr.Length - c))
                        ' Sizes the table to 28 fields by k + 1 rows, so this line must come
                        ' before the data rows and k must cover them all.
                        ReDim ResultData(27, k)
                    ElseIf sr.StartsWith("calcRessult.True") Then
                        calcRessult = True
                    ElseIf sr.StartsWith("calcRessult.False") Then
                        calcRessult = False
                    ElseIf sr.StartsWith("End Calc.") Then
                        Exit Do
                    Else
                        GetCurentRow += 1
                        c = 0
                        For k = 0 To 27
                            ResultData(k, GetCurentRow) = UnitConversions.GetTextToCharNew(sr, c, Chr(9))
                        Next k
                        c = c
                    End If
                End If
            Loop
        End Sub
        ''' <summary>
        ''' Returns one message for each index j that has differing cells, naming each differing
        ''' column with the label N(i). If cell (4, 0) holds "1.0" in one table and "1.00" in the
        ''' other, the message for row 0 lists "P".
        ''' </summary>
        Public Function BatchCompareResultTable(ByRef ResultData1(,) As String, ByRef ResultData2(,) As String) As String
            Dim N() As String
            Dim CompareBoolArray(,) As Boolean
            Dim CompareBoolRow As Boolean
            Dim i, j, k As Integer
            Dim s, temp, s1, s2 As String
            ' Labels for the 28 field positions that BatchReadCalcString fills.
            ReDim N(27)
            N(0) = "Name"
            N(1) = "Loadcase"
            N(2) = "Layer"
            N(3) = "DS."
            N(4) = "P"
            N(5) = "V"
            N(6) = "Mx"
            N(7) = "My"
            N(8) = "Mxy"
            N(9) = "Nx"
            N(10) = "Ny"
            N(11) = "Nxy"
            N(12) = "Tx"
            N(13) = "Ty"
            N(14) = "Txy"
            N(15) = "Sx max"
            N(16) = "Sy max"
            N(17) = "Sxy max"
            N(18) = "Ts max"
            N(19) = "Surface"
            N(20) = "bw"
            N(21) = "Combination"
            N(22) = "Starts"
            N(23) = "Service"
            N(24) = "Combination"
            N(25) = "Search"
            N(26) = "Product"
            N(27) = "Shear/Bond "
            Try
                ' An index error or a null table throws; the catch below keeps the messages
                ' already built.
                ReDim CompareBoolArray(27, ResultData1.GetUpperBound(0))
                For j = 0 To ResultData1.GetUpperBound(0)
                    CompareBoolRow = False
                    temp = ""
                    For i = 0 To ResultData1.GetUpperBound(1)
                        CompareBoolArray(i, j) = False
                        If ResultData1(i, j) = ResultData2(i, j) Then
                        Else
                            CompareBoolArray(i, j) = True
                            temp = temp & vbCrLf & N(i)
                            CompareBoolRow = True
                        End If
                    Next i
                    If CompareBoolRow = True Then
                        s1 = temp
                        temp = "Nonconformities:" & "Deep Ex. row " & CStr(j) & " column:" & s1 & vbCrLf
                        s2 = s2 & vbCrLf & temp
                    End If
                Next j
            Catch ex As Exception
            End Try
            ' s2 stays Nothing when no cell differs, and in that case the header is not added.
            If s2 <> "" Then
                s2 = "Batch Compare:" & vbTab & s2
            End If
            BatchCompareResultTable = s2
        End Function
    End Class


    ''' <summary>
    ''' Returns the first line of DoNotDeleteThisFile.ini in the project folder as the documents
    ''' folder; if that file is missing, it returns the user's Documents folder.
    ''' </summary>
    Public Function GetDeepEXDocumentsFolder() As String
        Dim FN As String
        Dim Path As String
        Dim SR As IO.StreamReader
        Dim temp As String
        FN = "\" & "DoNotDeleteThisFile.ini"
        Path = UnitConversions.ProjectFolder
        If Not Path.EndsWith("\") Then
            Path += "\"
        End If
        If My.Computer.FileSystem.FileExists(Path & FN) Then '  read text from file
            Try
                ' The file number is closed first, with errors ignored, so a handle left open
                ' earlier cannot block the read.
                FileClose(BinaryResources.GetInt(439))
            Catch ex As Exception

            End Try
            FileOpen(BinaryResources.GetInt(439), Path & FN, OpenMode.Input)
            GetDeepEXDocumentsFolder = LineInput(BinaryResources.GetInt(439))
            FileClose(BinaryResources.GetInt(439))
        Else
            GetDeepEXDocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
        End If
    End Function

End Module
