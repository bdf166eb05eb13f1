''' <summary>
''' Produces text summaries of per-stage overrides of soil parameters, finds the override value of
''' one parameter for a soil at a given stage, converts override records to and from delimited text
''' and XML, and rescales their values between unit settings. Each SoilChange record holds a
''' parameter code VAR, a value VAL, an inclusive stage window nACT..nFIN, a target that is either a
''' soil index or a layer number, a TYPE and a wall code. The summary and lookup functions only see
''' a record at stages inside its window. Set_SoilChange_nFIN and Delete_Stage_ForSoilChange
''' maintain those windows as stages are set or removed. Remove_Redudant_SoilChanges drops earlier
''' duplicates from a list.
''' </summary>
Module SoilChangeFunctions


    ''' <summary>
    ''' Builds one summary string from every record in A that targets the soil SoilChange_Index, or
    ''' targets layer Si of the boring Ot, and is active at stage nACT. The entries are joined with
    ''' no separator between them. Each entry is a type prefix, the soil name, ":", an optional wall
    ''' label, then the parameter label, value and unit suffix.
    ''' </summary>
    Function RETURN_SoilChangeString(ByRef A As List(Of SoilChangeFunctions.SoilChange), ByRef SoilChange_Index As Integer, ByRef nACT As Integer, ByRef UnitSettings As Integer, ByRef SoilsFound As List(Of EarthPressure.SoilLayer2), ByRef Si As Integer, ByRef Ot As BoringHelpers.Boring, ByRef lg As ProjectInfoHelper.ProjectInfo2) As String

        ' An empty list returns Nothing, which is different from the "" returned on an exception.
        ' Later += treats Nothing as an empty string, so the first entry needs no special case.
        RETURN_SoilChangeString = Nothing

        If Not A.Count = 0 Then

            Dim STR As String
            ' Each unit suffix is a bare ":" unless UnitSettings is 2 or more. In that case the
            ' matching text from lg is appended after the colon.
            Dim ForceUnitStr As String = ":"
            Dim ForceUnitStr2 As String = ":"
            Dim MomentUnitStr As String = ":"
            Dim CkUnitStr As String = ":"
            Dim SuUNitsTR As String = ":"

            Try

                If UnitSettings >= 2 Then
                    SuUNitsTR = ":" & lg.Thickness
                    ForceUnitStr = ":" & lg.Coating
                    ForceUnitStr2 = ":" & lg.Grade
                    MomentUnitStr = ":" & lg.Grade & " " & lg.F_kPa_2
                    CkUnitStr = ":" & lg.Panel & lg.SUM_N_M_OVER_M_2
                End If

                For w = 0 To A.Count - 1

                    STR = ""

                    ' A record aimed at a soil must match SoilChange_Index exactly. A record aimed
                    ' at a layer must match Si and lie within the boring's layer count.
                    If Not A.Item(w).IsAppliedToLayer Then
                        If Not A.Item(w).Soil_Index = SoilChange_Index Then Continue For
                    Else
                        If Not (A.Item(w).nLayer = Si And A.Item(w).nLayer <= Ot.Nlayers()) Then Continue For
                        ' Writes the layer's soil type index into the record itself, because the
                        ' SoilsFound lookups below use Soil_Index. The change stays on the shared
                        ' object after this call returns.
                        A.Item(w).Soil_Index = Ot.Layers(Si).SoilTypeIndex
                    End If


                    ' The window is inclusive at both ends. For example, nACT=2 and nFIN=4 match
                    ' stages 2, 3 and 4 but not stage 5.
                    If A.Item(w).nACT <= nACT And A.Item(w).nFIN >= nACT Then

                        ' Codes 5 and 6 show their value only when the soil's SoilType is not 1.
                        ' Codes 8 to 12 show only when it is 1. Any code outside 0..13, or a
                        ' skipped case, leaves STR empty, so nothing is appended for that record.
                        Select Case A.Item(w).VAR
                            Case 0
                                STR = lg.SUM_Phi & ":" & A.Item(w).VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                            Case 1
                                STR = lg.SUM_Phi_Res & ":" & A.Item(w).VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                            Case 2
                                STR = lg.SUM_Ceff & ":" & A.Item(w).VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                            Case 3
                                STR = lg.SUM_Gamma & ":" & A.Item(w).VAL & SuUNitsTR & lg.SUM_OnlySoilIsConcernedAY
                            Case 4
                                STR = lg.SUM_GammaRatio & ":" & A.Item(w).VAL & lg.SUM_OnlyConsNonDr
                            Case 5
                                If SoilsFound(A.Item(w).Soil_Index).SoilType <> 1 Then
                                    STR = lg.SUM_Cu_Tan & ":" & A.Item(w).VAL & lg.SUM_OnlySoilIsConcernedAY  ''UND ONLY
                                End If
                            Case 6
                                If SoilsFound(A.Item(w).Soil_Index).SoilType <> 1 Then
                                    STR = lg.SUM_Cu_Special & ":" & A.Item(w).VAL & lg.SUM_OnlySoilIsConcernedAY  ''UND ONLY
                                Else
                                    ' For SoilType 1, code 6 gives a fixed label with no value or
                                    ' unit.
                                    STR = lg.SUM_Phi_Special
                                End If

                            Case 7
                                STR = lg.SUM_OCR & ":" & A.Item(w).VAL & lg.SUM_OnlySoilIsConcernedAY
                            Case 8
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_Su & ":" & A.Item(w).VAL & SuUNitsTR & lg.SUM_OnlySoilIsConcernedAY
                                End If
                            Case 9
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_Kx & ":" & A.Item(w).VAL & ForceUnitStr2 & lg.SUM_OnlySoilIsConcernedAY
                                End If
                            Case 10
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_Ky & ":" & A.Item(w).VAL & MomentUnitStr & lg.SUM_OnlySoilIsConcernedAY
                                End If
                            Case 11
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_UD
                                End If
                            Case 12
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_DR
                                End If
                            Case 13
                                STR = lg.SUM_Permeability & ":" & A.Item(w).VAL & CkUnitStr & lg.SUM_OnlySoilIsConcernedAY
                        End Select

                        ' STR > "" is true for any non-empty string. Codes 2 and above get the
                        ' wall label and a TYPE-specific prefix. Codes 0 and 1 get the SUM_S
                        ' prefix instead, with no wall label in this overload.
                        If A.Item(w).VAR >= 2 And STR > "" Then

                            If STR <> "" Then
                                ' The wall label goes in front of the parameter text before the
                                ' TYPE prefix is added. The final order is therefore prefix, soil
                                ' name, ":", wall label, parameter text.
                                If A.Item(w).AppliedWall <> 0 Then
                                    Select Case A.Item(w).AppliedWall
                                        Case 1
                                            STR = lg.SUMDIAGLOG & STR
                                        Case 2
                                            STR = lg.SUMDIAWALLLOG & STR
                                    End Select
                                End If
                            End If


                            ' TYPE -1, 0 and 1 choose the prefix. Any other TYPE leaves the entry
                            ' without a prefix or soil name.
                            Select Case A.Item(w).TYPE
                                Case -1
                                    STR = lg.SUM_Layer_then & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR
                                Case 0
                                    STR = lg.SUM_Soil & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR
                                Case 1
                                    STR = lg.SUM_Sequential & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR
                                Case Else
                            End Select

                        Else
                            If STR <> "" Then
                                STR = lg.SUM_S & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR

                            End If
                        End If
                        RETURN_SoilChangeString += STR
                    End If

                Next w
            Catch ex As Exception
                ' An exception, such as a Soil_Index outside SoilsFound or a layer index outside
                ' the boring, discards every entry built so far.
                RETURN_SoilChangeString = ""
            End Try
        End If

    End Function

    ''' <summary>
    ''' Same summary as the boring overload, except that layers come from the surface line list Ot.
    ''' The layer's Index becomes the soil index, and the wall label is appended at the end of the
    ''' entry for every parameter code.
    ''' </summary>
    Function RETURN_SoilChangeString(ByRef A As List(Of SoilChangeFunctions.SoilChange), ByRef SoilChange_Index As Integer, ByRef nACT As Integer, ByRef UnitSettings As Integer, ByRef SoilsFound As List(Of EarthPressure.SoilLayer2), ByRef Si As Integer, ByRef Ot As List(Of SurfaceLineModule.SurfaceLine), ByRef lg As ProjectInfoHelper.ProjectInfo2) As String

        If A.Count = 0 Then

            RETURN_SoilChangeString = Nothing

        Else

            Dim STR As String
            Dim ForceUnitStr As String = ":"
            Dim ForceUnitStr2 As String = ":"
            Dim MomentUnitstr As String = ":"
            Dim CkUnitstr As String = ":"
            Dim SuUNitsTR As String = ":"

            Try

                If UnitSettings >= 2 Then
                    SuUNitsTR = ":" & lg.Thickness
                    ForceUnitStr = ":" & lg.Coating
                    ForceUnitStr2 = ":" & lg.Grade
                    MomentUnitstr = ":" & lg.Grade & " " & lg.F_kPa_2
                    CkUnitstr = ":" & lg.Panel & lg.SUM_N_M_OVER_M_2
                End If

                For w = 0 To A.Count - 1

                    STR = ""

                    If Not A.Item(w).IsAppliedToLayer Then
                        If Not A.Item(w).Soil_Index = SoilChange_Index Then Continue For
                    Else
                        ' Layer numbers are checked against the surface line list as zero-based
                        ' indices, so nLayer may go up to Ot.Count - 1.
                        If Not (A.Item(w).nLayer = Si And A.Item(w).nLayer <= Ot.Count - 1) Then Continue For
                        ' Stores the surface line's Index in the shared record, so the SoilsFound
                        ' lookups below and later callers see it.
                        A.Item(w).Soil_Index = Ot(Si).Index
                    End If

                    If A.Item(w).nACT <= nACT And A.Item(w).nFIN >= nACT Then

                        Select Case A.Item(w).VAR
                            Case 0
                                STR = lg.SUM_Phi & ":" & A.Item(w).VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                            Case 1
                                STR = lg.SUM_Phi_Res & ":" & A.Item(w).VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                            Case 2
                                STR = lg.SUM_Ceff & ":" & A.Item(w).VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                            Case 3
                                STR = lg.SUM_Gamma & ":" & A.Item(w).VAL & SuUNitsTR & lg.SUM_OnlySoilIsConcernedAY
                            Case 4
                                STR = lg.SUM_GammaRatio & ":" & A.Item(w).VAL & lg.SUM_OnlyConsNonDr
                            Case 5
                                If SoilsFound(A.Item(w).Soil_Index).SoilType <> 1 Then
                                    STR = lg.SUM_Cu_Tan & ":" & A.Item(w).VAL & lg.SUM_OnlySoilIsConcernedAY  ''UND ONLY
                                End If
                            Case 6
                                If SoilsFound(A.Item(w).Soil_Index).SoilType <> 1 Then
                                    STR = lg.SUM_Cu_Special & ":" & A.Item(w).VAL & lg.SUM_OnlySoilIsConcernedAY  ''UND ONLY
                                Else
                                    STR = lg.SUM_Phi_Special
                                End If

                            Case 7
                                STR = lg.SUM_OCR & ":" & A.Item(w).VAL & lg.SUM_OnlySoilIsConcernedAY
                            Case 8
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_Su & ":" & A.Item(w).VAL & SuUNitsTR & lg.SUM_OnlySoilIsConcernedAY
                                End If
                            Case 9
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_Kx & ":" & A.Item(w).VAL & ForceUnitStr2 & lg.SUM_OnlySoilIsConcernedAY
                                End If
                            Case 10
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_Ky & ":" & A.Item(w).VAL & MomentUnitstr & lg.SUM_OnlySoilIsConcernedAY
                                End If
                            Case 11
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_UD
                                End If
                            Case 12
                                If SoilsFound(A.Item(w).Soil_Index).SoilType = 1 Then
                                    STR = lg.SUM_DR
                                End If
                            Case 13
                                STR = lg.SUM_Permeability & ":" & A.Item(w).VAL & CkUnitstr & lg.SUM_OnlySoilIsConcernedAY
                        End Select


                        ' Unlike the boring overload, no wall label is added here. It is appended
                        ' after the prefix further down, so codes 0 and 1 also receive it.
                        If A.Item(w).VAR >= 2 And STR > "" Then
                            Select Case A.Item(w).TYPE
                                Case -1
                                    STR = lg.SUM_Layer_then & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR
                                Case 0
                                    STR = lg.SUM_Soil & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR
                                Case 1
                                    STR = lg.SUM_Sequential & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR
                                Case Else
                            End Select

                        Else
                            If STR <> "" Then
                                STR = lg.SUM_S & SoilsFound(A.Item(w).Soil_Index).Name & ":" & STR

                            End If

                        End If

                        ' The wall label is a suffix here. The result is prefix, soil name, ":",
                        ' parameter text, wall label.
                        If STR <> "" Then
                            If A.Item(w).AppliedWall <> 0 Then
                                Select Case A.Item(w).AppliedWall
                                    Case 1
                                        STR = STR & lg.SUMDIAGLOG
                                    Case 2
                                        STR = STR & lg.SUMDIAWALLLOG
                                End Select
                            End If
                        End If

                        ' Entries are concatenated without a separator. The first & on a Nothing
                        ' result yields just STR.
                        RETURN_SoilChangeString = RETURN_SoilChangeString & STR
                    End If

                Next w

            Catch ex As Exception
                RETURN_SoilChangeString = ""
            End Try
        End If

    End Function


    ''' <summary>
    ''' Formats one record whose soil matches SoilChange_Index and whose window covers nACT. It has
    ''' no layer targeting and no soil name in the prefix. The unit strings start from lg texts
    ''' rather than a bare ":", and the wall labels use SUMAPPEXIST and SUMAPPDIA.
    ''' </summary>
    Function RETURN_SoilChangeString(ByRef A As SoilChangeFunctions.SoilChange, ByRef SoilChange_Index As Integer, ByRef nACT As Integer, ByRef UnitSettings As Integer, ByRef SoilsFound As List(Of EarthPressure.SoilLayer2), ByRef lg As ProjectInfoHelper.ProjectInfo2) As String

        Dim str As String
        Dim ForceUnitStr As String = lg.SUM_Phi_Phi_Ce
        Dim ForceUnitStr2 As String = lg.SUM_OnlyCo
        Dim MomentUnitstr As String = lg.SUM_NonDr_Cu
        Dim CkUnitStr As String = lg.SUM__Sa_Kx
        Dim SuUNitsTR As String = lg.SUM__Sa_Ky

        Try

            ' With UnitSettings of 2 or more, codes 3 and 8 use the Thickness-based suffix and
            ' code 13 the Panel-based one. This matches the list overloads even though the
            ' variable names here are swapped.
            If UnitSettings >= 2 Then
                CkUnitStr = ":" & lg.Thickness
                ForceUnitStr = ":" & lg.Coating
                ForceUnitStr2 = ":" & lg.Grade
                MomentUnitstr = ":" & lg.Grade & " " & lg.F_kPa_2
                SuUNitsTR = ":" & lg.Panel & lg.SUM_N_M_OVER_M_2
            End If

            str = ""
            If A.Soil_Index = SoilChange_Index Then
                If A.nACT <= nACT And A.nFIN >= nACT Then

                    Select Case A.VAR

                        Case 0
                            str = lg.SUM_Phi & ":" & A.VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                        Case 1
                            str = lg.SUM_Phi_Res & ":" & A.VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                        Case 2
                            str = lg.SUM_Ceff & ":" & A.VAL & ForceUnitStr & lg.SUM_OnlySoilIsConcernedAY
                        Case 3
                            str = lg.SUM_Gamma & ":" & A.VAL & CkUnitStr & lg.SUM_OnlySoilIsConcernedAY
                        Case 4
                            str = lg.SUM_GammaRatio & ":" & A.VAL & lg.SUM_OnlyConsNonDr
                        Case 5
                            If SoilsFound(A.Soil_Index).SoilType <> 1 Then
                                str = lg.SUM_Cu_Tan & ":" & A.VAL & lg.SUM_OnlySoilIsConcernedAY  ''UND ONLY
                            Else
                                ' Unlike the list overloads, code 5 on a SoilType 1 soil yields a
                                ' fixed text instead of nothing.
                                str = TextDecoder.Decode("", 60486)
                            End If
                        Case 6
                            If SoilsFound(A.Soil_Index).SoilType <> 1 Then
                                str = lg.SUM_Cu_Special & ":" & A.VAL & lg.SUM_OnlySoilIsConcernedAY  ''UND ONLY
                            Else
                                str = lg.SUM_Phi_Special
                            End If

                        Case 7
                            str = lg.SUM_OCR & ":" & A.VAL & lg.SUM_OnlySoilIsConcernedAY
                        Case 8
                            If SoilsFound(A.Soil_Index).SoilType = 1 Then
                                str = lg.SUM_Su & ":" & A.VAL & CkUnitStr & lg.SUM_OnlySoilIsConcernedAY
                            End If
                        Case 9
                            If SoilsFound(A.Soil_Index).SoilType = 1 Then
                                str = lg.SUM_Kx & ":" & A.VAL & ForceUnitStr2 & lg.SUM_OnlySoilIsConcernedAY
                            End If
                        Case 10
                            If SoilsFound(A.Soil_Index).SoilType = 1 Then
                                str = lg.SUM_Ky & ":" & A.VAL & MomentUnitstr & lg.SUM_OnlySoilIsConcernedAY
                            End If
                        Case 11
                            If SoilsFound(A.Soil_Index).SoilType = 1 Then
                                str = lg.SUM_UD
                            End If
                        Case 12
                            If SoilsFound(A.Soil_Index).SoilType = 1 Then
                                str = lg.SUM_DR
                            End If
                        Case 13
                            str = lg.SUM_Permeability & ":" & A.VAL & SuUNitsTR & lg.SUM_OnlySoilIsConcernedAY
                    End Select


                    ' Codes 2 and above get a TYPE prefix. Codes 0 and 1 get SUM_S. An empty str
                    ' is left empty, so no prefix appears alone.
                    If A.VAR >= 2 And str > "" Then
                        Select Case A.TYPE
                            Case -1
                                str = lg.SUM_Layer_then & str
                            Case 0
                                str = lg.SUM_Soil & str
                            Case 1
                                str = lg.SUM_Sequential & str
                            Case Else
                        End Select

                    Else
                        If str <> "" Then
                            str = lg.SUM_S & str
                        End If
                    End If

                    If str <> "" Then
                        If A.AppliedWall <> 0 Then
                            Select Case A.AppliedWall
                                Case 1
                                    str = str & lg.SUMAPPEXIST
                                Case 2
                                    str = str & lg.SUMAPPDIA
                            End Select
                        End If
                    End If
                End If
            End If
            ' str starts as "", so a record that does not match returns "" rather than Nothing.
            RETURN_SoilChangeString += str
        Catch ex As Exception
            ' Any exception, for example a Soil_Index outside SoilsFound, yields "".
            RETURN_SoilChangeString = ""
        End Try
    End Function


    ''' <summary>
    ''' Finds the first record in list order for the soil that is active at stage nACT and has code
    ''' 4. Its value is copied into VAL through ByRef and the function returns True. When there is
    ''' no match, VAL is left unchanged and the result is False.
    ''' </summary>
    Function RETURN_SOilChangeFriction(ByRef A As List(Of SoilChangeFunctions.SoilChange), ByRef SoilChange_Index As Integer, ByRef nACT As Integer, ByRef VAL As Double, ByRef StageType As Integer) As Boolean

        RETURN_SOilChangeFriction = False

        ' A.Count is converted to Boolean, so any non-zero count enters the search.
        If A.Count Then

            Try
                For w = 0 To A.Count - 1
                    If A.Item(w).Soil_Index = SoilChange_Index Then
                        If A.Item(w).nACT <= nACT And A.Item(w).nFIN >= nACT Then
                            If A.Item(w).VAR = 4 Then
                                ' A record with TYPE 0 matches every StageType. Other TYPE values
                                ' must equal StageType exactly.
                                If StageType = A.Item(w).TYPE Or A.Item(w).TYPE = 0 Then
                                    VAL = A.Item(w).VAL
                                    Return True
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

    End Function

    ''' <summary>
    ''' Same search as RETURN_SOilChangeFriction, but over an array and for code 3. A Nothing array
    ''' returns False without touching VAL.
    ''' </summary>
    Function RETURN_SOilChangeCeff(ByRef A() As SoilChangeFunctions.SoilChange, ByRef SoilChange_Index As Integer, ByRef nACT As Integer, ByRef VAL As Double, ByRef StageType As Integer) As Boolean

        RETURN_SOilChangeCeff = False

        If A IsNot Nothing Then

            Try
                ' GetUpperBound(0) is Count - 1, so the loop covers every element of the
                ' one-dimensional array.
                For w = 0 To A.GetUpperBound(0)
                    If A(w).Soil_Index = SoilChange_Index Then
                        If A(w).nACT <= nACT And A(w).nFIN >= nACT Then

                            If A(w).VAR = 3 Then
                                If StageType = A(w).TYPE Or A(w).TYPE = 0 Then
                                    VAL = A(w).VAL
                                    Return True
                                End If
                            End If

                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

    End Function


    ''' <summary>
    ''' Same first-match search over an array for code 8. The matching value is written into VAL and
    ''' the result is True. Otherwise it returns False.
    ''' </summary>
    Function RETURN_SOilChangeSu(ByRef A() As SoilChangeFunctions.SoilChange, ByRef SoilChange_Index As Integer, ByRef nACT As Integer, ByRef VAL As Double, ByRef StageType As Integer) As Boolean

        RETURN_SOilChangeSu = False

        If A IsNot Nothing Then

            Try
                For w = 0 To A.GetUpperBound(0)
                    If A(w).Soil_Index = SoilChange_Index Then
                        If A(w).nACT <= nACT And A(w).nFIN >= nACT Then

                            If A(w).VAR = 8 Then

                                If StageType = A(w).TYPE Or A(w).TYPE = 0 Then
                                    VAL = A(w).VAL
                                    Return True
                                End If

                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

    End Function


    ''' <summary>
    ''' Searches for code 11 or code 12, and whichever matching record comes first decides the
    ''' outcome. Code 11 sets VAL to False and code 12 sets it to True. The record's own VAL field
    ''' is not used.
    ''' </summary>
    Function RETURN_SOilChangeUND(ByRef A() As SoilChangeFunctions.SoilChange, ByRef SoilChange_Index As Integer, ByRef nACT As Integer, ByRef VAL As Boolean, ByRef StageType As Integer) As Boolean

        RETURN_SOilChangeUND = False

        If A IsNot Nothing Then

            Try
                For w = 0 To A.GetUpperBound(0)
                    If A(w).Soil_Index = SoilChange_Index Then
                        If A(w).nACT <= nACT And A(w).nFIN >= nACT Then
                            If A(w).VAR = 11 Then

                                ' TYPE 0 applies to every stage type here too.
                                If StageType = A(w).TYPE Or A(w).TYPE = 0 Then
                                    VAL = False
                                    Return True
                                End If

                            ElseIf A(w).VAR = 12 Then
                                If StageType = A(w).TYPE Or A(w).TYPE = 0 Then
                                    VAL = True
                                    Return True
                                End If
                            End If
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try
        End If

    End Function


    ''' <summary>
    ''' Joins the record's fields with separator c and ends the VAR field with ":". Versions above
    ''' 495 insert IsAppliedToLayer and nLayer before VAR, and versions from 496 add AppliedWall
    ''' followed by ":". For example, c=";" at version 500 gives "1;3;0;25;2;False;1;0:0:" for nACT
    ''' 1, nFIN 3, TYPE 0, VAL 25, soil 2, soil-targeted, layer 1, VAR 0 and no wall.
    ''' </summary>
    Function SoilChange_ToString(ByRef A As SoilChange, ByVal c As String, ByRef Scversion As Double) As String

        If Scversion <= 495 Then
            ' The function result starts as Nothing, and & treats that as an empty string.
            SoilChange_ToString = SoilChange_ToString & A.nACT & c & A.nFIN & c & A.TYPE & c & A.VAL & c & A.Soil_Index & c & A.VAR & ":"
        Else
            SoilChange_ToString = SoilChange_ToString & A.nACT & c &
                               A.nFIN & c &
                               A.TYPE & c &
                               A.VAL & c &
                               A.Soil_Index & c &
                               A.IsAppliedToLayer & c &
                               A.nLayer & c &
                               A.VAR & ":"
        End If


        If Scversion >= 496 Then
            SoilChange_ToString += CStr(A.AppliedWall) & ":"
        End If

    End Function

    ''' <summary>
    ''' Reads one record from STR starting at Index and leaves Index after the fields it consumed,
    ''' so a caller can read several records from one string in sequence. The field order is nACT,
    ''' nFIN, TYPE, VAL and Soil_Index, then optionally IsAppliedToLayer and nLayer, then VAR and
    ''' AppliedWall. A missing delimiter makes IndexOf return -1 and Substring throw. Non-numeric
    ''' text makes CInt or CDbl throw. Neither is caught here.
    ''' </summary>
    Sub String_ToSoilChange(ByRef A As SoilChange, ByRef STR As String, ByRef Index As Integer, ByRef [delimiter] As String, ByRef Scversion As Double)

        Dim endpos As Integer
        Dim substring As String

        endpos = STR.IndexOf([delimiter], Index)
        substring = STR.Substring(Index, endpos - Index)
        A.nACT = CInt(substring)
        ' Moves past the field and its one-character delimiter. This assumes the delimiter is one
        ' character long.
        Index = Index + substring.Length + 1

        endpos = STR.IndexOf([delimiter], Index)
        substring = STR.Substring(Index, endpos - Index)
        A.nFIN = CInt(substring)
        Index = Index + substring.Length + 1

        endpos = STR.IndexOf([delimiter], Index)
        substring = STR.Substring(Index, endpos - Index)
        A.TYPE = CInt(substring)
        Index = Index + substring.Length + 1

        endpos = STR.IndexOf([delimiter], Index)
        substring = STR.Substring(Index, endpos - Index)
        A.VAL = CDbl(substring)
        Index = Index + substring.Length + 1

        endpos = STR.IndexOf([delimiter], Index)
        substring = STR.Substring(Index, endpos - Index)
        A.Soil_Index = CInt(substring)
        Index = Index + substring.Length + 1

        ' The layer fields are read only for versions 497 and above.
        If Scversion >= 497 Then

            endpos = STR.IndexOf([delimiter], Index)
            substring = STR.Substring(Index, endpos - Index)
            A.IsAppliedToLayer = CBool(substring)
            Index = Index + substring.Length + 1
            endpos = STR.IndexOf([delimiter], Index)
            substring = STR.Substring(Index, endpos - Index)
            A.nLayer = CInt(substring)
            Index = Index + substring.Length + 1
        Else
            ' Older data has no layer fields, so the record targets a soil, with nLayer set to 1.
            A.IsAppliedToLayer = False
            A.nLayer = 1
        End If

        ' VAR ends at ":" rather than at the delimiter.
        endpos = STR.IndexOf(":", Index)
        substring = STR.Substring(Index, endpos - Index)
        A.VAR = CInt(substring)
        ' Adds 2, which skips the ":" and one more character after it.
        Index = Index + substring.Length + 2

        If Scversion >= 496 Then
            endpos = STR.IndexOf(":", Index)
            substring = STR.Substring(Index, endpos - Index)
            A.AppliedWall = CInt(substring)
            Index = Index + substring.Length + 2
        Else
            ' A wall code of 0 means no wall label appears in the summaries.
            A.AppliedWall = 0
        End If

    End Sub


    ''' <summary>
    ''' Multiplies VAL by a conversion factor chosen by the parameter code. Codes 0 to 2 use
    ''' Gravity, codes 3, 8 and 9 use SectionModulus, code 10 uses SectionModulus divided by L, and
    ''' code 13 uses L. Codes 4 to 7, 11 and 12 are unitless and keep their value.
    ''' </summary>
    Sub ModifyUnits_SoilChange(ByRef SC As SoilChange, ByVal UnitsVarious As UnitConversions.UnitConversion, ByVal [_necto] As Boolean)
        Dim Dvio As Double
        Select Case SC.VAR
            Case 0
                Dvio = UnitsVarious.Gravity
            Case 1
                Dvio = UnitsVarious.Gravity
            Case 2
                Dvio = UnitsVarious.Gravity
            Case 3
                Dvio = UnitsVarious.SectionModulus
            Case 4
                Dvio = 1.0
            Case 5
                Dvio = 1.0
            Case 6
                Dvio = 1.0
            Case 7
                Dvio = 1.0
            Case 8
                Dvio = UnitsVarious.SectionModulus
            Case 9
                Dvio = UnitsVarious.SectionModulus
            Case 10
                Dvio = UnitsVarious.SectionModulus / UnitsVarious.L
            Case 11
                Dvio = 1.0
            Case 12
                Dvio = 1.0
            Case 13
                Dvio = UnitsVarious.L
        End Select


        SC.VAL *= Dvio
        ' Optional rounding to 6 decimals removes floating noise. For example, 0.1 * 3 =
        ' 0.30000000000000004 becomes 0.3.
        If [_necto] Then SC.VAL = Math.Round(SC.VAL, 6)
    End Sub

    ''' <summary>
    ''' One override of a soil parameter over a range of stages, aimed at a soil index or at a
    ''' layer. It is a reference type, so the list functions and the layer branches of the summaries
    ''' change the caller's objects in place.
    ''' </summary>
    Class SoilChange

        ''' <summary>
        ''' TYPE 0 matches any stage type in the lookups. The values -1, 0 and 1 choose the summary
        ''' prefix.
        ''' </summary>
        Public TYPE As Integer  ''Tage_Type
        Public Soil_Index As Integer
        ''' <summary>
        ''' Parameter code in 0..13. It picks the label, the unit factor and which lookup finds the
        ''' record.
        ''' </summary>
        Public VAR As Integer
        Public VAL As Double
        ''' <summary>
        ''' The first and last stages of the inclusive window. nFIN is set by Set_SoilChange_nFIN.
        ''' </summary>
        Public nACT As Integer
        Public nFIN As Integer
        ''' <summary>
        ''' When True, nLayer chooses the target layer and the summaries overwrite Soil_Index from
        ''' that layer.
        ''' </summary>
        Public IsAppliedToLayer As Boolean
        Public nLayer As Integer
        ''' <summary>
        ''' 0 means no wall label. 1 and 2 choose one of two wall labels in the summaries.
        ''' </summary>
        Public AppliedWall As Integer

        ''' <summary>
        ''' An out-of-range k is swallowed, and the list is left as it was.
        ''' </summary>
        Shared Sub Delete_SoilChange(ByRef A As List(Of SoilChangeFunctions.SoilChange), ByVal k As Integer)

            Try
                A.RemoveAt(k)
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' For each pair w &lt; q, the earlier record w is removed when it shares start stage,
        ''' parameter code, wall code and target (the same soil index, or the same layer number for
        ''' layer records). TYPE is ignored for codes 0 to 2 and must match for the others. For
        ''' example, phi 30 and phi 32 both at stage 2 on soil 1 leave only phi 32.
        ''' </summary>
        Shared Sub Remove_Redudant_SoilChanges(ByRef A As List(Of SoilChangeFunctions.SoilChange))

START:
            Dim wmax As Integer = A.Count - 1

            ' A single record has nothing to compare. For an empty list wmax is -1, so neither
            ' loop runs.
            If wmax = 0 Then Exit Sub

            For w = 0 To wmax - 1
                For q = w + 1 To wmax
                    If A(w).nACT = A(q).nACT Then
                        If A(w).VAR = A(q).VAR Then
                            If A(w).AppliedWall = A(q).AppliedWall Then
                                If A(w).IsAppliedToLayer = A(q).IsAppliedToLayer Then
                                    If Not A(w).IsAppliedToLayer Then
                                        If A(w).Soil_Index = A(q).Soil_Index Then

                                            If A(w).VAR <= 2 Then
                                                Delete_SoilChange(A, w)
                                                ' The scan restarts after each removal, because the
                                                ' indices and wmax no longer match the shortened
                                                ' list.
                                                GoTo START
                                            Else
                                                If A(w).TYPE = A(q).TYPE Then
                                                    Delete_SoilChange(A, w)
                                                    GoTo START
                                                End If
                                            End If
                                        End If
                                    Else
                                        If A(w).nLayer = A(q).nLayer Then
                                            If A(w).VAR <= 2 Then
                                                Delete_SoilChange(A, w)
                                                GoTo START
                                            Else
                                                If A(w).TYPE = A(q).TYPE Then
                                                    Delete_SoilChange(A, w)
                                                    GoTo START
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Removes records that start after the last stage nStages. It then opens every window to
        ''' nStages + 1 and cuts each one to end the stage before the next record with the same
        ''' soil, code and TYPE starts. Layer and wall fields are not compared. For example, with
        ''' nStages=5 and starts at 1 and 3, the windows become 1..2 and 3..6.
        ''' </summary>
        Shared Sub Set_SoilChange_nFIN(ByRef A As List(Of SoilChangeFunctions.SoilChange), ByVal nStages As Integer)

            If A.Count = 0 Then Exit Sub
START:
            Try

                Dim Smax As Integer = A.Count - 1

                If Smax < 0 Then Exit Sub

                For w = 0 To Smax
                    If A(w).nACT > nStages Then
                        Delete_SoilChange(A, w)
                        ' Restarts after a deletion so that Smax and the indices match the
                        ' shortened list.
                        GoTo START
                    End If
                    ' nStages + 1 leaves the window open past the last stage until a later record
                    ' closes it.
                    A(w).nFIN = nStages + 1
                Next


                If Smax <= 0 Then Exit Sub

                For w = 0 To Smax - 1
                    For q = w + 1 To Smax
                        If A(w).Soil_Index = A(q).Soil_Index Then
                            If A(w).VAR = A(q).VAR Then
                                If A(w).TYPE = A(q).TYPE Then
                                    If A(w).nACT <> A(q).nACT Then
                                        If A(w).nACT < A(q).nACT Then
                                            ' Math.Min keeps the nearest later start when several
                                            ' follow. Starts at 1, 3 and 4 give the first record
                                            ' min(6, 2) = 2 and then min(2, 3) = 2.
                                            A(w).nFIN = Math.Min(A(w).nFIN, A(q).nACT - 1)
                                        Else
                                            A(q).nFIN = Math.Min(A(q).nFIN, A(w).nACT - 1)
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

        End Sub

        ''' <summary>
        ''' Shifts stage numbers after stage nStage has been removed. Starts after nStage move down
        ''' by one, and any window end at or beyond it moves down too. A record starting exactly at
        ''' nStage keeps its start. A window 4..6 becomes 3..5, while 3..3 becomes 3..2, which no
        ''' stage falls inside.
        ''' </summary>
        Shared Sub Delete_Stage_ForSoilChange(ByRef A As List(Of SoilChangeFunctions.SoilChange), ByVal nStage As Integer)

            Try
                For w As Integer = 0 To A.Count - 1
                    If A(w).nACT > nStage Then
                        A(w).nACT -= 1
                    End If
                    If A(w).nFIN >= nStage Then A(w).nFIN -= 1
                Next
            Catch ex As Exception
            End Try

        End Sub


        ''' <summary>
        ''' Copies all nine fields into S2 and creates S2 if it is Nothing. ByRef lets the caller
        ''' receive the new instance.
        ''' </summary>
        Sub Copy(ByRef S2 As SoilChangeFunctions.SoilChange)
            If S2 Is Nothing Then S2 = New SoilChange
            S2.TYPE = TYPE
            S2.Soil_Index = Soil_Index
            S2.VAR = VAR
            S2.VAL = VAL
            S2.nACT = nACT
            S2.nFIN = nFIN
            S2.IsAppliedToLayer = IsAppliedToLayer
            S2.nLayer = nLayer
            S2.AppliedWall = AppliedWall
        End Sub

        ''' <summary>
        ''' Writes one element carrying an ID attribute, with one child element per field. Each
        ''' value is converted to text implicitly and is read back by ReadXML.
        ''' </summary>
        Sub WriteToXML(ByRef w As Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement(TextDecoder.Decode("", 61496))
            w.WriteAttributeString(TextDecoder.Decode("", 59323), ID)

            w.WriteElementString(TextDecoder.Decode("", 62474), TYPE)
            w.WriteElementString(TextDecoder.Decode("", 57652), Soil_Index)
            w.WriteElementString(TextDecoder.Decode("", 60672), VAR)
            w.WriteElementString(TextDecoder.Decode("", 59547), VAL)
            w.WriteElementString(TextDecoder.Decode("", 61903), nACT)
            w.WriteElementString(TextDecoder.Decode("", 60556), nFIN)
            w.WriteElementString(TextDecoder.Decode("", 61057), IsAppliedToLayer)
            w.WriteElementString(TextDecoder.Decode("", 58882), nLayer)
            w.WriteElementString(TextDecoder.Decode("", 58852), AppliedWall)

            w.WriteEndElement()
        End Sub


        ''' <summary>
        ''' Wraps the records in an element named xx that carries one fixed attribute. The records
        ''' are numbered from 0 in list order.
        ''' </summary>
        Shared Sub WriteToXMLlist(ByRef A As Xml.XmlWriter, ByRef B As List(Of SoilChangeFunctions.SoilChange), ByRef xx As String)


            A.WriteStartElement(xx)
            A.WriteAttributeString(TextDecoder.Decode("", 61255), TextDecoder.Decode("", 59863))
            Dim ID As Integer = -1

            For Each bg In B
                ID += 1
                ' The integer ID is converted to text for the ByRef String parameter of
                ' WriteToXML.
                bg.WriteToXML(A, ID)
            Next


            A.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Replaces the contents of B. Each node with the record element name becomes a new
        ''' SoilChange, and other nodes are ignored.
        ''' </summary>
        Shared Sub ReadXMLlist(ByRef Xmlnodelist As Xml.XmlNodeList, ByRef B As List(Of SoilChangeFunctions.SoilChange))

            B.Clear()
            For Each xmlitem As Xml.XmlNode In Xmlnodelist

                Select Case xmlitem.LocalName
                    Case TextDecoder.Decode("", 60294)

                        Dim A As New SoilChange
                        A.ReadXML(xmlitem.ChildNodes)
                        B.Add(A)

                End Select
            Next
        End Sub


        ''' <summary>
        ''' Sets each field whose child element is present and ignores unknown names. A missing
        ''' element leaves the field unchanged, which is 0 or False on a new instance. Bad text
        ''' makes CInt, CDbl or CBool throw, and that is not caught here.
        ''' </summary>
        Sub ReadXML(ByRef Xmlnodelist As Xml.XmlNodeList)

            For Each xmlitem As Xml.XmlNode In Xmlnodelist

                Select Case xmlitem.LocalName
                    Case TextDecoder.Decode("", 61580)
                        TYPE = CInt(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 60364)
                        Soil_Index = CInt(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 62441)
                        VAR = CInt(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 60199)
                        VAL = CDbl(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 59260)
                        nACT = CInt(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 58741)
                        nFIN = CInt(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 59167)
                        IsAppliedToLayer = CBool(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 59956)
                        nLayer = CInt(xmlitem.InnerText)
                    Case TextDecoder.Decode("", 58109)
                        AppliedWall = CInt(xmlitem.InnerText)
                End Select
            Next

        End Sub

    End Class

End Module
