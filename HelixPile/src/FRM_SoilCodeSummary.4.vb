Partial Public Class FRM_SoilCodeSummary
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Asks for confirmation, then writes the external soil codes to the soils database file in the
    ''' project folder.
    ''' </summary>
    Private Sub BTN_SaveDatabase_Click(sender As Object, e As EventArgs) Handles ImportCombinationButton.Click
        Dim databasePath As String = UnitConversions.ProjectFolder + PublicVariables.xmlNameSoilsDatabaseFile

        Dim btn As Integer
        ' The MsgBox style is cast from GetInt(1). The reply is compared with GetInt(0) further
        ' down, and only that reply leads to the save.
        btn = MsgBox(Chr(13) & "External soil codes will be saved to: " + databasePath + Chr(13) & Chr(13) + "Do you want to proceed?", CType(BinaryResources.GetInt(1), MsgBoxStyle), UnitConversions.AppTitle + PublicVariables.buildstr_HelixPile)

        Try ' Close the file.
            ' Closes file number GetInt(17), the same number InsertCombsFromFIle1 opens, so a
            ' handle left by an import is released. Any error here is ignored.
            FileClose(BinaryResources.GetInt(17))
        Catch
        End Try
        Try
            databasePath = UnitConversions.ProjectFolder
            databasePath += PublicVariables.xmlNameSoilsDatabaseFile
        Catch
        End Try
        If btn = BinaryResources.GetInt(0) Then
            'write external soil codes to xml
            Try
                ' SaveExternalUserCodes receives the rebuilt path; any exception it raises is
                ' discarded and nothing is reported.
                SaveExternalUserCodes(databasePath)
            Catch
            End Try
        End If

    End Sub

#Region "Functions"
#Region "Importing Logs"
    ''' <summary>
    ''' Reads a text file of separator-delimited soil code records and adds one SummaryGrid row per
    ''' record. _rows is never touched here; both callers follow this with
    ''' GetUserMultipleCodesOnly(_rows) and a _selectionMatrix resize. An empty name skips
    ''' everything, including the header and matrix updates.
    ''' </summary>
    Private Sub InsertCombsFromFIle1(ByRef openfilename As String)
        ' info collects the whole file with PublicVariables.vbNewLine after each line, so the
        ' parser works on one string in which every line ends with that delimiter.
        Dim info As String = ""
        'IF user selects a file 
        If openfilename = "" Then 'USER selected a BROWSE > CANCEL operation
        Else
            Dim inputline As String
            ' startindex is a zero-based character position into the joined text, the way
            ' String.IndexOf and Substring count.
            Dim startindex As Integer, delimiterindex As Integer, _substring As String

            ' ii holds the index of the grid row being filled for the current record.
            Dim ii As Integer

            'Read the Input File (convert input file into a structure according to input columns
            Try
                ' Close the file.
                FileClose(BinaryResources.GetInt(17))
            Catch
            End Try
            Try
                ' Opens the file under number GetInt(17), with the mode cast from GetInt(0). If
                ' opening fails, parsing is skipped, but the headers and matrix are still updated
                ' at DoneWithINputfromfile.
                FileOpen(BinaryResources.GetInt(17), openfilename, CType(BinaryResources.GetInt(0), OpenMode))
            Catch
                GoTo DoneWithINputfromfile
            End Try
            ' _nl ends the read loop at the line count minus one and is then lowered once more, so
            ' a five-line file gives _nl = 3. The record loop runs only while startindex is at
            ' most _nl.
            Dim _nl As Integer = -1
            Dim linecount As Integer = -1
            Try
                Do While Not EOF(BinaryResources.GetInt(17)) ' Loop until end of file.
                    inputline = LineInput(BinaryResources.GetInt(17)) ' Read line into variable.
                    info = info + inputline + PublicVariables.vbNewLine
                    _nl += 1
                Loop
                _nl = _nl - 1
                ' Closed straight after reading and before any parsing, so the file number is free
                ' even if parsing fails.
                FileClose(BinaryResources.GetInt(17))

                'Data as a single string
                Dim str As String = info
                ' LineInput strips each line's own ending, and the loop above re-appends
                ' PublicVariables.vbNewLine. Searching for it therefore works whatever line
                ' endings the file had.
                Dim delimiter As String = PublicVariables.vbNewLine

                'get the first record and its length
                startindex = 1
                ' The first line is treated as a header. It is found by searching from character
                ' 1, cut out only for its length, and skipped by moving startindex past it by that
                ' length plus GetInt(3).
                delimiterindex = str.IndexOf(delimiter, startindex)
                _substring = str.Substring(startindex, delimiterindex - startindex) 'this is the first record
                'place index at end of first record
                startindex = startindex + _substring.Length + BinaryResources.GetInt(3)
                'Process each record
                linecount = 0
                Dim _userSoilCodeName As String
                Dim _USSoiltext As String
                Dim _USsoilcodeDGVCH As Integer
                Dim _UserSoil_ext1D1, _UserSoil_ext1D3, _UserSoil_ext1D5, _UserSoil_ext1D10 As Double
                Dim _UserSoil_ext1D20, _UserSoil_ext1D40 As Double
                Dim _UserSoil_ext1D60, _UserSoil_ext1D80 As Double
                Dim _UserSoil_ext1D120, _UserSoil_ext1D200 As Double
                Dim _UserSoil_ext1D300, _UserSoil_ext1D400 As Double
                Dim _UserSoil_ext1D500, _UserSoil_ext1D800 As Double
                Dim _UserSoil_gamma, _UserSoil_uw, _UserSoil_RN As Double
                Dim _UserSoil_RT As Double
                Dim _nRN As Integer
                Dim _text1, _color1, _Ctext, _bdepth, _ndepth As String
                Dim _lc2, _lc3 As Double
                Dim _LutipAxialNq, _daphi1, _cohUW1, _cohSu1, _cohNc1 As Double
                ' Declared without As, so these are Object. _cohsu2, _cohc2, _cohui2 and P1
                ' receive boxed Double values from CDbl below.
                Dim _cohsu2, _cohc2, _cohui2, P1
                Dim AlphaValue As Double
                ' Also Object; these three receive the raw text of the TAS fields without
                ' conversion.
                Dim _UserSoilTAS1, _UserSoilTASAlpha2, _UserSoilTASSU3
                ' Each pass reads one record. When a separator or line break is missing, IndexOf
                ' returns -1, the Substring length goes negative and throws. The Catch below then
                ' ends parsing, and the rows already added stay in the grid.
                While startindex <= _nl 'does not read the last empty line
                    linecount = linecount + BinaryResources.GetInt(0)
                    'isolate each record into fields
                    delimiterindex = str.IndexOf(PublicVariables.vbNewLine, startindex)
                    ' Before the fields, the text up to the next line break is taken, and
                    ' startindex moves past it by its length plus one.
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    startindex = startindex + _substring.Length + 1
                    'Store in variables

                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    ' Every field follows one pattern: find the next UserSoil_Separator from
                    ' startindex, take the text before it, convert it, and advance by the field
                    ' length plus GetInt(0). That added step must equal the separator's length so
                    ' the next search starts on the following field. Each record has 44
                    ' separator-terminated fields in fixed order.
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _userSoilCodeName = _substring
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _USSoiltext = _substring
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' CInt rounds fractions to the nearest even integer, so "2.5" becomes 2 and
                    ' "3.5" becomes 4. CDbl and CInt both follow the current culture's number
                    ' format and throw on an empty field.
                    _USsoilcodeDGVCH = CInt(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'Local Scour values
                    '0.01
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' The 14 scour values are read in the order given by the comments. They are
                    ' written to columns GetInt(2), then GetInt(15) through GetInt(27), in that
                    ' same order.
                    _UserSoil_ext1D1 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '0.05
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D3 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '0.1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D5 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '0.2
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D10 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '0.4
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D20 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '0.6
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D40 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '0.8
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D60 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '1.2
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D80 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '2.0
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D120 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '3.0
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D200 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '4.0
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D300 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '5.0
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D400 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '8.0
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D500 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    '10.0
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_ext1D800 = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'Unit Weight and Assumed friction angle
                    'gamma
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' Gamma, unit weight, RN, nRN and RT come next; of these, only nRN is
                    ' converted with CInt.
                    _UserSoil_gamma = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'unit weight
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_uw = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'RN
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_RN = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' A decimal here is rounded rather than rejected, so the grid may show a
                    ' different value than the file.
                    _nRN = CInt(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoil_RT = CDbl(_substring)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    'STRENGTHS


                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' text1, color1 and the cohesive curve name are kept as raw strings; an empty
                    ' one is accepted as long as its separator is present.
                    _text1 = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'color1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _color1 = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'Cohesive curve name
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _Ctext = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'lc2 factor for coh. using Constant LC1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' lc2 and lc3 are numeric, so these two fields must hold numbers in the
                    ' current culture's format.
                    _lc2 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'lc3 factor for coh. using Constant LC1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _lc3 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'base depth text factors if checked
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' The two depth-factor fields stay text and are copied to columns GetInt(73)
                    ' and GetInt(74) unchanged.
                    _bdepth = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    'Null depth Factors if checked
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _ndepth = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'alpha
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    AlphaValue = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'sPT
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' The SPT field is kept as text, unlike the numeric strength fields on either
                    ' side of it.
                    Dim NcorSPT As String = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'su1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _cohsu2 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'Su Factor
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _cohc2 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' The third cohesive value is numeric and goes to column GetInt(78).
                    _cohui2 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    'Tip Code Curve name
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    ' This field is read only to move past it. The matching grid column is filled
                    ' from PublicVariables.str_SoilsTipCurve3PointAxial, whatever the file holds.
                    _substring = str.Substring(startindex, delimiterindex - startindex)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'Tip Code nc-qc
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' P1 goes to column GetInt(80), and the next field goes to GetInt(81).
                    P1 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'Tip Code nq-qc =1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _LutipAxialNq = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'daphi1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _daphi1 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'OUNC1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _cohUW1 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'SuL1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _cohSu1 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    'NcLc1 for Short Piles Vert Shaft (qv=c*Lc*NcLc,1 when IBC = 0)
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    ' Goes to column GetInt(37), after the values placed in GetInt(256) and
                    ' GetInt(257).
                    _cohNc1 = CDbl(_substring)

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    'TAS1
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    ' All three TAS fields must be present to keep later positions aligned; TAS1
                    ' ends up in column GetInt(39).
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoilTAS1 = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'TASAlpha2
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoilTASAlpha2 = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)
                    'TASSU3
                    delimiterindex = str.IndexOf(PublicVariables.UserSoil_Separator, startindex)
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    _UserSoilTASSU3 = _substring

                    startindex = startindex + _substring.Length + BinaryResources.GetInt(0)

                    'line
                    delimiterindex = str.IndexOf(PublicVariables.vbNewLine, startindex)
                    ' Whatever follows the last separator up to the line break is discarded.
                    ' startindex moves past it by its length plus GetInt(3), the same step used
                    ' after the header.
                    _substring = str.Substring(startindex, delimiterindex - startindex)
                    startindex = startindex + _substring.Length + BinaryResources.GetInt(3)

                    'ADD Record to Data Grid view DGV#
                    SummaryGrid.Rows.Add()
                    ' Index of the row just added, found from the end of the grid by GetInt(0).
                    ' Every value below goes to this row, at a column index taken from
                    ' BinaryResources.
                    ii = SummaryGrid.Rows.Count - BinaryResources.GetInt(0)


                    'Inputs for Local Scour based on py4 equation
                    '********************************************

                    SummaryGrid(BinaryResources.GetInt(1), ii).Value = _userSoilCodeName
                    ' Column indices do not follow field order (the name went to GetInt(1), and
                    ' here GetInt(0) and GetInt(3) follow). A new field therefore needs both a
                    ' parse step above and its own column assignment here.
                    SummaryGrid(BinaryResources.GetInt(0), ii).Value = _USSoiltext
                    SummaryGrid(BinaryResources.GetInt(3), ii).Value = _USsoilcodeDGVCH

                    'UserSoil Summary Codes :defined by user : used for local scour   
                    SummaryGrid(BinaryResources.GetInt(2), ii).Value = _UserSoil_ext1D1
                    SummaryGrid(BinaryResources.GetInt(15), ii).Value = _UserSoil_ext1D3
                    SummaryGrid(BinaryResources.GetInt(16), ii).Value = _UserSoil_ext1D5
                    SummaryGrid(BinaryResources.GetInt(17), ii).Value = _UserSoil_ext1D10
                    SummaryGrid(BinaryResources.GetInt(18), ii).Value = _UserSoil_ext1D20
                    SummaryGrid(BinaryResources.GetInt(19), ii).Value = _UserSoil_ext1D40
                    SummaryGrid(BinaryResources.GetInt(20), ii).Value = _UserSoil_ext1D60
                    SummaryGrid(BinaryResources.GetInt(21), ii).Value = _UserSoil_ext1D80
                    SummaryGrid(BinaryResources.GetInt(22), ii).Value = _UserSoil_ext1D120
                    SummaryGrid(BinaryResources.GetInt(23), ii).Value = _UserSoil_ext1D200
                    SummaryGrid(BinaryResources.GetInt(24), ii).Value = _UserSoil_ext1D300
                    SummaryGrid(BinaryResources.GetInt(25), ii).Value = _UserSoil_ext1D400
                    SummaryGrid(BinaryResources.GetInt(26), ii).Value = _UserSoil_ext1D500
                    SummaryGrid(BinaryResources.GetInt(27), ii).Value = _UserSoil_ext1D800


                    ' Gamma, unit weight, RN, nRN and RT go to columns GetInt(28), GetInt(14),
                    ' GetInt(66), GetInt(42) and GetInt(67).
                    SummaryGrid(BinaryResources.GetInt(28), ii).Value = _UserSoil_gamma
                    SummaryGrid(BinaryResources.GetInt(14), ii).Value = _UserSoil_uw
                    SummaryGrid(BinaryResources.GetInt(66), ii).Value = _UserSoil_RN
                    ' Stored as an Integer, unlike the Double values around it.
                    SummaryGrid(BinaryResources.GetInt(42), ii).Value = _nRN
                    SummaryGrid(BinaryResources.GetInt(67), ii).Value = _UserSoil_RT

                    'strengths
                    '*********
                    SummaryGrid(BinaryResources.GetInt(68), ii).Value = _text1
                    'Generate Color for ROCK Lateral Curve 1
                    SummaryGrid(BinaryResources.GetInt(69), ii).Value = _color1
                    'Cohesive curve name
                    SummaryGrid(BinaryResources.GetInt(70), ii).Value = _Ctext
                    'Cohesive Lc-2
                    SummaryGrid(BinaryResources.GetInt(71), ii).Value = _lc2
                    'Cohesive Lc-3
                    SummaryGrid(BinaryResources.GetInt(72), ii).Value = _lc3

                    'Text depth factors - Base Code
                    SummaryGrid(BinaryResources.GetInt(73), ii).Value = _bdepth
                    'Null Depth Code text factors
                    SummaryGrid(BinaryResources.GetInt(74), ii).Value = _ndepth
                    'alpha
                    SummaryGrid(BinaryResources.GetInt(75), ii).Value = AlphaValue
                    'sPT
                    SummaryGrid(BinaryResources.GetInt(76), ii).Value = NcorSPT
                    'su1
                    SummaryGrid(BinaryResources.GetInt(43), ii).Value = _cohsu2
                    'suFactor
                    SummaryGrid(BinaryResources.GetInt(77), ii).Value = _cohc2
                    'cohUI
                    SummaryGrid(BinaryResources.GetInt(78), ii).Value = _cohui2

                    'Tip Code Curve name
                    SummaryGrid(BinaryResources.GetInt(79), ii).Value = PublicVariables.str_SoilsTipCurve3PointAxial
                    'Tip Code nc-qc
                    SummaryGrid(BinaryResources.GetInt(80), ii).Value = P1


                    'lutip 1 for nc = 1  and  lutip2 for nq =1
                    SummaryGrid(BinaryResources.GetInt(81), ii).Value = _LutipAxialNq

                    'daphi1
                    SummaryGrid(BinaryResources.GetInt(82), ii).Value = _daphi1

                    'ounc1
                    SummaryGrid(BinaryResources.GetInt(256), ii).Value = _cohUW1

                    'Sul1
                    SummaryGrid(BinaryResources.GetInt(257), ii).Value = _cohSu1


                    'NcLc-1 for Lpile
                    SummaryGrid(BinaryResources.GetInt(37), ii).Value = _cohNc1

                    '***********
                    'TAS vs TO
                    'TAS1
                    SummaryGrid(BinaryResources.GetInt(39), ii).Value = _UserSoilTAS1

                End While
            Catch
            End Try
' Reached after a full parse, after a parse ended by an exception, or directly when the file could
' not be opened. The headers are renumbered in every case.
DoneWithINputfromfile:
            UpdateDGRuserRowHeaders()
            'update book mark
            Try
                ' Resizes the last dimension of _selectionMatrix to the grid's row count minus
                ' GetInt(0), with the other dimension given by GetLength(GetInt(1)). ReDim
                ' Preserve allows only the last dimension to change; any exception is discarded
                ' and the matrix keeps its previous shape.
                Dim row As Integer = SummaryGrid.Rows.Count - BinaryResources.GetInt(0)
                Dim col As Integer = Me._selectionMatrix.GetLength(BinaryResources.GetInt(1))
                ReDim Preserve Me._selectionMatrix(col, row)
            Catch
            End Try
        End If
    End Sub
#End Region
#End Region
End Class
