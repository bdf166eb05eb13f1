' Turns delimited instrument text into a list of triaxial readings on a test, checks those
' readings against channel limits, converts raw channel values into stresses and strains, and
' picks a failure reading. Import_Text fills Readings. Calculate_Test_Results then rewrites each
' reading's derived fields in list order, because later readings are measured against Readings(0).
' It ends by calling AutoStrengthEstimate, which reads those derived fields and copies the chosen
' reading's values into the class's failure fields. Inteli_Check and the FindMaxMin_ helpers only
' read the derived fields, so they give meaningful results only after the calculation step.
Partial Friend Module GeotacImporter

    Partial Public Class TriaxialTest


        Public Sub Import_Text(ByRef test As TriaxialTest, ByRef text As String, ByRef position As Integer, ByRef endPosition As Integer)

            Dim Field As String
            ' The text before the first record delimiter is read into Field but not used. Parsing
            ' then resumes three characters past the start of that delimiter.
            Dim NextIndex As Integer = text.IndexOf(TextDecoder.Decode("", 62214), position)
            Field = text.Substring(position, NextIndex - position)
            position = NextIndex + 3

            ' Readings is cleared before parsing, so an import replaces any earlier readings
            ' instead of adding to them.
            test.Readings.Clear()

            While NextIndex < endPosition

                Dim Reading As New TriaxialInstrumentReading

                ' The loop condition tests NextIndex, which still points at the last delimiter
                ' found, so this check on position is what stops a read that would start at or
                ' past endPosition.
                If position >= endPosition Then
                    Exit While
                End If

                ' A record is a time field and four numeric fields, each ended by the field
                ' separator, then a platen field ended by the record delimiter. If any separator
                ' is missing, IndexOf returns -1 and Substring throws, and this method does not
                ' catch it.
                NextIndex = text.IndexOf(TextDecoder.Decode("", 58438), position)
                Field = text.Substring(position, NextIndex - position)

                Try
                    Reading.TestTime = Now
                    ' If CDate rejects the time field, the half-built reading is dropped and
                    ' parsing skips to three characters past the next record delimiter. If no
                    ' record delimiter remains, the import stops.
                    Reading.TestTime = CDate(Field)
                Catch ex As Exception
                    NextIndex = text.IndexOf(TextDecoder.Decode("", 62214), position)
                    If NextIndex < 0 Then Exit While
                    position = NextIndex + 3
                    Continue While
                End Try

                ' Steps just past the separator that ends the time field. For example, a separator
                ' found at index 29 puts position at 30, where the load field starts.
                position = text.IndexOf(TextDecoder.Decode("", 58438), position) + 1

                NextIndex = text.IndexOf(TextDecoder.Decode("", 58438), position)
                Field = text.Substring(position, NextIndex - position)
                ' CDbl parses with the current culture, so the decimal mark in the text has to
                ' match the machine's settings.
                Reading.READ_LOAD = CDbl(Field)
                position = NextIndex + 1

                NextIndex = text.IndexOf(TextDecoder.Decode("", 58438), position)
                Field = text.Substring(position, NextIndex - position)
                Reading.READ_DCDT = CDbl(Field)
                position = NextIndex + 1

                NextIndex = text.IndexOf(TextDecoder.Decode("", 58438), position)
                Field = text.Substring(position, NextIndex - position)
                Reading.READ_PORE = CDbl(Field)
                position = NextIndex + 1

                NextIndex = text.IndexOf(TextDecoder.Decode("", 58438), position)
                Field = text.Substring(position, NextIndex - position)
                Reading.READ_CELL = CDbl(Field)
                position = NextIndex + 1

                NextIndex = text.IndexOf(TextDecoder.Decode("", 62214), position)
                Field = text.Substring(position, NextIndex - position)
                Reading.READ_PLATTEN = CDbl(Field)
                position = NextIndex + 3

                ' A reading is added only after all six fields have parsed, so Readings never
                ' holds a partly filled record.
                test.Readings.Add(Reading)

            End While

        End Sub


        Public Sub Inteli_Check()

            Dim CellHigh As Boolean = False
            Dim CellLow As Boolean = False
            Dim DcdtHigh As Boolean = False
            Dim DcdtLow As Boolean = False
            Dim PoreHigh As Boolean = False
            Dim PoreLow As Boolean = False
            Dim LoadHigh As Boolean = False
            Dim LoadLow As Boolean = False
            Dim FrameHigh As Boolean = False
            Dim FrameLow As Boolean = False
            Dim WarningCount As Integer
            Dim Message As String = Nothing

            ' WarningCount goes up once for every reading and channel that is out of range. Each
            ' flag only records that at least one reading went past that limit, so the message
            ' names each condition once however many readings caused it.
            For Each Reading As TriaxialInstrumentReading In Readings

                If Reading.Sigma3Total > MAX_CellPress Then
                    CellHigh = True
                    WarningCount += 1
                End If
                If Reading.Sigma3Total < MIN_CellPress Then
                    CellLow = True
                    WarningCount += 1
                End If
                If Reading.DCDT > MAX_DCDT Then
                    DcdtHigh = True
                    WarningCount += 1
                End If
                If Reading.DCDT < MIN_DCDT Then
                    DcdtLow = True
                    WarningCount += 1
                End If
                If Reading.LOAD > MAX_LoadCell Then
                    LoadHigh = True
                    WarningCount += 1
                End If
                If Reading.LOAD < MIN_LoadCell Then
                    LoadLow = True
                    WarningCount += 1
                End If
                If Reading.PorePressure > MAX_PorePress Then
                    PoreHigh = True
                    WarningCount += 1
                End If
                If Reading.PorePressure < MIN_PorePress Then
                    PoreLow = True
                    WarningCount += 1
                End If
                If Reading.PLATEN > MAX_LoadFrame Then
                    FrameHigh = True
                    WarningCount += 1
                End If
                If Reading.PLATEN < MIN_LoadFrame Then
                    FrameLow = True
                    WarningCount += 1
                End If

            Next

            ' Message starts as Nothing, and VB's &= treats that as an empty string. A dialog is
            ' shown only when at least one limit was crossed.
            If WarningCount > 0 Then

                If CellHigh Then
                    Message &= TextDecoder.Decode("", 58880)
                End If
                If CellLow Then
                    Message &= TextDecoder.Decode("", 57847)
                End If
                If DcdtHigh Then
                    Message &= TextDecoder.Decode("", 63035)
                End If
                If DcdtLow Then
                    Message &= TextDecoder.Decode("", 58331)
                End If
                If PoreHigh Then
                    Message &= TextDecoder.Decode("", 61467)
                End If
                If PoreLow Then
                    Message &= TextDecoder.Decode("", 61263)
                End If
                If LoadHigh Then
                    Message &= TextDecoder.Decode("", 60880)
                End If
                If LoadLow Then
                    Message &= TextDecoder.Decode("", 58866)
                End If
                If FrameHigh Then
                    Message &= TextDecoder.Decode("", 57889)
                End If
                If FrameLow Then
                    Message &= TextDecoder.Decode("", 58395)
                End If

                ' A closing text is always appended after the per-condition texts.
                Message &= TextDecoder.Decode("", 59923)

                MsgBox(Message, vbOKOnly, TextDecoder.Decode("", 61128))

            End If

        End Sub


        Public Sub SetUnitConversions(ByRef conversions As UnitConversions.UnitConversion())

            ' Fills four conversion entries, so the array must have at least four elements. Entry
            ' 1 is all ones, an identity set. Entries 2 and 3 share the area, D and L constants
            ' but differ in cohesion, section modulus and Poisson values.
            conversions(0).CrossSectionArea = 1
            conversions(0).CohesionCoefficient = BinaryResources.GetDouble(305)
            conversions(0).D = 1
            ' Dx is copied from D after D is set, so each entry's Dx always equals its D.
            conversions(0).Dx = conversions(0).D
            conversions(0).PoissonRatio = BinaryResources.GetDouble(240)
            conversions(0).L = 1
            conversions(0).SectionModulus = BinaryResources.GetDouble(235)

            conversions(1).CrossSectionArea = 1
            conversions(1).CohesionCoefficient = 1
            conversions(1).D = 1
            conversions(1).Dx = conversions(1).D
            conversions(1).PoissonRatio = 1
            conversions(1).L = 1
            conversions(1).SectionModulus = 1

            conversions(3).CrossSectionArea = BinaryResources.GetDouble(2900)
            conversions(3).CohesionCoefficient = BinaryResources.GetDouble(2901)
            conversions(3).D = BinaryResources.GetDouble(2902)
            conversions(3).PoissonRatio = BinaryResources.GetDouble(2903)
            conversions(3).L = BinaryResources.GetDouble(310)
            ' In entries 3 and 2, SectionModulus reads the same resource as CohesionCoefficient,
            ' so the two values are equal within each entry.
            conversions(3).SectionModulus = BinaryResources.GetDouble(2901)
            conversions(3).Dx = conversions(3).D

            conversions(2).CrossSectionArea = BinaryResources.GetDouble(2900)
            conversions(2).CohesionCoefficient = BinaryResources.GetDouble(2904)
            conversions(2).D = BinaryResources.GetDouble(2902)
            conversions(2).PoissonRatio = BinaryResources.GetDouble(2905)
            conversions(2).L = BinaryResources.GetDouble(310)
            conversions(2).SectionModulus = BinaryResources.GetDouble(2904)
            conversions(2).Dx = conversions(2).D

        End Sub


        Public Sub Calculate_Test_Results(ByRef settings As TriaxialStrengthEstimateSettings, ByRef units As UnitConversions.UnitConversion)


            Dim DelTimeMin As Double


            Try

                For Each A1 As TriaxialInstrumentReading In Readings

                    '******  CORRECT INSTRUMENT READINGS AND ZERO READINGS  *******
                    'Convert Original A/D Readings to Actual Calculated Values (LOAD, DCDT, etc..)
                    '1.  Use Calibration Settings
                    '2.  Use Zero Readings to Define Zero Values
                    A1.LOAD = A1.READ_LOAD
                    ' Each channel subtracts its zero reading and then scales by calibration over
                    ' excitation. For example, READ_LOAD 2.5, Zero_LoadCell 0.5, CAL_LoadCell 1000
                    ' and EX_LoadCell 10 give (2.5 - 0.5) * 100 = 200.
                    A1.LOAD += -Zero_LoadCell
                    A1.LOAD *= CAL_LoadCell / EX_LoadCell
                    'NOTE:  !!!
                    'CAL_LoadCell    =   Actual Load in Pounds (Units)
                    'EX_LoadCell     =   Millivolts (Analog Channel for Load Cell)

                    A1.DCDT = A1.READ_DCDT
                    A1.DCDT += -Zero_DCDT
                    A1.DCDT *= CAL_DCDT / EX_DCDT

                    A1.PorePressure = A1.READ_PORE
                    A1.PorePressure += -Zero_PorePress
                    A1.PorePressure *= CAL_PorePress / EX_PorePress

                    A1.Sigma3Total = A1.READ_CELL
                    A1.Sigma3Total += -Zero_CellPress
                    A1.Sigma3Total *= CAL_CellPress / EX_CellPress

                    A1.PLATEN = A1.READ_PLATTEN
                    ' The platen channel has no zero offset. It is only divided by the encoder
                    ' calibration.
                    A1.PLATEN *= 1 / CAL_LoadFrameEncoder

                    '******  CALCULATE STRAINS AND STRESSES ******
                    '1.  Axial Strain
                    '2.  Principal Stresses
                    '3.  Cross Area Estimate

                    DelTimeMin = A1.TestTime.ToOADate - Readings(0).TestTime.ToOADate

                    ' OADate differences are in days, and there are 1440 minutes in a day. For
                    ' example, 0.0125 days × 1440 gives 18.00 minutes, rounded to two decimals.
                    DelTimeMin = Math.Round(DelTimeMin * 1440, 2)

                    A1.TestTimeMin = DelTimeMin

                    ' This relies on For Each visiting Readings(0) first, so its DCDT is already
                    ' converted when later readings use it. For Readings(0) itself the strain is
                    ' 0.
                    A1.AxialStrain = (A1.DCDT - Readings(0).DCDT) * 100 / Height

                    'NOTE:  Convert INCHES to PERCENT    -->  Multiply: 100

                    ' Find CALCULATED CORRECTED AREA
                    A1.Area = BinaryResources.GetDouble(10) * (Diameter) ^ 2 / (4 * (1 - A1.AxialStrain / 100))

                    A1.EffectiveStress3 = A1.Sigma3Total - A1.PorePressure

                    ' The net load is the load cell minus Piston_Correction, divided by the
                    ' corrected area. The area is scaled by the square of units.Dx so that its
                    ' units match the load.
                    A1.EffectiveStress1 = A1.EffectiveStress3 + ((A1.LOAD - Piston_Correction) / (A1.Area * (units.Dx) ^ 2))

                    Try

                        A1.OBLIQUITY = A1.EffectiveStress1 / A1.EffectiveStress3

                    Catch ex As Exception

                        A1.OBLIQUITY = 0

                    End Try

                    ' The deviator and mean stresses apply the same resource constant to the
                    ' difference and to the sum of the effective principal stresses.
                    A1.DeviatorStress = BinaryResources.GetDouble(17) * (A1.EffectiveStress1 - A1.EffectiveStress3)
                    A1.MeanStress = BinaryResources.GetDouble(17) * (A1.EffectiveStress1 + A1.EffectiveStress3)

                    ' This is measured against the first reading's converted pore pressure and,
                    ' like the strain above, depends on Readings(0) being processed first.
                    A1.uExcess = A1.PorePressure - Readings(0).PorePressure

                    ' Uses the raw platen values, not PLATEN, so it does not depend on the order
                    ' in which readings are processed.
                    A1.eEncoder = 100 * (A1.READ_PLATTEN - Readings(0).READ_PLATTEN) / (CAL_LoadFrameEncoder * Height)

                    A1.Sigma1Total = A1.EffectiveStress1 + A1.PorePressure

                    ' Sigma1Total and Sigma3Total both add the same pore pressure to the effective
                    ' stresses, so their difference equals the effective deviator.
                    A1.TotalDeviatorStress = A1.DeviatorStress

                    A1.TotalMeanStress = BinaryResources.GetDouble(17) * (A1.Sigma1Total + A1.Sigma3Total)

                Next

                ' The estimate runs only after every reading has its derived fields. Its errors
                ' are reported separately and do not undo the readings.
                Try

                    If (True = AutoEstimate) Then
                        AutoStrengthEstimate(settings)
                    End If

                Catch ex As Exception

                    MsgBox(ex.ToString, vbOKOnly, "CHECK ERROR MESSAGE")

                End Try

            Catch ex As Exception

                ' An exception partway through the loop leaves the earlier readings updated and
                ' the later ones unchanged.
                MsgBox(ex.ToString, vbOKOnly, "Exception Occurred")

            End Try


        End Sub


        Public Sub AutoStrengthEstimate(ByRef settings As TriaxialStrengthEstimateSettings)


            ' RUNS is the index of the last reading.
            Dim RUNS As Integer
            Dim nH As Integer
            Dim nHmax As Integer
            Dim STEP_LIMIT As Integer

            Dim SlopeTest As Double

            'Initialize Maximum Loop Values
            RUNS = Readings.Count - 1

            Dim nHmaxTemp As Integer
            Dim MaxQYet As Double

            If Not UseGreatestValue Then

                ' The window width is the smaller of RUNS / nDIVmax (CInt rounds to the nearest
                ' integer) and nStep, but never less than 1. For example, 101 readings, nDIVmax 20
                ' and nStep 10 give RUNS 100 and a width of min(5, 10) = 5.
                STEP_LIMIT = System.Math.Min(CInt(RUNS / nDIVmax), nStep)
                STEP_LIMIT = System.Math.Max(STEP_LIMIT, 1)
                nHmax = RUNS      'nH will extend to the full length of the test (unless saftey factor limit occurs)

                nHmaxTemp = nHmax                      'Nhmax will see if there is a safety/slope that would limit the extent of nh (principm stress difference maximum scan) beyond full length

                ' Windows run from nH to nH + STEP_LIMIT. The first window whose
                ' deviator-versus-strain slope is at or below LIM_Slope ends the scan. If no
                ' window qualifies, the failure index stays at RUNS, the last reading.
                For nH = 0 To RUNS - STEP_LIMIT
                    Try
                        SlopeTest = (Readings(nH + STEP_LIMIT).DeviatorStress - Readings(nH).DeviatorStress) / (Readings(nH + STEP_LIMIT).AxialStrain - Readings(nH).AxialStrain)

                        If SlopeTest <= LIM_Slope Then
                            MaxQYet = Readings(nH).DeviatorStress
                            ' Within the qualifying window the largest deviator stress wins.
                            ' Because the test is >=, a later reading wins a tie.
                            For ii As Integer = nH To nH + STEP_LIMIT
                                If Readings(ii).DeviatorStress >= MaxQYet Then
                                    nHmaxTemp = ii
                                    MaxQYet = Readings(ii).DeviatorStress
                                End If
                            Next
                            Exit For
                        End If

                    Catch ex As Exception
                    End Try

                Next

            End If

            'Store values
            FailureIndex = nHmaxTemp

            ' Every failure value below comes from the same reading, at index nHmaxTemp, so the
            ' stored values stay consistent with FailureIndex.
            EffectiveStress1AtFailure = Readings(nHmaxTemp).EffectiveStress1
            DeviatorStress = Readings(nHmaxTemp).DeviatorStress
            Constants = Readings(nHmaxTemp).MeanStress
            MajorTotalStressAtFailure = Readings(nHmaxTemp).Sigma1Total
            EffectiveStress3AtFailure = Readings(nHmaxTemp).EffectiveStress3
            MinorTotalStressAtFailure = Readings(nHmaxTemp).Sigma3Total
            AxialStrain = Readings(nHmaxTemp).AxialStrain
            PoreAtFailure = Readings(nHmaxTemp).PorePressure
            ExcessPoreAtFailure = Readings(nHmaxTemp).uExcess


        End Sub


        ''' <summary>
        ''' Each FindMaxMin_ helper widens m1 (minimum) and m2 (maximum) to cover every reading,
        ''' starting from the values passed in. The caller must seed them, for example a large m1
        ''' and a small m2. If the readings span 0.5 to 12 and m2 is seeded with 15, m2 stays 15.
        ''' With no readings both are returned unchanged.
        ''' </summary>
        Public Sub FindMaxMin_e1(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.AxialStrain)
                m1 = System.Math.Min(m1, b.AxialStrain)
            Next

        End Sub

        Public Sub FindMaxMin_s1e(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.EffectiveStress1)
                m1 = System.Math.Min(m1, b.EffectiveStress1)
            Next

        End Sub

        Public Sub FindMaxMin_s1t(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.Sigma1Total)
                m1 = System.Math.Min(m1, b.Sigma1Total)
            Next

        End Sub

        Public Sub FindMaxMin_s3e(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.EffectiveStress3)
                m1 = System.Math.Min(m1, b.EffectiveStress3)
            Next

        End Sub

        Public Sub FindMaxMin_s3t(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.Sigma3Total)
                m1 = System.Math.Min(m1, b.Sigma3Total)
            Next

        End Sub

        Public Sub FindMaxMin_u(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.PorePressure)
                m1 = System.Math.Min(m1, b.PorePressure)
            Next

        End Sub

        Public Sub FindMaxMin_uExcess(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.uExcess)
                m1 = System.Math.Min(m1, b.uExcess)
            Next
        End Sub

        ''' <summary>
        ''' This helper and the following ones use b1 for the minimum and b2 for the maximum, with
        ''' the same seeding rule.
        ''' </summary>
        Public Sub FindMaxMin_p(ByRef b1 As Double, ByRef b2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                b2 = System.Math.Max(b2, b.MeanStress)
                b1 = System.Math.Min(b1, b.MeanStress)
            Next

        End Sub

        Public Sub FindMaxMin_q(ByRef b1 As Double, ByRef b2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                b2 = System.Math.Max(b2, b.DeviatorStress)
                b1 = System.Math.Min(b1, b.DeviatorStress)
            Next

        End Sub

        Public Sub FindMaxMin_qt(ByRef b1 As Double, ByRef b2 As Double)


            For Each b As TriaxialInstrumentReading In Readings
                b2 = System.Math.Max(b2, b.TotalDeviatorStress)
                b1 = System.Math.Min(b1, b.TotalDeviatorStress)
            Next


        End Sub

        Public Sub FindMaxMin_pt(ByRef b1 As Double, ByRef b2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                b2 = System.Math.Max(b2, b.TotalMeanStress)
                b1 = System.Math.Min(b1, b.TotalMeanStress)
            Next

        End Sub

        Public Sub FindMaxMin_Obliquity(ByRef b1 As Double, ByRef b2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                b2 = System.Math.Max(b2, b.OBLIQUITY)
                b1 = System.Math.Min(b1, b.OBLIQUITY)
            Next

        End Sub

        ''' <summary>
        ''' TestTimeMin is rounded to two decimals when it is calculated, so these bounds are too.
        ''' </summary>
        Public Sub FindMaxMin_TestMin(ByRef m1 As Double, ByRef m2 As Double)

            For Each b As TriaxialInstrumentReading In Readings
                m2 = System.Math.Max(m2, b.TestTimeMin)
                m1 = System.Math.Min(m1, b.TestTimeMin)
            Next

        End Sub

    End Class

End Module
