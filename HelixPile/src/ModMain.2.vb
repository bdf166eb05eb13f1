' Copies per-stage data from one stage slot to another, reads delimited text line by line, and
' builds and applies unit conversion factors. The stage copiers duplicate support fields and
' surface point arrays between stage indexes. The GetTextToCharNew overloads take a string and a
' ByRef cursor, return the text up to a delimiter and move the cursor past it, so repeated calls
' walk a line that ReadFileLineAndResetN has read and whose cursor it has reset to 0.
' SetUnitConversion and SetNewUnitConversions fill UnitConversion records with per-system factors.
' The DetermineUnitConvertor family divides one record's factors by another's, and
' UnitsConvertArray can apply such a factor to an array.
Partial Module ModMain

    ''' <summary>
    ''' Copies every listed per-stage value of each support from stage index MyN1 to stage index
    ''' MyN2. For example, MyN1 = 2 and MyN2 = 3 makes stage 3 of each support a copy of stage 2.
    ''' The support count comes from SP's upper bound, so an empty array gives no iterations.
    ''' </summary>
    Public Sub CopyStage_Supports(ByRef SP() As Support, ByVal MyN1 As Integer, ByVal MyN2 As Integer)
        ' A failing assignment, such as a stage index beyond one field's array bounds, is skipped
        ' and the next statement runs. A bad index can therefore leave a support partly copied
        ' without any error reaching the caller.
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
    ''' <summary>
    ''' Makes ST2's left surface an element-by-element copy of ST1's, sized to match ST1.
    ''' ST1.LeftSurface must already exist, because GetUpperBound on a missing array throws here and
    ''' nothing catches it.
    ''' </summary>
    Public Sub CopyStage_Surfaces(ByRef ST1 As StageListHelpers.StageSettings, ByRef ST2 As StageListHelpers.StageSettings, ByRef CopyMethodsB As Boolean)
        Dim i, N As Integer

        N = ST1.LeftSurface.GetUpperBound(0)

        ' ReDim Preserve keeps ST2's existing points up to N. It also drops any extra points, so
        ' ST2 ends with exactly as many points as ST1.
        ReDim Preserve ST2.LeftSurface(0 To N)

        For i = 0 To N
            ST2.LeftSurface(i) = ST1.LeftSurface(i)
        Next i
        If CopyMethodsB Then
            ' The stage methods are copied only on request, after the surface, with the flags
            ' fixed at False, True, False.
            CopyStage_Methods(ST1, ST2, False, True, False)
        End If


    End Sub


    ''' <summary>
    ''' Copies only the X and Y of each point from S1 into S2 and resizes S2 to S1's length.
    ''' </summary>
    Public Sub Copy_Surface(ByRef S1() As GraphDrawing2.DataPoint, ByRef S2() As GraphDrawing2.DataPoint)
        Dim i, N As Integer
        N = S1.GetUpperBound(0)
        ' An empty S1 has an upper bound of -1. In that case S2 is left untouched rather than
        ' emptied.
        If N < 0 Then
            Exit Sub
        End If
        ReDim Preserve S2(0 To N)
        For i = 0 To N
            S2(i).X = S1(i).X
            S2(i).Y = S1(i).Y
        Next i
    End Sub
    ''' <summary>
    ''' Returns the text from Nstart up to the first MyChar at or after Nstart, and moves Nstart
    ''' just past the delimiter. Example: MyS = "ab,cd", Nstart = 0 and MyChar = "," gives i = 2,
    ''' returns "ab" and sets Nstart to 3.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByRef MyChar As Char) As String
        Dim i As Integer
        Dim Q As String
        Try
            i = MyS.IndexOf(MyChar, Nstart)
            Q = MyS.Substring(Nstart, i - Nstart)
            ' A carriage return (code 13) is taken as the start of a CR LF pair, so the cursor
            ' skips two characters to land after the line feed.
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
    ''' Unlike the other overloads, this one lets the caller keep or drop the delimiter and choose
    ''' whether the cursor moves. A result is assigned only when the delimiter lies strictly after
    ''' Nstart, so a delimiter right at Nstart yields no text.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByVal MyChar As String, ByVal ExcludeLastChar As Boolean, ByRef PassNnextToNstartB As Boolean) As String
        Dim i As Integer
        Try
            i = MyS.IndexOf(MyChar, Nstart)
            If i > Nstart Then
                If ExcludeLastChar Then
                    GetTextToCharNew = MyS.Substring(Nstart, i - Nstart)

                Else
                    ' With the delimiter kept, the length grows by one. Example: MyS = "ab;c",
                    ' Nstart = 0 and MyChar = ";" returns "ab;", where dropping the delimiter
                    ' would return "ab".
                    GetTextToCharNew = MyS.Substring(Nstart, i + 1 - Nstart)
                End If
            End If

            If PassNnextToNstartB = True Then
                ' A CR LF delimiter is two characters long, so the cursor must skip both to start
                ' at the next line's text.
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
    ''' Reads up to the next line break, which is two characters here, and advances Nstart past it.
    ''' Example: MyS = "12" &amp; vbCrLf and Nstart = 0 returns "12" with Nstart = 4.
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
    ''' <summary>
    ''' Same as the single-character overload but with a string delimiter. The cursor always moves
    ''' by exactly one past the delimiter's start, whatever the delimiter's length. tempB is not
    ''' read.
    ''' </summary>
    Public Function GetTextToCharNew(ByRef MyS As String, ByRef Nstart As Integer, ByRef MyChar As String, ByRef tempB As Boolean) As String

        Dim i As Integer
        Dim Q As String
        Try
            i = MyS.IndexOf(MyChar, Nstart)
            Q = MyS.Substring(Nstart, i - Nstart)
            ' Q.Length is i - Nstart, so this sets Nstart to i + 1.
            Nstart = Nstart + Q.Length + 1
            Return Q
        Catch ex As Exception
            Return ""
        End Try
    End Function
    Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer)
        ' LineInput strips the line terminator. Appending CR LF puts it back so the line-break
        ' parser above can find the end of the last field. Resetting n puts the parsing cursor at
        ' the start of the new line.
        e = LineInput(nFILE) & vbCrLf
        n = 0
    End Sub
    Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer, ByRef skipNlines As Integer)
        Dim i As Integer
        ' Discards skipNlines lines before the one that is kept. Zero or a negative count skips
        ' nothing.
        For i = 0 To skipNlines - 1
            LineInput(nFILE)
        Next

        e = LineInput(nFILE) & vbCrLf
        n = 0
    End Sub


    ''' <summary>
    ''' Fills only entries 0 and 1 and does not resize U, so the caller must pass an array with at
    ''' least two elements.
    ''' </summary>
    Public Sub SetUnitConversion(ByRef U() As UnitConversion)
        ' Each factor only has meaning relative to the same field of another record, because
        ' conversions are taken as ratios of two records' fields.
        U(0).CrossSectionArea = 0.15500031000062               'A=Area
        U(0).CohesionCoefficient = 20.876826722338205
        U(0).D = 0.39370078740157477            'D bearing
        U(0).Dx = 0.39370078740157477           'D bearing Xdir
        U(0).E = 0.14492753623188406            'E=Youngs Modulus
        U(0).PoissonRatio = 0.2247191011235955             'F=Load in kip
        U(0).DensityFactor = 0.145					        'Yield Stress
        U(0).Gravity = 6.369426751592357				'unit weight
        U(0).SecondMoment = 0.024025096100288298           'I=Moments of inertia 
        U(0).L = 3.280839895013123              'Length as feet
        U(0).Moment = 0.7374631268436578				'Moment as kip.ft
        U(0).SectionModulus = 0.020876826722338204			'Stress
        U(0).EnergyFactor = 0.061023744094732275			'Section modulus Sx
        U(0).Weight = 68.54009595613434				'unit weight
        U(0).PressureRatio = 0.145							'Pore Pressure
        ' The integer fields from m to t are stored as they are. DetermineUnitConvertor does not
        ' divide them.
        U(0).FrictionFactor = 0.0729224348
        U(0).m = 2
        U(0).p = 3
        U(0).i = 3
        U(0).j = 3
        U(0).ModulusDigits = 1
        U(0).rF = 3
        U(0).n = 1
        U(0).k = 3
        U(0).r = 1
        U(0).h = 3
        U(0).q = 2
        U(0).o = 4
        U(0).Code11 = 1
        U(0).t = 2


        U(1).CrossSectionArea = 6.4516
        U(1).CohesionCoefficient = 0.0479
        U(1).D = 2.54		'in to cm 2.54 cm/in
        U(1).Dx = 2.54		'in to cm 2.54 cm/in
        U(1).E = 6.9		'6.9 MPa/kip/sq. in
        U(1).PoissonRatio = 4.45		'1 kip =4.45 kN
        U(1).DensityFactor = 6.8965517241379315				'Yield Stress
        U(1).Gravity = 0.157
        U(1).SecondMoment = 41.623142560000005
        U(1).L = 0.3048         'ft to m
        U(1).Moment = 1.356			'tonnef.m = 1.356 kip.ft
        U(1).SectionModulus = 47.9
        U(1).EnergyFactor = 16.387064000000002
        U(1).Weight = 0.01459
        U(1).PressureRatio = 6.8965517241379315
        U(1).FrictionFactor = 13.713200920164558
        U(1).m = 2
        U(1).p = 3
        U(1).i = 3
        U(1).j = 3
        U(1).ModulusDigits = 1
        U(1).rF = 3
        U(1).n = 1
        U(1).k = 3
        U(1).r = 1
        U(1).h = 3
        U(1).q = 2
        U(1).o = 4
        U(1).Code11 = 1
        U(1).t = 2
    End Sub
    Public Sub SetNewUnitConversions(ByRef U() As UnitConversion)

        Dim N As Integer
        N = 0

        ' ReDim Preserve grows U to seven entries, 0 to 6, while keeping any field of an existing
        ' entry that is not assigned below.
        ReDim Preserve U(0 To 6)

        N = 0

        U(N).CrossSectionArea = 6.4516
        U(N).CohesionCoefficient = 0.0479
        U(N).D = 2.54		'in to cm 2.54 cm/in
        U(N).Dx = 2.54		'in to cm 2.54 cm/in
        U(N).Area = 1 / 25.4
        U(N).E = 6.9		'6.9 MPa/kip/sq. in
        U(N).PoissonRatio = 4.45		'1 kip =4.45 kN
        U(N).DensityFactor = 6.8965517241379315				'Yield Stress
        U(N).Gravity = 0.157
        U(N).SecondMoment = 41.623142560000005
        U(N).L = 0.3048         'ft to m
        U(N).Moment = 1.356			'tonnef.m = 1.356 kip.ft
        U(N).SectionModulus = 47.9
        U(N).EnergyFactor = 16.387064000000002
        U(N).Weight = 0.01459
        U(N).PressureRatio = 6.8965517241379315
        U(N).FrictionFactor = 271.5556612215587
        U(N).m = 3
        U(N).p = 3
        U(N).i = 3
        U(N).j = 3
        U(N).ModulusDigits = 1
        U(N).rF = 3
        U(N).n = 1
        U(N).k = 3
        U(N).r = 1
        U(N).h = 3
        U(N).q = 2
        U(N).o = 4
        U(N).Code11 = 1
        U(N).t = 2

        ' Every factor in entry 1 is 1, so converting from any entry k to entry 1 returns entry
        ' k's own factors. Example: Length from entry 0 to entry 1 is 0.3048 / 1 = 0.3048.
        N = 1
        U(N).CrossSectionArea = 1
        U(N).CohesionCoefficient = 1
        U(N).D = 1
        U(N).Dx = 1
        U(N).Area = 1
        U(N).E = 1
        U(N).PoissonRatio = 1
        U(N).DensityFactor = 1
        U(N).Gravity = 1
        U(N).SecondMoment = 1
        U(N).L = 1
        U(N).Moment = 1
        U(N).SectionModulus = 1
        U(N).EnergyFactor = 1
        U(N).Weight = 1
        U(N).PressureRatio = 1
        U(N).FrictionFactor = 1
        U(N).m = 2
        U(N).p = 3
        U(N).i = 3
        U(N).j = 3
        U(N).ModulusDigits = 1
        U(N).rF = 3
        U(N).n = 1
        U(N).k = 3
        U(N).r = 1
        U(N).h = 3
        U(N).q = 2
        U(N).o = 4
        U(N).Code11 = 1
        U(N).t = 2

        N = 2
        U(N).CrossSectionArea = 0.01
        U(N).CohesionCoefficient = 0.001
        U(N).D = 0.1
        U(N).Dx = 0.1
        U(N).E = 1
        U(N).PoissonRatio = 0.001
        U(N).DensityFactor = 1
        U(N).Gravity = 0.001
        U(N).SecondMoment = 0.00010000000000000002
        U(N).L = 1
        U(N).Moment = 0.001
        U(N).SectionModulus = 0.001
        U(N).EnergyFactor = 0.0010000000000000002
        U(N).Weight = 0.001
        U(N).PressureRatio = 1000
        ' FrictionFactor is tied to this entry's PoissonRatio, so the friction and force
        ' conversions give the same ratio between entries that both do this.
        U(N).FrictionFactor = U(N).PoissonRatio
        U(N).m = 2
        U(N).p = 3
        U(N).i = 3
        U(N).j = 3
        U(N).ModulusDigits = 1
        U(N).rF = 3
        U(N).n = 1
        U(N).k = 3
        U(N).r = 1
        U(N).h = 3
        U(N).q = 2
        U(N).o = 4
        U(N).Code11 = 1
        U(N).t = 2


        N = 3
        U(N).CrossSectionArea = 1
        U(N).CohesionCoefficient = 9.80665
        U(N).D = 1
        U(N).Dx = 1
        U(N).E = 0.00980665
        U(N).PoissonRatio = 9.80665
        U(N).DensityFactor = 0.0098065
        U(N).Gravity = 9.80665
        U(N).SecondMoment = 1
        U(N).L = 1
        U(N).Moment = 9.80665
        U(N).SectionModulus = 9.80665
        U(N).EnergyFactor = 1
        U(N).Weight = 9.80665
        U(N).PressureRatio = 9.80665
        U(N).FrictionFactor = U(N).PoissonRatio
        U(N).m = 2
        U(N).p = 3
        U(N).i = 3
        U(N).j = 3
        U(N).ModulusDigits = 1
        U(N).rF = 3
        U(N).n = 1
        U(N).k = 2
        U(N).r = 1
        U(N).h = 3
        U(N).q = 2
        U(N).o = 3
        U(N).Code11 = 1
        U(N).t = 2

        N = 4
        U(N).CrossSectionArea = 1
        U(N).CohesionCoefficient = 0.00980665
        U(N).D = 1
        U(N).Dx = 1
        U(N).E = 0.0980665
        U(N).PoissonRatio = 0.00980665
        U(N).DensityFactor = 0.0980665
        U(N).Gravity = 0.00980665
        U(N).SecondMoment = 1
        U(N).L = 1
        U(N).Moment = 0.00980665
        U(N).SectionModulus = 0.00980665
        U(N).EnergyFactor = 1
        U(N).Weight = 0.00980665
        U(N).PressureRatio = 98.06649999999999
        U(N).FrictionFactor = U(N).PoissonRatio
        U(N).m = 2
        U(N).p = 3
        U(N).i = 3
        U(N).j = 3
        U(N).ModulusDigits = 1
        U(N).rF = 3
        U(N).n = 1
        U(N).k = 3
        U(N).r = 1
        U(N).h = 3
        U(N).q = 2
        U(N).o = 4
        U(N).Code11 = 1
        U(N).t = 2

        N = 5

        U(N).CrossSectionArea = 10000
        U(N).CohesionCoefficient = 1
        U(N).D = 100
        U(N).Dx = 100
        U(N).E = 1
        U(N).PoissonRatio = 1
        U(N).DensityFactor = 1

        U(N).Gravity = 1
        U(N).SecondMoment = 100000000.0
        U(N).L = 1
        U(N).Moment = 1
        U(N).SectionModulus = 1
        U(N).EnergyFactor = 1000000.0
        U(N).Weight = 1
        U(N).PressureRatio = 1
        U(N).FrictionFactor = U(N).PoissonRatio
        U(N).m = 8
        U(N).p = 6
        U(N).i = 6
        U(N).j = 6
        U(N).ModulusDigits = 1
        U(N).rF = 3
        U(N).n = 1
        U(N).k = 3
        U(N).r = 6
        U(N).h = 3
        U(N).q = 2
        U(N).o = 3
        U(N).Code11 = 6
        U(N).t = 2


        N = 6
        U(N).CrossSectionArea = 0.01
        U(N).CohesionCoefficient = 0.001
        U(N).D = 0.1
        U(N).Dx = 0.1
        U(N).E = 1
        U(N).PoissonRatio = 1
        U(N).DensityFactor = 1
        U(N).Gravity = 1
        U(N).SecondMoment = 0.00010000000000000002
        U(N).L = 1
        U(N).Moment = 1
        U(N).SectionModulus = 1
        U(N).EnergyFactor = 0.0010000000000000002
        U(N).Weight = 1
        U(N).PressureRatio = 1
        U(N).FrictionFactor = U(N).PoissonRatio
        U(N).m = 2
        U(N).p = 3
        U(N).i = 3
        U(N).j = 3
        U(N).ModulusDigits = 1
        U(N).rF = 3
        U(N).n = 1
        U(N).k = 3
        U(N).r = 1
        U(N).h = 3
        U(N).q = 2
        U(N).o = 4
        U(N).Code11 = 1
        U(N).t = 2

    End Sub
    ''' <summary>
    ''' Builds a conversion record whose real factors are U1's fields divided by U2's, field by
    ''' field. Example: L = 0.3048 in U1 and L = 1 in U2 give a Length factor of 0.3048.
    ''' </summary>
    Public Function DetermineUnitConvertor(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As UnitConversion
        ' The result starts as a copy of U2. The integer fields, which are not divided below,
        ' therefore come from the target U2.
        DetermineUnitConvertor = U2

        DetermineUnitConvertor.CrossSectionArea = U1.CrossSectionArea / U2.CrossSectionArea
        DetermineUnitConvertor.CohesionCoefficient = U1.CohesionCoefficient / U2.CohesionCoefficient
        DetermineUnitConvertor.D = U1.D / U2.D						'D bearing (PileSet lateral spacing)
        DetermineUnitConvertor.Dx = U1.Dx / U2.Dx						'D bearing (PileSet lateral spacing)
        DetermineUnitConvertor.Area = U1.Area / U2.Area
        DetermineUnitConvertor.E = U1.E / U2.E
        DetermineUnitConvertor.PoissonRatio = U1.PoissonRatio / U2.PoissonRatio
        DetermineUnitConvertor.DensityFactor = U1.DensityFactor / U2.DensityFactor						'Yield Stress
        DetermineUnitConvertor.Gravity = U1.Gravity / U2.Gravity
        DetermineUnitConvertor.SecondMoment = U1.SecondMoment / U2.SecondMoment
        DetermineUnitConvertor.L = U1.L / U2.L
        DetermineUnitConvertor.Moment = U1.Moment / U2.Moment
        DetermineUnitConvertor.SectionModulus = U1.SectionModulus / U2.SectionModulus
        DetermineUnitConvertor.EnergyFactor = U1.EnergyFactor / U2.EnergyFactor
        DetermineUnitConvertor.Weight = U1.Weight / U2.Weight
        DetermineUnitConvertor.PressureRatio = U1.PressureRatio / U2.PressureRatio
        DetermineUnitConvertor.FrictionFactor = U1.FrictionFactor / U2.FrictionFactor

    End Function
    ''' <summary>
    ''' The unit codes are 1-based. Subtracting 1 turns them into indexes into UnitConvert, so codes
    ''' 1 and 2 read entries 0 and 1.
    ''' </summary>
    Public Function DetermineUnitConvertor(ByRef U1 As Integer, ByRef U2 As Integer) As UnitConversion
        Return DetermineUnitConvertor(UnitConvert(U1 - 1), UnitConvert(U2 - 1))
    End Function
    Public Function DetermineUnitConvertorStress(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.SectionModulus / U2.SectionModulus
    End Function
    Public Function DetermineUnitConvertorStress(ByRef U1 As Integer, ByRef U2 As Integer) As Double
        Return DetermineUnitConvertorStress(UnitConvert(U1 - 1), UnitConvert(U2 - 1))
    End Function
    ''' <summary>
    ''' Force conversion takes the ratio of the PoissonRatio fields, not of a field named for force.
    ''' </summary>
    Public Function DetermineUnitConvertorForce(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorForce(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function
    Public Function DetermineUnitConvertorForce(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.PoissonRatio / U2.PoissonRatio
    End Function
    Public Function DetermineUnitConvertorFy(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.DensityFactor / U2.DensityFactor						'Yield Stress

    End Function
    Public Function DetermineUnitConvertorCohesion(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorCohesion(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function
    Public Function DetermineUnitConvertorCohesion(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.CohesionCoefficient / U2.CohesionCoefficient

    End Function
    Public Function DetermineUnitConvertorDensity(ByRef MyU1 As Integer, ByRef MyU2 As Integer) As Double
        Return DetermineUnitConvertorDensity(UnitConvert(MyU1 - 1), UnitConvert(MyU2 - 1))
    End Function
    Public Function DetermineUnitConvertorDensity(ByRef U1 As UnitConversion, ByRef U2 As UnitConversion) As Double
        Return U1.Gravity / U2.Gravity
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
    ''' Multiplies every element of A by u and then, if DoRound is set, rounds each element to iR
    ''' decimals. An array is a reference, so the caller's elements change even though A is ByVal.
    ''' </summary>
    Public Sub UnitsConvertArray(ByVal A() As Double, ByRef u As Double, ByRef iR As Integer, ByRef DoRound As Boolean)		'Round Array

        ' A Nothing array is left alone. An empty array has an upper bound of -1, so both loops
        ' skip it.
        If A Is Nothing Then Exit Sub
        Dim i, N As Integer
        N = A.GetUpperBound(0)
        For i = 0 To N
            A(i) *= u
        Next i

        If DoRound = False Then Exit Sub

        N = A.GetUpperBound(0)
        For i = 0 To N
            ' Math.Round with only a digit count rounds midpoints to the even neighbour. Example:
            ' 2.5 with iR = 0 becomes 2, and 3.5 becomes 4.
            A(i) = Math.Round(A(i), iR)
        Next i

    End Sub

End Module
