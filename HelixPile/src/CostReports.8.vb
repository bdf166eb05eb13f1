' Loads a nested country, state and city cost table and a currency list from text files into
' record arrays, and flattens one set of cost inputs into a delimited string. Both loaders read
' the whole file through file number 1 into one string with CRLF line ends. They then scan it one
' character at a time: each line feed closes a field and a single delimiter character closes a
' record. The cost loader nests records by country and state index, so rows must be grouped by
' those indices. The string writer appends fields in a fixed order that a reader must follow.
Imports System.IO
Module CostReports
    Public Sub UpdateCostListFromDB(ByRef Casedata() As Country2, ByVal FILE_NAME As String)
        Dim A As String
        Dim A1 As String
        Dim A2 As String
        Dim A3 As Integer
        Dim A4 As Integer
        Dim A5 As Integer
        Dim A6 As Integer
        Dim A7 As Integer
        Dim A15 As Integer
        Dim wsize As Long
        Dim fileName As String = FILE_NAME
        Try
            ' File number 1 is used by both loaders. If the first open fails, number 1 is closed
            ' and the file opened once more; a second failure goes to the outer handler.
            A3 = 1
            Try
                FileOpen(A3, fileName, OpenMode.Input)
            Catch ex2 As Exception
                FileClose(A3)
                FileOpen(A3, fileName, OpenMode.Input)
            End Try
            ' Each line is rejoined with CRLF, so the scan below meets CR then LF at every line
            ' end.
            Do While Not EOF(A3)
                A = LineInput(A3)
                wsize += 1
                A2 = A2 & A & vbCrLf
            Loop

            A4 = A2.Length
            Dim A8 As Integer = -1
            Dim A9 As Integer
            Dim A10 As Integer = -1
            Dim A11 As Integer = -1

            Dim A13 As String = ""
            Dim A14 As String = ""
            Dim A12 As Integer = 0
            ' A6 is never assigned, so the scan starts at index 0. A13 gets the previous character
            ' before the current one is fetched, so at a line feed it holds the line's text and
            ' its trailing CR. After a reset, the line feed itself is carried into the next field.
            For A5 = A6 To A4 - 1
                A13 = A13 + A14
                A14 = A2.Substring(A5, 1)

                If Asc(A14) = 10 Then
                    Try
                        A1 = A13.Replace("", "")
                    Catch ex As Exception

                    End Try
                    ' A7 is the line position within the current record and picks the field that
                    ' line fills; positions 9 and above match no case.
                    Select Case A7
                        Case 0
                            A9 = CInt(A1)

                            ' A8 is the highest country index seen. A higher index grows Casedata
                            ' to that bound and sets A10 to 1000, so the next state index always
                            ' differs and opens a fresh state. An index not above A8 keeps filling
                            ' the current country: indices 0, 1, 1 put the third record into
                            ' country 1.
                            If A9 > A8 Then
                                A8 = A9
                                ReDim Preserve Casedata(A9)
                                A10 = 1000
                            End If
                        Case 1
                            Casedata(A8).Name = A1
                        Case 2
                            A9 = CInt(A1)
                            ' A new state index restarts the city counter and sets the States
                            ' upper bound to that index. Consecutive records with the same state
                            ' index append cities to one state.
                            If A9 <> A10 Then
                                A11 = -1
                                A10 = A9
                                ReDim Preserve Casedata(A8).States(A9)
                            End If
                        Case 3
                            Casedata(A8).States(A10).Name = A1

                        Case 4
                            ' Each record's ZIP1 line appends one city, so the later fields and
                            ' M_Tot go to the city just added.
                            A11 = A11 + 1
                            ReDim Preserve Casedata(A8).States(A10).Cities(A11)
                            Casedata(A8).States(A10).Cities(A11).ZIP1 = A1
                        Case 5
                            Casedata(A8).States(A10).Cities(A11).ZIP2 = A1
                        Case 6
                            Casedata(A8).States(A10).Cities(A11).City = A1
                        Case 7
                            Casedata(A8).States(A10).Cities(A11).M_mat = CDbl(A1)
                        Case 8
                            Casedata(A8).States(A10).Cities(A11).M_Inst = CDbl(A1)
                    End Select
                    A7 += 1
                    A13 = ""

                End If

                ' A space ends a record. M_Tot is parsed from the text after the last line only
                ' when A7 = 10, meaning ten lines were seen. The extra increment of A5 skips the
                ' character after the space, and the counters reset for the next record.
                If A14 = Chr(32) Then
                    If A7 = 10 Then
                        A1 = A13
                        Casedata(A8).States(A10).Cities(A11).M_Tot = CDbl(A1)
                    End If
                    A15 = A15 + 1
                    A5 = A5 + 1
                    A7 = 0
                    A12 += 1
                    A13 = ""
                    A14 = ""
                End If
            Next A5

        Catch ex As Exception
            ' Any failure lands here, including a conversion error in CInt or CDbl. The message
            ' shows only if no record was completed, so a later fault is silent and keeps the
            ' records already read.
            If A15 = 0 Then MsgBox("File Not Found. Unable to Open: " & fileName, MsgBoxStyle.OkOnly)
        Finally
            ' Runs after success or failure, so file number 1 is free for the next open.
            FileClose(A3)
        End Try
    End Sub
    ''' <summary>
    ''' Uses the same read-and-scan scheme, with records ended by character 17. A record's first
    ''' line becomes DES, and the text between that line and the terminator becomes CurveValue.
    ''' </summary>
    Public Sub UpdateCurrencyListFromDB(ByRef Casedata() As Currency, ByVal FILE_NAME As String)
        Dim A As String
        Dim a2 As String
        Dim A3 As Integer
        Dim A4 As Integer
        Dim A5 As Integer
        Dim A6 As Integer
        Dim A7 As Integer
        Dim A8 As Integer
        Dim fileName As String = FILE_NAME
        Try
            A3 = 1

            Try
                FileOpen(A3, fileName, OpenMode.Input)
            Catch ex2 As Exception
                FileClose(A3)
                FileOpen(A3, fileName, OpenMode.Input)
            End Try
            Do While Not EOF(A3)
                A = LineInput(A3)
                a2 = a2 & A & vbCrLf
            Loop

            A4 = a2.Length
            Dim A9 As Integer = 0

            Dim A13 As String = ""
            Dim A14 As String = ""
            A9 = 0
            For A5 = A6 To A4 - 1
                A13 = A13 + A14
                A14 = a2.Substring(A5, 1)

                ' A8 counts lines in the current record. Only the first line grows Casedata to
                ' index A9 and stores the text, with its trailing CR, as the description.
                If Asc(A14) = 10 Then
                    If A8 = 0 Then
                        ReDim Preserve Casedata(A9)
                        Casedata(A9).DES = A13
                    End If

                    A8 = A8 + 1
                    A13 = ""
                End If
                ' CurveValue is parsed only when exactly one line preceded the terminator. A9 then
                ' moves to the next slot, the character after the terminator is skipped, and A7
                ' counts finished records for the error message.
                If A14 = Chr(17) Then

                    If A8 = 1 Then
                        Casedata(A9).CurveValue = CDbl(A13)
                    End If
                    A7 = A7 + 1
                    A5 = A5 + 1
                    A8 = 0
                    A9 += 1
                    A13 = ""
                    A14 = ""
                End If
            Next A5

        Catch ex As Exception
            ' The message shows only when no record was finished, so a bad number after the first
            ' record fails silently.
            If A7 = 0 Then MsgBox("File Not Found. Unable to Open: " & fileName, MsgBoxStyle.OkOnly)

        Finally
            FileClose(A3)
        End Try
    End Sub


    ''' <summary>
    ''' Appends to DCO without clearing it, putting Break_Point after every value in a fixed order a
    ''' reader must consume field by field. Values use the default string conversion, so numbers and
    ''' booleans take the current culture's format.
    ''' </summary>
    Sub Deep_Cost_Options_To_String(ByRef DCO As String, ByRef data As CostInputs, ByRef Break_Point As String, ByRef VersionNumber As Double)

        'start C%

        DCO = DCO & data.CountryDes & Break_Point
        DCO = DCO & data.StateDes & Break_Point
        DCO = DCO & data.CityCST.City & Break_Point
        DCO = DCO & data.CityCST.M_mat & Break_Point
        DCO = DCO & data.CityCST.M_Inst & Break_Point
        DCO = DCO & data.CityCST.M_Tot & Break_Point
        DCO = DCO & data.CityCST.ZIP1 & Break_Point
        DCO = DCO & data.CityCST.ZIP2 & Break_Point
        DCO = DCO & data.CityCST.Use_Mtot & Break_Point
        'End C%

        'Start M%
        DCO = DCO & data.CUR.DES & Break_Point
        DCO = DCO & data.CUR.CurveValue & Break_Point
        DCO = DCO & data.Currency_AutoConvert & Break_Point
        'End M%

        ' Start D%
        DCO = DCO & data.Use_Length & Break_Point
        DCO = DCO & data.Exc_L & Break_Point
        DCO = DCO & data.Exc_PER & Break_Point
        DCO = DCO & data.Exc_Lsup & Break_Point
        'END D%

        'START t%()
        DCO = DCO & data.TimeType & Break_Point
        DCO = DCO & data.TimePerStage & Break_Point
        DCO = DCO & data.TimeTotal & Break_Point
        'End t%()

        'START Ex%
        DCO = DCO & data.C_EXC.Use_Exc_Mult & Break_Point
        DCO = DCO & data.C_EXC.Exc_Mult & Break_Point
        DCO = DCO & data.C_EXC.VOL_EXP & Break_Point
        DCO = DCO & data.C_EXC.Use_Mcompact & Break_Point '4
        DCO = DCO & data.C_EXC.Use_Sizefactors & Break_Point '5
        DCO = DCO & data.C_EXC.FrictionFactor & Break_Point
        DCO = DCO & data.C_EXC.MassFactor & Break_Point '7
        DCO = DCO & data.C_EXC.ContaminationType & Break_Point
        DCO = DCO & data.C_EXC.D1 & Break_Point
        DCO = DCO & data.C_EXC.D2 & Break_Point
        DCO = DCO & data.C_EXC.CP & Break_Point
        DCO = DCO & data.C_EXC.ContaminationM & Break_Point '12
        ' Only MC elements 0, 1 and 4 are written, so MC needs at least five elements.
        DCO = DCO & data.C_EXC.MC(0) & Break_Point
        DCO = DCO & data.C_EXC.MC(1) & Break_Point
        DCO = DCO & data.C_EXC.MC(4) & Break_Point
        'END Ex%


        'START Wt%()
        DCO = DCO & data.C_WTR.Include & Break_Point
        DCO = DCO & data.C_WTR.Include_Pumps & Break_Point
        DCO = DCO & data.C_WTR.Include_wells & Break_Point
        DCO = DCO & data.C_WTR.Wells_Nuser & Break_Point
        DCO = DCO & data.C_WTR.Wells_ST_D & Break_Point
        DCO = DCO & data.C_WTR.Pumps_Nwell & Break_Point
        DCO = DCO & data.C_WTR.Pumps_Nuser & Break_Point
        DCO = DCO & data.C_WTR.Pumps_User & Break_Point
        DCO = DCO & data.C_WTR.Wells_SP & Break_Point
        DCO = DCO & data.C_WTR.Wells_User & Break_Point
        'END Wt%()

        'START TBS%
        DCO = DCO & data.C_TB.S_Type & Break_Point
        DCO = DCO & data.C_TB.Use_M_Obstruct & Break_Point
        DCO = DCO & data.C_TB.M_Obstruct & Break_Point
        DCO = DCO & data.C_TB.R_Type & Break_Point
        DCO = DCO & data.C_TB.Use_Header & Break_Point
        DCO = DCO & data.C_TB.Header & Break_Point
        DCO = DCO & data.C_TB.UseSizeFactors & Break_Point
        DCO = DCO & data.C_TB.FactorF & Break_Point
        DCO = DCO & data.C_TB.FactorM & Break_Point
        DCO = DCO & data.C_TB.grout_Over & Break_Point
        'END TBS%

        'START SLB%
        DCO = DCO & data.C_SLB.Mties & Break_Point
        DCO = DCO & data.C_SLB.Mtop & Break_Point
        DCO = DCO & data.C_SLB.Conventional & Break_Point
        'End SLB%

        'Start WALE%
        DCO = DCO & data.C_WALE.Include & Break_Point
        DCO = DCO & data.C_WALE.WaleFlag & Break_Point
        DCO = DCO & data.C_WALE.WaleRateD & Break_Point
        'END WALE%

        'START WALL_COSTS
        DCO = DCO & data.C_WALL.SP_Type & Break_Point
        DCO = DCO & data.C_WALL.SHP_Type & Break_Point
        DCO = DCO & data.C_WALL.SW_Over & Break_Point
        DCO = DCO & data.C_WALL.SW_M_R & Break_Point
        DCO = DCO & data.C_WALL.M_Obstruct & Break_Point
        DCO = DCO & data.C_WALL.Use_M_Obstruct & Break_Point
        DCO = DCO & data.C_WALL.FactorF & Break_Point
        DCO = DCO & data.C_WALL.FactorM & Break_Point
        DCO = DCO & data.C_WALL.Use_SizeFactors & Break_Point
        DCO = DCO & data.C_WALL.DoNotAllowLessThan1 & Break_Point
        'END WALL_COSTS

        DCO = DCO & data.Include_MOB & Break_Point
        DCO = DCO & data.Include_Over & Break_Point
        DCO = DCO & data.Include_Cont & Break_Point
        DCO = DCO & data.Include_MGlobal & Break_Point
        DCO = DCO & data.P_MOB & Break_Point
        DCO = DCO & data.P_Over & Break_Point
        DCO = DCO & data.P_Cont & Break_Point
        DCO = DCO & data.M_Global & Break_Point
        DCO = DCO & data.Use_total_M & Break_Point


        ' UnitSystem is written only for version 10.89 or later, so whether the string has this
        ' last field depends on the version; a reader must apply the same test.
        If VersionNumber >= 10.89 Then
            DCO = DCO & data.UnitSystem & Break_Point
        End If


    End Sub
End Module
