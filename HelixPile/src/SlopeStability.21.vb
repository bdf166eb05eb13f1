' Builds tab- and brace-delimited text records from load data. PAR_ADD_NewNODE adds a distinct
' coordinate to a caller-owned array and returns a record naming its index. PAR_ADD_PRESCRIBED
' turns each wall's runs of active flags into one record per run. PAR_GEN_NODES returns decoded
' text. Arrays are passed ByRef so that resizing reaches the caller, and the functions share no
' module state.
Partial Module SlopeStability
    Public Function PAR_GEN_NODES(ByRef PRESC As List(Of SurchargeCalculations.Surcharge), ByRef LBUS As List(Of LineLoads.LineLoad), ByVal SX As Integer, ByRef WALLS As List(Of PrescribedLoads.PrescribedLoad), ByVal Ncmp As Integer, ByVal units As String, ByRef mProject As WallAnalysis.RetainingWall) As String

        Dim str As String = ""
        Dim strOUT As String = ""

        ' str is still empty here, so the returned text always comes from TextDecoder.Decode.
        If str = "" Then
            str = TextDecoder.Decode("", 61729)
        End If

        Return str

    End Function

    Public Function PAR_ADD_NewNODE(ByRef L As Double, ByRef LArray() As Double, ByRef ANL As String) As String

        Dim nn As Integer 'NAME index
        Dim strLine As String = ""
        Dim i As Integer
        Try
            ' This throws when LArray is Nothing; the Catch then starts a one-element array
            ' holding L at index 0.
            nn = LArray.GetUpperBound(0)
            'Verify if NODE in PRESC is already defined
            For i = 0 To nn
                If LArray(i) = L Then
                    ' A value exactly equal to an existing entry is already a node, so nothing is
                    ' added and an empty string is returned.
                    Return strLine
                End If
            Next
            'Add NODE
            nn += 1
            ReDim Preserve LArray(nn)
            LArray(nn) = L
            ' Example: LArray {0, 2.5} with L = 4 gives LArray {0, 2.5, 4} and the record
            ' @L[2]={ANL]={4}}.
            strLine = "@L[" & nn & "]={" & ANL & "]={" & L & "}}"
            PAR_ADD_NewNODE = strLine
        Catch ex As Exception
            nn = 0
            ReDim Preserve LArray(nn)
            LArray(nn) = L
            strLine = "@L[" & nn & "]={" & ANL & "]={" & L & "}}"
            PAR_ADD_NewNODE = strLine
        End Try

    End Function

    Public Function PAR_ADD_PRESCRIBED(ByRef WALLS As List(Of PrescribedLoads.PrescribedLoad), ByRef LSAP2NAME() As String, ByVal SX As Integer, ByRef mProject As ProjectInfoHelper.ProjectInfo2) As String

        Dim i As Integer, j As Integer
        Dim n As Integer
        Dim nwall As Integer
        Dim antemp As String = ""
        Dim WF As Double = BinaryResources.GetDouble(3)
        Dim TEMP As String = ""
        Dim p1 As Integer, p2 As Integer

        Try
            nwall = WALLS.Count - 1
            'First checks for the existing of internal walls in the preliminar exam no noding is requested
            If nwall < 0 Then PAR_ADD_PRESCRIBED = "" : Exit Function
            ' The flag count is read from the first wall and used as the scan limit for every
            ' wall.
            n = WALLS(0).IsActive.GetUpperBound(0)
            For i = 0 To nwall
                If WALLS(i).iDIR <> 3 Then
                    ' A Type other than 0 or 1 keeps the label from the previous wall.
                    Select Case WALLS(i).Type
                        Case 0 : antemp = "INC"
                        Case 1 : antemp = "CBY"
                    End Select
                    ' WF divides VAL. iDIR picks it first, then SX 1 or 2 overrides it. For any
                    ' other iDIR, WF keeps the previous wall's value.
                    Select Case WALLS(i).iDIR
                        Case 1 : WF = mProject.Scale
                        Case 2 : WF = BinaryResources.GetDouble(9)
                    End Select
                    Select Case SX
                        Case 1
                            Select Case WALLS(i).iDIR
                                Case 1 : WF = BinaryResources.GetDouble(95)
                                Case 2 : WF = BinaryResources.GetDouble(9)
                            End Select
                        Case 2
                            Select Case WALLS(i).iDIR
                                Case 1 : WF = BinaryResources.GetDouble(88)
                                Case 2 : WF = BinaryResources.GetDouble(9)
                            End Select
                    End Select
                    p1 = -1 : p2 = -1 'Initializes the NODE indexes in the Prescribed array for each loop
                    ' Each maximal run of active flags gives one record with 1-based first and
                    ' last positions. For example, flags F,T,T,F,T give runs 2 to 3 and 5 to 5.
                    For j = 0 To n
                        If (WALLS(i).IsActive(j) And p1 < 0) Then p1 = j
                        If p1 >= 0 Then
                            If WALLS(i).IsActive(j) = False Then p2 = j - 1
                            If WALLS(i).IsActive(j) And j = n Then p2 = n
                        End If
                        If (p1 < 0) = False And (p2 < 0) = False Then
                            TEMP = TEMP & Chr(9) & "{" & LSAP2NAME(WALLS(i).WallIndex) & vbTab & WALLS(i).ZPos & vbTab & WALLS(i).iDIR & vbTab & WALLS(i).VAL / WF & vbTab & antemp & vbTab & (p1 + 1) & vbTab & (p2 + 1) & "}" & vbLf
                            p1 = -1 : p2 = -1 'Reset the indexes
                        End If
                    Next
                End If
            Next
        Catch ex As Exception
        End Try

        ' The Catch above swallows errors, so any records built before an exception are still
        ' returned.
        PAR_ADD_PRESCRIBED = TEMP

    End Function

End Module
