' Stores and manages per-stage overrides of soil properties, each held as a SOIL_CHANGE record. A
' record names a soil index or a boring layer, a property code VAR and a value VAL, and applies
' over the inclusive stage range nACT to nFIN, on a side given by TYPE and optionally to one wall.
' The report functions turn the records active at a stage into labelled text lines with unit
' suffixes, and the lookup functions return the first matching friction, cohesion, Su or drainage
' setting. Records are saved and loaded either as delimited text whose layout depends on the file
' version number or as XML. The shared routines on the class drop duplicates, clamp stage ranges
' so that same-key records do not overlap, and shift ranges when a stage is removed.
Imports HelixPile.MODprojectInfo
Imports HelixPile.MODsoils
Imports HelixPile.ModMain

Module MOD_SoilChanges

    ''' <summary>
    ''' Builds the report text for soil nSoil, or for boring layer iLayer, at stage MyN by joining
    ''' one line for each matching record in list order. Soil-bound records match on Soil_Index, and
    ''' layer-bound records match on nLayer. Layer-bound records have their Soil_Index overwritten
    ''' here, so the later MySoils lookups and any later reader of the list see the layer's soil
    ''' type index.
    ''' </summary>
    Public Function RETURN_SoilChangeString(ByRef SL As List(Of SOIL_CHANGE), ByRef nSoil As Integer, ByRef MyN As Integer, ByRef MyU As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef iLayer As Integer, ByRef MyB As BoringHelpers.Boring, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String

        ' vbNullString is Nothing, so an empty list returns Nothing, while a list with no matching
        ' records returns "".
        If SL.Count = 0 Then Return vbNullString

        Dim S As String = ""
        Dim i As Integer

        ' Defaults are US customary labels; they are replaced from the project info only when MyU
        ' is 2 or more.
        Dim UcID As String = " pcf"
        Dim US As String = " ksf"
        Dim Ukw As String = " kcf"
        Dim UC As String = " psf"
        Dim UK As String = " ft/sec"
        Try
            If MyU >= 2 Then
                UC = " " & MyI.UnitC
                UcID = " " & MyI.UnitDS
                US = " " & MyI.UnitS
                ' The subgrade modulus label is the stress unit followed by a fixed "/m", whatever
                ' the length unit is.
                Ukw = " " & MyI.UnitS & "/m"
                ' In this overload the permeability label is per second; the other two overloads
                ' use per day.
                UK = " " & MyI.UnitL & "/sec"
            End If

            For i = 0 To SL.Count - 1

                Dim MM As String = ""

                If Not SL.Item(i).IsAppliedToLayer Then
                    If SL.Item(i).Soil_Index <> nSoil Then Continue For
                Else
                    ' Layer-bound records are skipped unless they target the requested layer, and
                    ' also when nLayer is greater than the boring's Nlayers.
                    If SL.Item(i).nLayer <> iLayer Or SL.Item(i).nLayer > MyB.Nlayers Then Continue For
                    ' SOIL_CHANGE is a class, so this assignment changes the record stored in the
                    ' caller's list, not a copy.
                    SL.Item(i).Soil_Index = MyB.Layers(iLayer).SoilTypeIndex
                End If


                ' The stage range is inclusive at both ends; for example, nACT 2 with nFIN 5
                ' appears at stages 2, 3, 4 and 5.
                If SL.Item(i).nACT <= MyN And SL.Item(i).nFIN >= MyN Then

                    ' Going by the existing clay comments, SoilType 1 is clay. Codes 8 to 12 give
                    ' text only for clay. Code 5 gives text only for non-clay, and code 6 gives a
                    ' notice for clay. A code that yields no text leaves MM empty, and the record
                    ' then adds nothing.
                    Select Case SL.Item(i).VAR
                        Case 0
                            MM = "gd= " & SL.Item(i).VAL & UcID & vbCrLf
                        Case 1
                            MM = "g'= " & SL.Item(i).VAL & UcID & vbCrLf
                        Case 2
                            MM = "gw= " & SL.Item(i).VAL & UcID & vbCrLf
                        Case 3
                            MM = "c'= " & SL.Item(i).VAL & UC & vbCrLf
                        Case 4
                            MM = "fr= " & SL.Item(i).VAL & " deg" & vbCrLf
                        Case 5
                            If MySoils(SL.Item(i).Soil_Index).SoilType <> 1 Then
                                MM = "Non clay Spring KaP= " & SL.Item(i).VAL & vbCrLf
                            Else
                            End If
                        Case 6
                            If MySoils(SL.Item(i).Soil_Index).SoilType <> 1 Then
                                MM = "Non clay Spring KpP= " & SL.Item(i).VAL & vbCrLf
                            Else
                                MM = "Kp Change not applicable for clay type soil. " & vbCrLf
                            End If
                        Case 7
                            MM = "Emult= " & SL.Item(i).VAL & vbCrLf
                        Case 8
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then 'clay
                                MM = "Su= " & SL.Item(i).VAL & UC & vbCrLf
                            Else
                            End If
                        Case 9
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then 'clay
                                MM = "Eu= " & SL.Item(i).VAL & US & vbCrLf
                            Else
                            End If
                        Case 10
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then 'clay
                                MM = "Kwu= " & SL.Item(i).VAL & Ukw & vbCrLf
                            Else
                            End If
                        Case 11
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then
                                MM = "Drained" & vbCrLf
                            Else
                            End If
                        Case 12
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then
                                MM = "Undrained" & vbCrLf
                            Else
                            End If
                        Case 13
                            MM = "Perm kZ= " & SL.Item(i).VAL & UK & vbCrLf
                    End Select

                    ' Codes 0 and 1 take the plain "Set:" prefix with no side and no wall tag.
                    ' Codes 2 and above take a wall tag and then a side prefix. For example, VAR
                    ' 3, VAL 200, TYPE 0 and AppliedWall 1 in default units give "Both sides, Set:
                    ' <name> LW: c'= 200 psf".
                    If SL.Item(i).VAR >= 2 And MM <> "" Then

                        If MM <> "" Then
                            If SL.Item(i).AppliedWall <> 0 Then
                                Select Case SL.Item(i).AppliedWall
                                    Case 1 : MM = "LW: " & MM
                                    Case 2 : MM = "RW: " & MM
                                End Select
                            End If
                        End If

                        ' A TYPE outside -1 to 1 matches no case, so the line keeps any wall tag
                        ' but gets no side text and no soil name.
                        Select Case SL.Item(i).TYPE
                            Case -1
                                MM = "Upper sides, Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                            Case 0
                                MM = "Both sides, Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                            Case 1
                                MM = "Lower sides, Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                        End Select
                    Else
                        If MM <> "" Then MM = "Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                    End If
                    S = S & MM
                End If

            Next

        Catch ex As Exception
            ' Any exception, such as an index outside MySoils or the boring layers, throws away
            ' all the text gathered so far and returns "".
            S = ""
        End Try
        Return S
    End Function

    ''' <summary>
    ''' Same report as the boring overload, but layers come from a list of surface lines. In this
    ''' overload the wall tag is added as a suffix after the side prefix, and it applies to every
    ''' property code, including 0 and 1.
    ''' </summary>
    Public Function RETURN_SoilChangeString(ByRef SL As List(Of SOIL_CHANGE), ByRef nSoil As Integer, ByRef MyN As Integer, ByRef MyU As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef iLayer As Integer, ByRef MyB As List(Of SurfaceLine), ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String

        If SL.Count = 0 Then Return vbNullString

        Dim S As String = ""
        Dim i As Integer

        Dim UcID As String = " pcf"
        Dim US As String = " ksf"
        Dim Ukw As String = " kcf"
        Dim UC As String = " psf"
        Dim UK As String = " ft/day"
        Try
            If MyU >= 2 Then
                UC = " " & MyI.UnitC
                UcID = " " & MyI.UnitDS
                US = " " & MyI.UnitS
                Ukw = " " & MyI.UnitS & "/m"
                UK = " " & MyI.UnitL & "/day"
            End If

            For i = 0 To SL.Count - 1

                Dim MM As String = ""

                If Not SL.Item(i).IsAppliedToLayer Then
                    If SL.Item(i).Soil_Index <> nSoil Then Continue For
                Else
                    ' Valid layer indexes here run from 0 to MyB.Count - 1.
                    If SL.Item(i).nLayer <> iLayer Or SL.Item(i).nLayer > MyB.Count - 1 Then Continue For
                    ' The layer's soil is taken from the surface line's Index, and, as in the
                    ' other overload, it is stored back into the shared record.
                    SL.Item(i).Soil_Index = MyB(iLayer).Index
                End If


                If SL.Item(i).nACT <= MyN And SL.Item(i).nFIN >= MyN Then

                    Select Case SL.Item(i).VAR
                        Case 0
                            MM = "gd= " & SL.Item(i).VAL & UcID & vbCrLf
                        Case 1
                            MM = "g'= " & SL.Item(i).VAL & UcID & vbCrLf
                        Case 2
                            MM = "gw= " & SL.Item(i).VAL & UcID & vbCrLf
                        Case 3
                            MM = "c'= " & SL.Item(i).VAL & UC & vbCrLf
                        Case 4
                            MM = "fr= " & SL.Item(i).VAL & " deg" & vbCrLf
                        Case 5
                            If MySoils(SL.Item(i).Soil_Index).SoilType <> 1 Then
                                MM = "Non clay Spring KaP= " & SL.Item(i).VAL & vbCrLf
                            Else
                            End If
                        Case 6
                            If MySoils(SL.Item(i).Soil_Index).SoilType <> 1 Then
                                MM = "Non clay Spring KpP= " & SL.Item(i).VAL & vbCrLf
                            Else
                                MM = "Kp Change not applicable for clay type soil. " & vbCrLf
                            End If
                        Case 7
                            MM = "Emult= " & SL.Item(i).VAL & vbCrLf
                        Case 8
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then 'clay
                                MM = "Su= " & SL.Item(i).VAL & UC & vbCrLf
                            Else
                            End If
                        Case 9
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then 'clay
                                MM = "Eu= " & SL.Item(i).VAL & US & vbCrLf
                            Else
                            End If
                        Case 10
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then 'clay
                                MM = "Kwu= " & SL.Item(i).VAL & Ukw & vbCrLf
                            Else
                            End If

                        Case 11
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then
                                MM = "Drained" & vbCrLf
                            Else
                            End If
                        Case 12
                            If MySoils(SL.Item(i).Soil_Index).SoilType = 1 Then
                                MM = "Undrained" & vbCrLf
                            Else
                            End If
                        Case 13
                            MM = "Perm kZ= " & SL.Item(i).VAL & UK & vbCrLf
                    End Select

                    ' The side prefix is applied first; the wall tag below is then appended to the
                    ' end of the finished line.
                    If SL.Item(i).VAR >= 2 And MM <> "" Then
                        Select Case SL.Item(i).TYPE
                            Case -1
                                MM = "Upper sides, Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                            Case 0
                                MM = "Both sides, Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                            Case 1
                                MM = "Lower sides, Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                        End Select
                    Else
                        If MM <> "" Then MM = "Set: " & MySoils(SL.Item(i).Soil_Index).Name & " " & MM
                    End If

                    If MM <> "" Then
                        If SL.Item(i).AppliedWall <> 0 Then
                            Select Case SL.Item(i).AppliedWall
                                Case 1 : MM = MM & " LW"
                                Case 2 : MM = MM & " RW"
                            End Select
                        End If
                    End If

                    S = S & MM
                End If

            Next

        Catch ex As Exception
            S = ""
        End Try
        Return S
    End Function

    ''' <summary>
    ''' Reports a single record rather than a list. It matches only on Soil_Index, so layer binding
    ''' is ignored, and it leaves out the soil name. It returns "" when the soil or the stage does
    ''' not match.
    ''' </summary>
    Public Function RETURN_SoilChangeString(ByRef SL As SOIL_CHANGE, ByRef nSoil As Integer, ByRef MyN As Integer, ByRef MyU As Integer, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyI As ProjectInfoHelper.ProjectInfo2) As String

        Dim S As String = ""

        Dim UcID As String = " pcf"
        Dim US As String = " ksf"
        Dim Ukw As String = " kcf"
        Dim UC As String = " psf"
        Dim UK As String = " ft/day"
        Try
            If MyU >= 2 Then
                UC = " " & MyI.UnitC
                UcID = " " & MyI.UnitDS
                US = " " & MyI.UnitS
                Ukw = " " & MyI.UnitS & "/m"
                UK = " " & MyI.UnitL & "/day"
            End If

            Dim MM As String = ""

            If SL.Soil_Index = nSoil Then
                If SL.nACT <= MyN And SL.nFIN >= MyN Then

                    Select Case SL.VAR
                        Case 0
                            MM = "gd= " & SL.VAL & UcID & vbCrLf
                        Case 1
                            MM = "g'= " & SL.VAL & UcID & vbCrLf
                        Case 2
                            MM = "gw= " & SL.VAL & UcID & vbCrLf
                        Case 3
                            MM = "c'= " & SL.VAL & UC & vbCrLf
                        Case 4
                            MM = "fr= " & SL.VAL & " deg" & vbCrLf
                        ' Unlike the list overloads, this one also shows a notice when code 5 is
                        ' applied to clay.
                        Case 5
                            If MySoils(SL.Soil_Index).SoilType <> 1 Then
                                MM = "Non clay Spring KaP= " & SL.VAL & vbCrLf
                            Else
                                MM = "Ka Change not applicable for clay type soil. " & vbCrLf
                            End If
                        Case 6
                            If MySoils(SL.Soil_Index).SoilType <> 1 Then
                                MM = "Non clay Spring KpP= " & SL.VAL & vbCrLf
                            Else
                                MM = "Kp Change not applicable for clay type soil. " & vbCrLf
                            End If
                        Case 7
                            MM = "Emult= " & SL.VAL & vbCrLf
                        Case 8
                            If MySoils(SL.Soil_Index).SoilType = 1 Then 'clay
                                MM = "Su= " & SL.VAL & UC & vbCrLf
                            Else
                            End If
                        Case 9
                            If MySoils(SL.Soil_Index).SoilType = 1 Then 'clay
                                MM = "Eu= " & SL.VAL & US & vbCrLf
                            Else
                            End If
                        Case 10
                            If MySoils(SL.Soil_Index).SoilType = 1 Then 'clay
                                MM = "Kwu= " & SL.VAL & Ukw & vbCrLf
                            Else
                            End If
                        Case 11
                            If MySoils(SL.Soil_Index).SoilType = 1 Then
                                MM = "Drained" & vbCrLf
                            Else
                            End If
                        Case 12
                            If MySoils(SL.Soil_Index).SoilType = 1 Then
                                MM = "Undrained" & vbCrLf
                            Else
                            End If
                        Case 13
                            MM = "Perm kZ= " & SL.VAL & UK & vbCrLf
                    End Select

                    ' Codes 0 and 1 get "Set:" alone; for higher codes, TYPE -1, 0 and 1 select
                    ' the upper, both or lower side prefix.
                    If SL.VAR >= 2 And MM <> "" Then
                        Select Case SL.TYPE
                            Case -1
                                MM = "Upper sides, Set: " & MM
                            Case 0
                                MM = "Both sides, Set: " & MM
                            Case 1
                                MM = "Lower sides, Set: " & MM
                        End Select
                    Else
                        If MM <> "" Then MM = "Set: " & MM
                    End If

                    If MM <> "" Then
                        If SL.AppliedWall <> 0 Then
                            Select Case SL.AppliedWall
                                Case 1 : MM = MM & " LW"
                                Case 2 : MM = MM & " RW"
                            End Select
                        End If
                    End If

                    S = S & MM
                End If
            End If
        Catch ex As Exception
            S = ""
        End Try
        Return S
    End Function

    ''' <summary>
    ''' Scans the list in order and stops at the first record with soil nSL, active at stage MyN,
    ''' with code 4 (friction) and a TYPE equal to DR_SIDE or 0. It writes that VAL into MyVAL and
    ''' returns True. Otherwise it returns False and leaves MyVAL unchanged. Matching uses
    ''' Soil_Index alone; IsAppliedToLayer is not consulted.
    ''' </summary>
    Public Function RETURN_SOilChangeFriction(ByRef SL As List(Of SOIL_CHANGE), ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Double, ByRef DR_SIDE As Integer) As Boolean
        Dim i As Integer
        RETURN_SOilChangeFriction = False
        If SL.Count = 0 Then Exit Function
        Try
            For i = 0 To SL.Count - 1
                If SL.Item(i).Soil_Index = nSL Then
                    If SL.Item(i).nACT <= MyN And SL.Item(i).nFIN >= MyN Then
                        If SL.Item(i).VAR = 4 Then
                            ' TYPE 0 covers both sides. With DR_SIDE -1, records with TYPE -1 or 0
                            ' match, and records with TYPE 1 do not.
                            If DR_SIDE = SL.Item(i).TYPE Or SL.Item(i).TYPE = 0 Then
                                MyVAL = SL.Item(i).VAL
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Same first-match lookup over an array, for code 3 (cohesion). A Nothing array returns False,
    ''' and any exception is swallowed, so the function returns False.
    ''' </summary>
    Public Function RETURN_SOilChangeCeff(ByRef SL() As SOIL_CHANGE, ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Double, ByRef DR_SIDE As Integer) As Boolean
        Dim i As Integer
        RETURN_SOilChangeCeff = False
        If SL Is Nothing Then Exit Function
        Try
            For i = 0 To SL.GetUpperBound(0)
                If SL(i).Soil_Index = nSL Then
                    If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then
                        If SL(i).VAR = 3 Then
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then
                                MyVAL = SL(i).VAL
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same first-match lookup for code 8 (undrained shear strength).
    ''' </summary>
    Public Function RETURN_SOilChangeSu(ByRef SL() As SOIL_CHANGE, ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Double, ByRef DR_SIDE As Integer) As Boolean
        Dim i As Integer
        RETURN_SOilChangeSu = False
        If SL Is Nothing Then Exit Function
        Try
            For i = 0 To SL.GetUpperBound(0)
                If SL(i).Soil_Index = nSL Then
                    If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then
                        If SL(i).VAR = 8 Then
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then
                                MyVAL = SL(i).VAL
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' First-match lookup for the drainage flag. Code 11 sets MyVAL to False and code 12 sets it to
    ''' True, so whichever matching record comes first in the array decides the result.
    ''' </summary>
    Public Function RETURN_SOilChangeUND(ByRef SL() As SOIL_CHANGE, ByRef nSL As Integer, ByRef MyN As Integer, ByRef MyVAL As Boolean, ByRef DR_SIDE As Integer) As Boolean
        Dim i As Integer
        RETURN_SOilChangeUND = False
        If SL Is Nothing Then Exit Function
        Try
            For i = 0 To SL.GetUpperBound(0)
                If SL(i).Soil_Index = nSL Then
                    If SL(i).nACT <= MyN And SL(i).nFIN >= MyN Then
                        If SL(i).VAR = 11 Then
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then
                                MyVAL = False
                                Return True
                            End If
                        ElseIf SL(i).VAR = 12 Then
                            If DR_SIDE = SL(i).TYPE Or SL(i).TYPE = 0 Then
                                MyVAL = True
                                Return True
                            End If
                        End If
                    End If
                End If
            Next
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Writes one record as text, with fields separated by DIVS. Up to version 8.153 the order is
    ''' nACT, nFIN, TYPE, VAL, Soil_Index, VAR. Later versions insert IsAppliedToLayer and nLayer
    ''' before VAR. From version 11.01, AppliedWall follows on its own line. For example, version 12
    ''' with DIVS "," gives "1,3,0,25,2,False,1,4", a line break, then "0".
    ''' </summary>
    Public Function SoilChange_ToString(ByRef SL As SOIL_CHANGE, ByVal DIVS As String, ByRef MyVER As Double) As String
        Dim S As String = ""
        If MyVER <= 8.153 Then
            S = S & CStr(SL.nACT) & DIVS & CStr(SL.nFIN) & DIVS & CStr(SL.TYPE) & DIVS & CStr(SL.VAL) & DIVS & CStr(SL.Soil_Index) & DIVS & CStr(SL.VAR) & vbCrLf
        Else
            S = S & CStr(SL.nACT) & DIVS & CStr(SL.nFIN) & DIVS & CStr(SL.TYPE) & DIVS & CStr(SL.VAL) & DIVS & CStr(SL.Soil_Index) & DIVS & CStr(SL.IsAppliedToLayer) & DIVS & CStr(SL.nLayer) & DIVS & CStr(SL.VAR) & vbCrLf
        End If
        If MyVER >= 11.01 Then S = S & CStr(SL.AppliedWall) & vbCrLf
        Return S
    End Function

    ''' <summary>
    ''' Reads back one record written by SoilChange_ToString, starting at position n of e. It
    ''' advances n past every field it consumes, so the caller can read the next record from the
    ''' same string. DIVS and MyVER must match the values used for writing. If a separator or line
    ''' break is missing, IndexOf returns -1 and Substring throws; the exception reaches the caller.
    ''' </summary>
    Public Sub String_ToSoilChange(ByRef SL As SOIL_CHANGE, ByRef e As String, ByRef n As Integer, ByRef DIVS As String, ByRef MyVER As Double)
        Dim j As Integer
        Dim Temp_X As String
        j = e.IndexOf(DIVS, n)
        Temp_X = e.Substring(n, j - n)
        SL.nACT = CInt(Temp_X)
        ' The cursor moves past the field and one separator character, so DIVS is expected to be
        ' one character long.
        n = n + Temp_X.Length + 1
        j = e.IndexOf(DIVS, n)
        Temp_X = e.Substring(n, j - n)
        SL.nFIN = CInt(Temp_X)
        n = n + Temp_X.Length + 1
        j = e.IndexOf(DIVS, n)
        Temp_X = e.Substring(n, j - n)
        SL.TYPE = CInt(Temp_X)
        n = n + Temp_X.Length + 1
        j = e.IndexOf(DIVS, n)
        Temp_X = e.Substring(n, j - n)
        ' CStr on write and CDbl here both use the current culture, so the decimal separator must
        ' be the same when reading as when writing.
        SL.VAL = CDbl(Temp_X)
        n = n + Temp_X.Length + 1
        j = e.IndexOf(DIVS, n)
        Temp_X = e.Substring(n, j - n)
        SL.Soil_Index = CInt(Temp_X)
        n = n + Temp_X.Length + 1
        If MyVER >= 8.154 Then
            j = e.IndexOf(DIVS, n)
            Temp_X = e.Substring(n, j - n)
            SL.IsAppliedToLayer = CBool(Temp_X)
            n = n + Temp_X.Length + 1
            j = e.IndexOf(DIVS, n)
            Temp_X = e.Substring(n, j - n)
            SL.nLayer = CInt(Temp_X)
            n = n + Temp_X.Length + 1
        Else
            ' Older files carry no layer fields, so the record is soil-bound, with nLayer set to
            ' 1.
            SL.IsAppliedToLayer = False
            SL.nLayer = 1
        End If
        ' VAR is the last field on its line and ends at vbCrLf, so the cursor moves past two
        ' characters.
        j = e.IndexOf(vbCrLf, n)
        Temp_X = e.Substring(n, j - n)
        SL.VAR = CInt(Temp_X)
        n = n + Temp_X.Length + 2
        If MyVER >= 11.01 Then
            j = e.IndexOf(vbCrLf, n)
            Temp_X = e.Substring(n, j - n)
            SL.AppliedWall = CInt(Temp_X)
            n = n + Temp_X.Length + 2
        Else
            ' Files before 11.01 have no wall field; 0 means the report strings add no LW or RW
            ' tag.
            SL.AppliedWall = 0
        End If

    End Sub

    ''' <summary>
    ''' Converts VAL to other units by multiplying it by a factor chosen from VAR. Unit weights use
    ''' Gravity, and cohesion, Su and modulus use SectionModulus. Kwu uses SectionModulus divided by
    ''' L, permeability uses L, and dimensionless codes use 1. A VAR outside 0 to 13 leaves AA at
    ''' its default of 0, which sets VAL to zero.
    ''' </summary>
    Public Sub ModifyUnits_SoilChange(ByRef S As SOIL_CHANGE, ByVal Utemp As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
        Dim AA As Double

        Select Case S.VAR
            Case Is = 0 'gamma d
                AA = Utemp.Gravity
            Case Is = 1 'gamma his
                AA = Utemp.Gravity
            Case Is = 2 'gamma w 
                AA = Utemp.Gravity
            Case Is = 3 'effective cohesion"
                AA = Utemp.SectionModulus
            Case Is = 4 'effective friction angle"
                AA = 1
            Case Is = 5 'Cuulon Ka
                AA = 1
            Case Is = 6 'Coulomb Kp
                AA = 1
            Case Is = 7 'Stifness Multiplier
                AA = 1
            Case Is = 8 'undrained shear
                AA = Utemp.SectionModulus
            Case Is = 9 'Es/Eu
                AA = Utemp.SectionModulus
            Case Is = 10 'Kwu"
                AA = Utemp.SectionModulus / Utemp.L
            Case Is = 11 'Drained
                AA = 1
            Case Is = 12 'Undrained
                AA = 1
            Case Is = 13 'perm kf
                AA = Utemp.L
        End Select

        ' Example: VAR 10 with SectionModulus 2 and L 4 gives AA 0.5, so VAL 100 becomes 50.
        S.VAL = S.VAL * AA
        ' Rounding to 6 decimals removes floating-point residue left by the multiplication.
        If DoRound Then S.VAL = Math.Round(S.VAL, 6)

    End Sub

    ''' <summary>
    ''' One staged override of a soil property. It is a reference type, so list items are changed in
    ''' place by the report functions and by the shared routines below.
    ''' </summary>
    Public Class SOIL_CHANGE

        Public TYPE As Integer  '-1 up, 0 both, 1 down
        Public Soil_Index As Integer
        ''' <summary>
        ''' Property code from 0 to 13, as labelled in the report text: unit weights (0, 1, 2),
        ''' cohesion, friction, Ka, Kp, stiffness multiplier, Su, Eu, Kwu, drained, undrained and
        ''' permeability (13).
        ''' </summary>
        Public VAR As Integer
        Public VAL As Double
        ''' <summary>
        ''' nACT and nFIN bound the inclusive range of stages in which the override is active.
        ''' </summary>
        Public nACT As Integer
        Public nFIN As Integer
        Public IsAppliedToLayer As Boolean 'true when is applied to boring layer
        Public nLayer As Integer 'layer index for the above condition
        ''' <summary>
        ''' 0 means no wall, 1 is tagged LW and 2 is tagged RW in the report text.
        ''' </summary>
        Public AppliedWall As Integer

        ''' <summary>
        ''' An index outside the list is silently ignored, because the exception is caught.
        ''' </summary>
        Public Shared Sub Delete_SoilChange(ByRef SL As List(Of SOIL_CHANGE), ByVal n As Integer)
            Try
                SL.RemoveAt(n)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Deletes the earlier record of any pair that has the same start stage, code, wall and
        ''' layer binding and the same target (Soil_Index, or nLayer when layer-bound). For codes 0
        ''' to 2 the side is ignored; for other codes TYPE must also match. After each deletion the
        ''' scan restarts from the top, so the later-added record of each duplicate pair is the one
        ''' kept.
        ''' </summary>
        Public Shared Sub Remove_Redudant_SoilChanges(ByRef SL As List(Of SOIL_CHANGE))

LOOP1:          'loop if any are deleted

            Dim f, i, j As Integer

            f = SL.Count - 1

            ' A single record has no pairs to compare. An empty list gives f = -1, and the loops
            ' below do not run.
            If f = 0 Then Exit Sub

            For i = 0 To f - 1
                For j = i + 1 To f
                    If SL.Item(i).nACT = SL.Item(j).nACT Then
                        If SL.Item(i).VAR = SL.Item(j).VAR Then
                            If SL.Item(i).AppliedWall = SL.Item(j).AppliedWall Then
                                If SL.Item(i).IsAppliedToLayer = SL.Item(j).IsAppliedToLayer Then
                                    If Not SL.Item(i).IsAppliedToLayer Then
                                        If SL.Item(i).Soil_Index = SL.Item(j).Soil_Index Then
                                            If SL.Item(i).VAR <= 2 Then
                                                'gammad gammaH gammaw are always applied to all sides (new)
                                                Delete_SoilChange(SL, i)
                                                GoTo LOOP1
                                            ElseIf SL.Item(i).TYPE = SL.Item(j).TYPE Then
                                                Delete_SoilChange(SL, i)
                                                GoTo LOOP1
                                            End If
                                        Else
                                            'different soil index
                                        End If
                                    Else
                                        If SL.Item(i).nLayer = SL.Item(j).nLayer Then
                                            If SL.Item(i).VAR <= 2 Then
                                                'gammad gammaH gammaw are always applied to all sides (new)
                                                Delete_SoilChange(SL, i)
                                                GoTo LOOP1
                                            ElseIf SL.Item(i).TYPE = SL.Item(j).TYPE Then
                                                Delete_SoilChange(SL, i)
                                                GoTo LOOP1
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
        ''' Fits the stage ranges to a run whose last stage is nST. It first deletes records that
        ''' start after nST and sets every remaining nFIN to nST + 1. Then, for each pair with the
        ''' same Soil_Index, VAR and TYPE but different starts, it ends the earlier record just
        ''' before the later one begins. The key ignores IsAppliedToLayer, nLayer and AppliedWall.
        ''' </summary>
        Public Shared Sub Set_SoilChange_nFIN(ByRef SL As List(Of SOIL_CHANGE), ByVal nST As Integer)
            If SL.Count = 0 Then Exit Sub
            Try
' The label is inside the Try, so each deletion restarts the pass over the shortened list.
LOOP1:
                Dim i, j, f As Integer
                f = SL.Count - 1
                ' Deletions can empty the list, which gives f = -1.
                If f < 0 Then Exit Sub
                For i = 0 To f
                    If SL.Item(i).nACT > nST Then
                        Delete_SoilChange(SL, i)
                        GoTo LOOP1
                    Else
                        SL.Item(i).nFIN = nST + 1
                    End If
                Next
                If f = 0 Then Exit Sub
                For i = 0 To f - 1
                    For j = i + 1 To f
                        If SL.Item(i).Soil_Index = SL.Item(j).Soil_Index Then
                            If SL.Item(i).VAR = SL.Item(j).VAR Then
                                If SL.Item(i).TYPE = SL.Item(j).TYPE Then
                                    ' Example with nST 5: A starts at 1 and B starts at 3 with the
                                    ' same key. Both first get nFIN 6, then A's nFIN becomes
                                    ' Min(6, 2) = 2, so A covers stages 1 to 2 and B covers 3 to
                                    ' 6.
                                    If SL.Item(i).nACT <> SL.Item(j).nACT Then
                                        If SL.Item(i).nACT < SL.Item(j).nACT Then
                                            SL.Item(i).nFIN = Math.Min(SL.Item(i).nFIN, SL.Item(j).nACT - 1)
                                        Else
                                            SL.Item(j).nFIN = Math.Min(SL.Item(j).nFIN, SL.Item(i).nACT - 1)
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
        ''' Call this after stage n is removed. Changes starting after n move down one stage, and
        ''' every nFIN at or after n moves down one. Example: n = 3, nACT 5 and nFIN 8 become 4 and 7. A change
        ''' with nACT = n keeps its start.
        ''' </summary>
        Public Shared Sub Delete_Stage_ForSoilChange(ByRef SL As List(Of SOIL_CHANGE), ByVal n As Integer)
            Try
                Dim i As Integer
                For i = 0 To SL.Count - 1
                    If SL.Item(i).nACT > n Then SL.Item(i).nACT -= 1
                    ' A record with both nACT and nFIN equal to n ends up with nFIN n - 1, which
                    ' is before its start, so no stage matches it afterwards.
                    If SL.Item(i).nFIN >= n Then SL.Item(i).nFIN -= 1
                Next
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Copies all nine fields into S2. If S2 is Nothing, a new instance is created, and because
        ''' S2 is passed ByRef the caller receives it.
        ''' </summary>
        Public Sub Copy(ByRef S2 As SOIL_CHANGE)
            If S2 Is Nothing Then S2 = New SOIL_CHANGE
            S2.TYPE = Me.TYPE
            S2.Soil_Index = Me.Soil_Index
            S2.VAR = Me.VAR
            S2.VAL = Me.VAL
            S2.nACT = Me.nACT
            S2.nFIN = Me.nFIN
            S2.IsAppliedToLayer = Me.IsAppliedToLayer
            S2.nLayer = Me.nLayer
            S2.AppliedWall = Me.AppliedWall
        End Sub

        ''' <summary>
        ''' Writes a Soil_Change element with an ID attribute and one child element per field. The
        ''' numbers and the Boolean are turned into strings by implicit conversion, which follows
        ''' the current culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As System.Xml.XmlWriter, ByRef ID As String)

            w.WriteStartElement("Soil_Change")
            w.WriteAttributeString("ID", ID)

            w.WriteElementString("TYPE", TYPE)
            w.WriteElementString("Soil_Index", Soil_Index)
            w.WriteElementString("VAR", VAR)
            w.WriteElementString("VAL", VAL)
            w.WriteElementString("nACT", nACT)
            w.WriteElementString("nFIN", nFIN)
            w.WriteElementString("IsAppliedToLayer", IsAppliedToLayer)
            w.WriteElementString("nLayer", nLayer)
            w.WriteElementString("AppliedWall", AppliedWall)

            w.WriteEndElement()


        End Sub

        ''' <summary>
        ''' Wraps the records in an element named GENNAME with ID "LIST". Each child gets a
        ''' sequential ID starting at "0", in list order.
        ''' </summary>
        Public Shared Sub WriteToXMLlist(ByRef w As System.Xml.XmlWriter, ByRef L As List(Of SOIL_CHANGE), ByRef GENNAME As String)

            w.WriteStartElement(GENNAME)
            w.WriteAttributeString("ID", "LIST")

            Dim i As Integer = -1
            For Each k As SOIL_CHANGE In L
                i = i + 1
                Dim ID As String = i
                k.WriteToXML(w, ID)
                ' ID is passed ByRef to WriteToXML, so the counter is read back from it after each
                ' call.
                i = CInt(ID)
            Next

            w.WriteEndElement()

        End Sub

        ''' <summary>
        ''' Clears L and then adds one record for each Soil_Change node, in document order. Other
        ''' node names are skipped, and the ID attribute is not read.
        ''' </summary>
        Public Shared Sub ReadXMLlist(ByRef wn As System.Xml.XmlNodeList, ByRef L As List(Of SOIL_CHANGE))
            L.Clear()
            For Each wn0 As System.Xml.XmlNode In wn
                Dim LocalNa As String = wn0.LocalName
                Select Case LocalNa
                    Case Is = "Soil_Change"
                        Dim k As New SOIL_CHANGE
                        k.ReadXML(wn0.ChildNodes)
                        L.Add(k)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Sets each field whose child element is present. Missing children leave the defaults of a
        ''' new instance (0 or False), and unknown names are ignored. A value that cannot be
        ''' converted throws to the caller.
        ''' </summary>
        Public Sub ReadXML(ByRef wn As System.Xml.XmlNodeList)
            For Each wn0 As System.Xml.XmlNode In wn
                Dim LocalNa As String = wn0.LocalName
                Select Case LocalNa
                    Case Is = "TYPE" : Me.TYPE = CInt(wn0.InnerText)
                    Case Is = "Soil_Index" : Me.Soil_Index = CInt(wn0.InnerText)
                    Case Is = "VAR" : Me.VAR = CInt(wn0.InnerText)
                    Case Is = "VAL" : Me.VAL = CDbl(wn0.InnerText)
                    Case Is = "nACT" : Me.nACT = CInt(wn0.InnerText)
                    Case Is = "nFIN" : Me.nFIN = CInt(wn0.InnerText)
                    Case Is = "IsAppliedToLayer" : Me.IsAppliedToLayer = CBool(wn0.InnerText)
                    Case Is = "nLayer" : Me.nLayer = CInt(wn0.InnerText)
                    Case Is = "AppliedWall" : Me.AppliedWall = CInt(wn0.InnerText)
                End Select
            Next
        End Sub

    End Class


End Module
