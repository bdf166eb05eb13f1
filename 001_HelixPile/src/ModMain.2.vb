Partial Module ModMain

    ''' <summary>
    ''' Copies every per-stage value of each support from stage MyN1 into stage MyN2. The values of
    ''' stage MyN1 are not changed.
    ''' </summary>
    Public Sub CopyStage_Supports(ByRef SP() As Support, ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        ' Any failing assignment, such as a stage index outside a support's arrays, is skipped
        ' without notice and the copy carries on with the next line.
        On Error Resume Next
        Dim i, N, n1, n2 As Integer
        N = SP.GetUpperBound(0)
        n1 = MyN1
        n2 = MyN2
        For i = 0 To N
            SP(i).AutoLength(n2) = SP(i).AutoLength(n1)
            SP(i).Fx(n2) = SP(i).Fx(n1)
            SP(i).IsActive(n2) = SP(i).IsActive(n1)
            SP(i).IsFixedatEnd(n2) = SP(i).IsFixedatEnd(n1)
            SP(i).IsFixedatWall(n2) = SP(i).IsFixedatWall(n1)
            SP(i).IsPrestressed(n2) = SP(i).IsPrestressed(n1)
            SP(i).Pall(n2) = SP(i).Pall(n1)
            SP(i).PallGEO(n2) = SP(i).PallGEO(n1)
            SP(i).PallSTR(n2) = SP(i).PallSTR(n1)
            SP(i).Prestress(n2) = SP(i).Prestress(n1)
            SP(i).Pult(n2) = SP(i).Pult(n1)
            SP(i).PultGEO(n2) = SP(i).PultGEO(n1)
            SP(i).PultSTR(n2) = SP(i).PultSTR(n1)
            SP(i).ResultsExist(n2) = SP(i).ResultsExist(n1)
            SP(i).StressCheck(n2) = SP(i).StressCheck(n1)
            SP(i).wL(n2) = SP(i).wL(n1)
            SP(i).ThermalE(n2) = SP(i).ThermalE(n1)
            SP(i).TreatSlabAsPlug(n2) = SP(i).TreatSlabAsPlug(n1)
            SP(i).ML(n2) = SP(i).ML(n1)
            SP(i).MR(n2) = SP(i).MR(n1)
            SP(i).MCFactored(n2) = SP(i).MCFactored(n1)
            SP(i).MLfactored(n2) = SP(i).MLfactored(n1)
            SP(i).MRfactored(n2) = SP(i).MRfactored(n1)
            SP(i).MxULTtop(n2) = SP(i).MxULTtop(n1)
            SP(i).VL(n2) = SP(i).VL(n1)
            SP(i).VR(n2) = SP(i).VR(n1)
            SP(i).VLfactored(n2) = SP(i).VLfactored(n1)
            SP(i).VRfactored(n2) = SP(i).VRfactored(n1)
            SP(i).VultL(n2) = SP(i).VultL(n1)
            SP(i).VultR(n2) = SP(i).VultR(n1)
            SP(i).uBottom(n2) = SP(i).uBottom(n1)
        Next i
    End Sub
    Public Sub CopyStage_Surfaces(ByRef ST1 As MOD_StageClass.Stage, ByRef ST2 As MOD_StageClass.Stage, ByRef CopyMethodsB As Boolean)
        Dim i, N As Integer

        N = ST1.SurfaceL.GetUpperBound(0)

        ' Resizes the target to the source's length, so extra target points are dropped and
        ' missing ones are added.
        ReDim Preserve ST2.SurfaceL(0 To N)

        For i = 0 To N
            ST2.SurfaceL(i) = ST1.SurfaceL(i)
        Next i
        If CopyMethodsB Then
            CopyStage_Methods(ST1, ST2, False, True, False)
        End If


    End Sub


    Public Sub Copy_Surface(ByRef S1() As GraphDrawing2.DataPoint, ByRef S2() As GraphDrawing2.DataPoint)
        Dim i, N As Integer
        N = S1.GetUpperBound(0)
        ' An empty source returns early, so S2 keeps its old points instead of being emptied.
        If N < 0 Then
            Exit Sub
        End If
        ' S2 ends up with exactly as many points as S1.
        ReDim Preserve S2(0 To N)
        For i = 0 To N
            S2(i).X = S1(i).X
            S2(i).Y = S1(i).Y
        Next i
    End Sub
    ''' <summary>
    ''' Nstart is moved past the delimiter so that repeated calls walk through the fields. If there
    ''' is no match, IndexOf gives -1, Substring throws, "" is returned, and Nstart stays unchanged.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByRef MyChar As Char) As String
        Dim i As Integer
        Dim Q As String
        Try
            i = MyS.IndexOf(MyChar, Nstart)
            Q = MyS.Substring(Nstart, i - Nstart)
            ' A carriage return is taken as the start of CR LF, so two characters are skipped.
            If Asc(MyChar) = 13 Then
                Nstart = i + 2
            Else
                Nstart = i + 1
            End If

            Return Q
        Catch ex As Exception
            Return ""
        End Try

    End Function
    ''' <summary>
    ''' Text is returned only when the delimiter lies beyond Nstart. When the delimiter sits at
    ''' Nstart, the result is left unset (Nothing).
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByVal MyChar As String, ByVal ExcludeLastChar As Boolean, ByRef PassNnextToNstartB As Boolean) As String
        Dim i As Integer
        Try
            i = MyS.IndexOf(MyChar, Nstart)
            If i > Nstart Then
                If ExcludeLastChar Then
                    GetTextToCharNew = MyS.Substring(Nstart, i - Nstart)

                Else
                    GetTextToCharNew = MyS.Substring(Nstart, i + 1 - Nstart)
                End If
            End If

            ' Nstart moves only when the caller asks for it.
            If PassNnextToNstartB = True Then
                If MyChar = vbCrLf Then
                    Nstart = i + 2	'Remove the vbCr and vbLf
                Else
                    Nstart = i + 1
                End If

            End If


        Catch ex As Exception
            Return ""

        End Try

    End Function
    ''' <summary>
    ''' vbNewLine is CR LF, so Nstart lands at i + 2, at the start of the next line. If there is no
    ''' line end, "" is returned and Nstart stays unchanged.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer) As String

        Dim i As Integer
        Dim Q As String
        Try
            i = MyS.IndexOf(vbNewLine, Nstart)
            Q = MyS.Substring(Nstart, i - Nstart)
            Nstart = Nstart + Q.Length + 2	'Remove the vbCr and vbLf
            Return Q
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByRef MyChar As String, ByRef tempB As Boolean) As String

        Dim i As Integer
        Dim Q As String
        Try
            i = MyS.IndexOf(MyChar, Nstart)
            Q = MyS.Substring(Nstart, i - Nstart)
            ' This steps over one character only, so it suits single-character delimiters.
            Nstart = Nstart + Q.Length + 1
            Return Q
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer)
        ' LineInput strips the line end. CR LF is added back so that the GetTextToCharNew
        ' overloads that search for a line end can find the end of the last field. n is reset to
        ' parse this line from the start.
        e = LineInput(nFILE) & vbCrLf
        n = 0
    End Sub
    Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer, ByRef skipNlines As Integer)
        Dim i As Integer
        ' A skipNlines of zero or less skips nothing.
        For i = 0 To skipNlines - 1
            LineInput(nFILE)
        Next

        e = LineInput(nFILE) & vbCrLf
        n = 0
    End Sub


    ''' <summary>
    ''' This fills only U(0) and U(1), so the array must already have at least two elements. The
    ''' U(0) factors are the reciprocals of U(1): L is 1 / 0.3048 = 3.2808 and D is 1 / 2.54 =
    ''' 0.3937.
    ''' </summary>
    Public Sub SetUnitConversion(ByRef U() As UnitConversion)
        U(0).A = 0.15500031000062               'A=Area
        U(0).c = 20.876826722338205
        U(0).D = 0.39370078740157477            'D bearing
        U(0).Dx = 0.39370078740157477           'D bearing Xdir
        U(0).E = 0.14492753623188406            'E=Youngs Modulus
        U(0).F = 0.2247191011235955             'F=Load in kip
        U(0).fc = 0.145					        'Yield Stress
        U(0).g = 6.369426751592357				'unit weight
        U(0).I = 0.024025096100288298           'I=Moments of inertia 
        U(0).L = 3.280839895013123              'Length as feet
        U(0).M = 0.7374631268436578				'Moment as kip.ft
        U(0).S = 0.020876826722338204			'Stress
        U(0).Sx = 0.061023744094732275			'Section modulus Sx
        U(0).W = 68.54009595613434				'unit weight
        U(0).PR = 0.145							'Pore Pressure
        U(0).Fsub = 0.0729224348
        U(0).rA = 2
        U(0).rc = 3
        U(0).rD = 3
        U(0).rDx = 3
        U(0).rE = 1
        U(0).rF = 3
        U(0).rfc = 1
        U(0).rg = 3
        U(0).rI = 1
        U(0).rL = 3
        U(0).rM = 2
        U(0).rS = 4
        U(0).rSx = 1
        U(0).rW = 2


        U(1).A = 6.4516
        U(1).c = 0.0479
        U(1).D = 2.54		'in to cm 2.54 cm/in
        U(1).Dx = 2.54		'in to cm 2.54 cm/in
        U(1).E = 6.9		'6.9 MPa/kip/sq. in
        U(1).F = 4.45		'1 kip =4.45 kN
        U(1).fc = 6.8965517241379315				'Yield Stress
        U(1).g = 0.157
        U(1).I = 41.623142560000005
        U(1).L = 0.3048         'ft to m
        U(1).M = 1.356			'tonnef.m = 1.356 kip.ft
        U(1).S = 47.9
        U(1).Sx = 16.387064000000002
        U(1).W = 0.01459
        U(1).PR = 6.8965517241379315
        U(1).Fsub = 13.713200920164558
        U(1).rA = 2
        U(1).rc = 3
        U(1).rD = 3
        U(1).rDx = 3
        U(1).rE = 1
        U(1).rF = 3
        U(1).rfc = 1
        U(1).rg = 3
        U(1).rI = 1
        U(1).rL = 3
        U(1).rM = 2
        U(1).rS = 4
        U(1).rSx = 1
        U(1).rW = 2
    End Sub
    Public Sub SetNewUnitConversions(ByRef U() As UnitConversion)

        Dim N As Integer
        N = 0

        ' ReDim Preserve sizes the table to seven sets, 0 to 6. Any entries already present beyond
        ' index 6 are dropped.
        ReDim Preserve U(0 To 6)

        N = 0

        U(N).A = 6.4516
        U(N).c = 0.0479
        U(N).D = 2.54		'in to cm 2.54 cm/in
        U(N).Dx = 2.54		'in to cm 2.54 cm/in
        U(N).Dmm = 1 / 25.4
        U(N).E = 6.9		'6.9 MPa/kip/sq. in
        U(N).F = 4.45		'1 kip =4.45 kN
        U(N).fc = 6.8965517241379315				'Yield Stress
        U(N).g = 0.157
        U(N).I = 41.623142560000005
        U(N).L = 0.3048         'ft to m
        U(N).M = 1.356			'tonnef.m = 1.356 kip.ft
        U(N).S = 47.9
        U(N).Sx = 16.387064000000002
        U(N).W = 0.01459
        U(N).PR = 6.8965517241379315
        U(N).Fsub = 271.5556612215587
        U(N).rA = 3
        U(N).rc = 3
        U(N).rD = 3
        U(N).rDx = 3
        U(N).rE = 1
        U(N).rF = 3
        U(N).rfc = 1
        U(N).rg = 3
        U(N).rI = 1
        U(N).rL = 3
        U(N).rM = 2
        U(N).rS = 4
        U(N).rSx = 1
        U(N).rW = 2

        ' All factors in this set are 1, so it acts as the reference set that the other sets are
        ' measured against.
        N = 1
        U(N).A = 1
        U(N).c = 1
        U(N).D = 1
        U(N).Dx = 1
        U(N).Dmm = 1
        U(N).E = 1
        U(N).F = 1
        U(N).fc = 1
        U(N).g = 1
        U(N).I = 1
        U(N).L = 1
        U(N).M = 1
        U(N).S = 1
        U(N).Sx = 1
        U(N).W = 1
        U(N).PR = 1
        U(N).Fsub = 1
        U(N).rA = 2
        U(N).rc = 3
        U(N).rD = 3
        U(N).rDx = 3
        U(N).rE = 1
        U(N).rF = 3
        U(N).rfc = 1
        U(N).rg = 3
        U(N).rI = 1
        U(N).rL = 3
        U(N).rM = 2
        U(N).rS = 4
        U(N).rSx = 1
        U(N).rW = 2

        N = 2
        U(N).A = 0.01
        U(N).c = 0.001
        U(N).D = 0.1
        U(N).Dx = 0.1
        U(N).E = 1
        U(N).F = 0.001
        U(N).fc = 1
        U(N).g = 0.001
        U(N).I = 0.00010000000000000002
        U(N).L = 1
        U(N).M = 0.001
        U(N).S = 0.001
        U(N).Sx = 0.0010000000000000002
        U(N).W = 0.001
        U(N).PR = 1000
        ' Fsub copies F, so this line must stay after F is set.
        U(N).Fsub = U(N).F
        U(N).rA = 2
        U(N).rc = 3
        U(N).rD = 3
        U(N).rDx = 3
        U(N).rE = 1
        U(N).rF = 3
        U(N).rfc = 1
        U(N).rg = 3
        U(N).rI = 1
        U(N).rL = 3
        U(N).rM = 2
        U(N).rS = 4
        U(N).rSx = 1
        U(N).rW = 2


        N = 3
        U(N).A = 1
        U(N).c = 9.80665
        U(N).D = 1
        U(N).Dx = 1
        U(N).E = 0.00980665
        U(N).F = 9.80665
        U(N).fc = 0.0098065
        U(N).g = 9.80665
        U(N).I = 1
        U(N).L = 1
        U(N).M = 9.80665
        U(N).S = 9.80665
        U(N).Sx = 1
        U(N).W = 9.80665
        U(N).PR = 9.80665
        U(N).Fsub = U(N).F
        U(N).rA = 2
        U(N).rc = 3
        U(N).rD = 3
        U(N).rDx = 3
        U(N).rE = 1
        U(N).rF = 3
        U(N).rfc = 1
        U(N).rg = 2
        U(N).rI = 1
        U(N).rL = 3
        U(N).rM = 2
        U(N).rS = 3
        U(N).rSx = 1
        U(N).rW = 2

        N = 4
        U(N).A = 1
        U(N).c = 0.00980665
        U(N).D = 1
        U(N).Dx = 1
        U(N).E = 0.0980665
        U(N).F = 0.00980665
        U(N).fc = 0.0980665
        U(N).g = 0.00980665
        U(N).I = 1
        U(N).L = 1
        U(N).M = 0.00980665
        U(N).S = 0.00980665
        U(N).Sx = 1
        U(N).W = 0.00980665
        U(N).PR = 98.06649999999999
        U(N).Fsub = U(N).F
        U(N).rA = 2
        U(N).rc = 3
        U(N).rD = 3
        U(N).rDx = 3
        U(N).rE = 1
        U(N).rF = 3
        U(N).rfc = 1
        U(N).rg = 3
        U(N).rI = 1
        U(N).rL = 3
        U(N).rM = 2
        U(N).rS = 4
        U(N).rSx = 1
        U(N).rW = 2

        N = 5

        U(N).A = 10000
        U(N).c = 1
        U(N).D = 100
        U(N).Dx = 100
        U(N).E = 1
        U(N).F = 1
        U(N).fc = 1

        U(N).g = 1
        U(N).I = 100000000.0
        U(N).L = 1
        U(N).M = 1
        U(N).S = 1
        U(N).Sx = 1000000.0
        U(N).W = 1
        U(N).PR = 1
        U(N).Fsub = U(N).F
        U(N).rA = 8
        U(N).rc = 6
        U(N).rD = 6
        U(N).rDx = 6
        U(N).rE = 1
        U(N).rF = 3
        U(N).rfc = 1
        U(N).rg = 3
        U(N).rI = 6
        U(N).rL = 3
        U(N).rM = 2
        U(N).rS = 3
        U(N).rSx = 6
        U(N).rW = 2


        N = 6
        U(N).A = 0.01
        U(N).c = 0.001
        U(N).D = 0.1
        U(N).Dx = 0.1
        U(N).E = 1
        U(N).F = 1
        U(N).fc = 1
        U(N).g = 1
        U(N).I = 0.00010000000000000002
        U(N).L = 1
        U(N).M = 1
        U(N).S = 1
        U(N).Sx = 0.0010000000000000002
        U(N).W = 1
        U(N).PR = 1
        U(N).Fsub = U(N).F
        U(N).rA = 2
        U(N).rc = 3
        U(N).rD = 3
        U(N).rDx = 3
        U(N).rE = 1
        U(N).rF = 3
        U(N).rfc = 1
        U(N).rg = 3
        U(N).rI = 1
        U(N).rL = 3
        U(N).rM = 2
        U(N).rS = 4
        U(N).rSx = 1
        U(N).rW = 2

    End Sub
    ''' <summary>
    ''' Each factor is U1's value divided by U2's value, so any set can be converted to any other
    ''' set. For example, L from the set with 0.3048 to the unity set is 0.3048 / 1 = 0.3048. Fields
    ''' that are not divided below keep U2's values.
    ''' </summary>
    Public Function DetermineUnitConvertor(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As UnitConversion
        DetermineUnitConvertor = U2

        DetermineUnitConvertor.A = U1.A / U2.A
        DetermineUnitConvertor.c = U1.c / U2.c
        DetermineUnitConvertor.D = U1.D / U2.D						'D bearing (PileSet lateral spacing)
        DetermineUnitConvertor.Dx = U1.Dx / U2.Dx						'D bearing (PileSet lateral spacing)
        DetermineUnitConvertor.Dmm = U1.Dmm / U2.Dmm
        DetermineUnitConvertor.E = U1.E / U2.E
        DetermineUnitConvertor.F = U1.F / U2.F
        DetermineUnitConvertor.fc = U1.fc / U2.fc						'Yield Stress
        DetermineUnitConvertor.g = U1.g / U2.g
        DetermineUnitConvertor.I = U1.I / U2.I
        DetermineUnitConvertor.L = U1.L / U2.L
        DetermineUnitConvertor.M = U1.M / U2.M
        DetermineUnitConvertor.S = U1.S / U2.S
        DetermineUnitConvertor.Sx = U1.Sx / U2.Sx
        DetermineUnitConvertor.W = U1.W / U2.W
        DetermineUnitConvertor.PR = U1.PR / U2.PR
        DetermineUnitConvertor.Fsub = U1.Fsub / U2.Fsub

    End Function
    ''' <summary>
    ''' Unit numbers here are 1-based: U1 = 1 reads UnitConvert(0). UnitConvert must already be
    ''' filled, or the index fails.
    ''' </summary>
    Public Function DetermineUnitConvertor(ByRef U1 As Integer, ByRef U2 As Integer) As UnitConversion
        Return DetermineUnitConvertor(UnitConvert(U1 - 1), UnitConvert(U2 - 1))
    End Function
    Public Function DetermineUnitConvertorStress(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.S / U2.S
    End Function
    Public Function DetermineUnitConvertorStress(ByRef U1 As Integer, ByRef U2 As Integer) As Double
        Return DetermineUnitConvertorStress(UnitConvert(U1 - 1), UnitConvert(U2 - 1))
    End Function
    Public Function DetermineUnitConvertorForce(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorForce(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function
    Public Function DetermineUnitConvertorForce(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.F / U2.F
    End Function
    Public Function DetermineUnitConvertorFy(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.fc / U2.fc						'Yield Stress

    End Function
    Public Function DetermineUnitConvertorCohesion(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorCohesion(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function
    Public Function DetermineUnitConvertorCohesion(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.c / U2.c

    End Function
    Public Function DetermineUnitConvertorDensity(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorDensity(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function
    Public Function DetermineUnitConvertorDensity(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.g / U2.g
        'Unit weight

    End Function
    Public Function DetermineUnitConvertorLength(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorLength(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function
    Public Function DetermineUnitConvertorLength(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.L / U2.L
    End Function
    Public Function DetermineUnitConvertorFy(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorFy(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function

    ''' <summary>
    ''' The array is passed ByVal, but only the reference is copied, so the scaling and rounding
    ''' change the caller's elements in place. A Nothing array is left as it is.
    ''' </summary>
    Public Sub UnitsConvertArray(ByVal A() As Double, ByRef u As Double, ByRef iR As Integer, ByRef DoRound As Boolean)		'Round Array

        If A Is Nothing Then Exit Sub
        Dim i, N As Integer
        N = A.GetUpperBound(0)
        For i = 0 To N
            A(i) *= u
        Next i

        If DoRound = False Then Exit Sub

        N = A.GetUpperBound(0)
        ' Math.Round with no mode uses banker's rounding, so midpoints go to the even digit. For
        ' example, 2.5 ft × 0.3048 = 0.762, and with iR = 2 that becomes 0.76.
        For i = 0 To N
            A(i) = Math.Round(A(i), iR)
        Next i

    End Sub

End Module
