Partial Module CptAnalysis
    Partial Public Class CptSounding

        ''' <summary>
        ''' Set only when ProcessProperties converges, to the EndDepth of the last log point; also
        ''' written and read by ToString and FromString.
        ''' </summary>
        Public Test_Depth As Double
        ''' <summary>
        ''' In the log points' depth units. CalcWaterPress starts pore pressure below it, and a
        ''' negative value adds load on the first point in CalcTotalVerticalStress.
        ''' </summary>
        Public WaterDepth As Double

        'Total sample constants
        Public BearingCapacityFactor As Double

        'Actual sample data stored


        Public MaxConeResistance As Double
        ''' <summary>
        ''' Maxfs, MaxU, MinU and MaxConeResistance are refreshed at the end of every
        ''' ProcessProperties call. MaxConeResistance takes the largest Qt, not the largest
        ''' ConeResistance.
        ''' </summary>
        Public Maxfs As Double
        Public MaxU As Double
        ''' <summary>
        ''' ReturnMinu starts from 0, so MinU stays 0 unless some pore pressure is negative.
        ''' </summary>
        Public MinU As Double

        ''' <summary>
        ''' Only stored and restored by ToString and FromString in this code.
        ''' </summary>
        Public HasGeoReference As Boolean

        Public Const AngleScale As Integer = 10

#Region "CPT 2007 Data Set"

        ''' <summary>
        ''' Converts every log point from a header's units. tabdata(0) picks the depth code: "ksf"
        ''' gives 0, "TSF" gives 1, and anything else leaves 0. tabdata(1), (3) and (2) pick the
        ''' stress codes for ConeResistance, SleeveFriction and PoreWaterPressure, in that order.
        ''' Targets default to depth code 1 and stress code 3; UnitSystem 3 switches all targets to
        ''' 0, while 4 to 7 keep the defaults.
        ''' </summary>
        Private Sub HandleGregUnits(ByRef tabdata() As String, ByRef uset As ProjectInfoHelper.ProjectInfo2)

            Dim inputString As String = tabdata(0)
            Dim inputValues As Integer

            If inputString = "ksf" Then
                inputValues = 0
            ElseIf inputString = "TSF" Then
                inputValues = 1
            End If

            Dim inputqc As Integer = ReturnUnitStress(tabdata(1))
            Dim inputqt As Integer = ReturnUnitStress(tabdata(3))
            Dim inputfs As Integer = ReturnUnitStress(tabdata(2))

            Dim inputDepth As Integer = 1
            Dim outputqc As Integer = 3
            Dim outputfs As Integer = 3

            Select Case uset.UnitSystem

                Case 3
                    inputDepth = 0
                    outputqc = 0
                    outputfs = 0

                Case 4
                Case 5
                Case 6
                Case 7

            End Select

            ' SleeveFriction is converted to the same target code as ConeResistance.
            Dim outputqt As Integer = outputqc

            For i = 0 To Me.LogPoints.GetUpperBound(0)

                Me.LogPoints(i).StartDepth = ConvertLength(Me.LogPoints(i).StartDepth, inputValues, inputDepth)
                Me.LogPoints(i).EndDepth = ConvertLength(Me.LogPoints(i).EndDepth, inputValues, inputDepth)
                Me.LogPoints(i).Correlations.ConeResistance = ConvertPressure(Me.LogPoints(i).Correlations.ConeResistance, inputqc, outputqc)
                Me.LogPoints(i).Correlations.SleeveFriction = ConvertPressure(Me.LogPoints(i).Correlations.SleeveFriction, inputqt, outputqt)
                Me.LogPoints(i).Correlations.PoreWaterPressure = ConvertPressure(Me.LogPoints(i).Correlations.PoreWaterPressure, inputfs, outputfs)

            Next

        End Sub

        ''' <summary>
        ''' Strips slashes and spaces before matching, so "kg / cm2" becomes "kgcm2" and maps to 2.
        ''' Unrecognised text returns 1.
        ''' </summary>
        Private Function ReturnUnitStress(ByRef unitText As String) As Integer

            Dim inputString As String = unitText.Replace("/", "")
            inputString = inputString.Replace(" ", "")

            Dim inputValues As Integer = 1

            Select Case inputString

                Case "ksf", "KSF"
                    inputValues = 1
                Case "atm", "ATM"
                    inputValues = 3
                Case "kg/cm2", "kgcm2"
                    inputValues = 2
                Case "kPa", "KPA", "kpa"
                    inputValues = 0
                Case "psi", "PSI", "Psi"
                    inputValues = 4
                Case "psf", "PSF", "Psf"
                    inputValues = 6
                Case "tsf", "TSF", "Tsf"
                    inputValues = 5

            End Select

            Return inputValues

        End Function

        ''' <summary>
        ''' Matches after removing slashes and spaces. Only the listed spellings of meters give 0;
        ''' every other text, unknown text included, gives 1.
        ''' </summary>
        Private Function ReturnUnitLength(ByRef unitText As String) As Integer

            Dim inputString As String = unitText.Replace("/", "")
            inputString = inputString.Replace(" ", "")
            Dim inputValues As Integer = 1

            If inputString = "meters" OrElse inputString = "m" OrElse inputString = "Meters" OrElse inputString = "M" Then
                inputValues = 0
            ElseIf inputString = "feet" OrElse inputString = "ft" Then
                inputValues = 1
            End If

            Return inputValues

        End Function

        ''' <summary>
        ''' Reads a tab-separated table from an open file. Line one names the columns, line two
        ''' gives their units, and each further non-empty line becomes one log point. Column types
        ''' are 0 depth, 1 qc, 2 sleeve friction, 3 pore pressure and 4 qt; a header matching none
        ''' keeps 0, the same code as depth. After all rows are read, ConvertUnitsGeneralTab
        ''' converts the values in place.
        ''' </summary>
        Public Sub ImportGeneralTab(ByRef fileNumber As Integer, ByRef uset As ProjectInfoHelper.ProjectInfo2)

            Dim tstring As String = LineInput(fileNumber)

            Dim tabdata() As String = tstring.Split(Chr(9))
            Dim colsize As Integer = tabdata.GetUpperBound(0)
            Dim pqarr(colsize) As Integer
            Dim pqarr2(colsize) As Integer

            For i = 0 To colsize
                Dim cPt As String = tabdata(i).ToUpper
                Select Case cPt
                    Case "DEPTH"
                        pqarr(i) = 0
                    Case "CONE RESISTANCE, QC"
                        pqarr(i) = 1
                    Case "CORRECTED TOTAL CONE RESISTANCE, QT"
                        pqarr(i) = 4
                    Case "PORE WATER PRESSURE"
                        pqarr(i) = 3
                    Case "LOCAL SLEEVE FRICTION, FS", "SLEEVE FRICTION, FS", "LOCAL SLEEVE FRICTION"
                        pqarr(i) = 2
                End Select
            Next

            Dim tstring2 As String = LineInput(fileNumber)

            Dim tabdata2() As String = tstring2.Split(Chr(9))

            For i = 0 To colsize
                ' Depth columns use the length codes: 0 when the unit text starts with METERS,
                ' otherwise 1. Every other column goes through ReturnUnitStress.
                Select Case pqarr(i)
                    Case 0
                        If tabdata2(i).ToUpper.StartsWith("METERS") Then
                            pqarr2(i) = 0
                        Else
                            pqarr2(i) = 1
                        End If
                    Case Else
                        pqarr2(i) = ReturnUnitStress(tabdata2(i))
                End Select
            Next

            Dim lastIndex As Integer = -1

            Do Until EOF(fileNumber)

                Dim tln As String = LineInput(fileNumber)

                ' The line's length converts to Boolean, so only non-empty lines are processed and
                ' blank lines add nothing.
                If tln.Length Then
                    Dim tabdata3() As String = tln.Split(Chr(9))
                    AddCPTlogPoint()
                    lastIndex = Me.LogPoints.GetUpperBound(0)
                    ' Only rows with as many columns as the header are copied into the point at
                    ' the new upper bound. Other rows leave that point as AddCPTlogPoint gave it.
                    If tabdata3.GetUpperBound(0) = pqarr.GetUpperBound(0) Then
                        ReadTabFile(tabdata3, Me.LogPoints(lastIndex), pqarr)
                        If lastIndex > 0 Then
                            ' Each point starts where the previous one ends, so rows ending at 1.0
                            ' and 1.5 give a second point spanning 1.0 to 1.5. The first point
                            ' keeps the StartDepth that ReadTabFile gives it.
                            Me.LogPoints(lastIndex).StartDepth = Me.LogPoints(lastIndex - 1).EndDepth
                        End If
                    End If
                End If

            Loop

            ConvertUnitsGeneralTab(pqarr, pqarr2, uset)

        End Sub

        ''' <summary>
        ''' Converts each column's values from the unit read for that column to target codes chosen
        ''' from UnitSystem, as in HandleGregUnits. Type 1 writes Qt from the converted
        ''' ConeResistance, while type 4 converts ConeResistance in place.
        ''' </summary>
        Public Sub ConvertUnitsGeneralTab(ByRef colTypes() As Integer, ByRef colUnits() As Integer, ByRef uset As ProjectInfoHelper.ProjectInfo2)

            'input is whatever the table is imported as

            Dim LA As Integer = 1
            Dim qcA As Integer = 3
            Dim fsA As Integer = 3

            Select Case uset.UnitSystem

                Case 3
                    LA = 0
                    qcA = 0
                    fsA = 0

                Case 4
                Case 5
                Case 6
                Case 7

            End Select

            ' Sleeve friction goes to the same target code as cone resistance.
            Dim isonOcr As Integer = qcA

            For tU = 0 To colTypes.GetUpperBound(0)

                Select Case colTypes(tU)

                    ' A depth-type column converts both ends of every log point with that column's
                    ' length code.
                    Case 0
                        For cPT = 0 To Me.LogPoints.GetUpperBound(0)
                            Me.LogPoints(cPT).StartDepth = ConvertLength(Me.LogPoints(cPT).StartDepth, colUnits(tU), LA)
                            Me.LogPoints(cPT).EndDepth = ConvertLength(Me.LogPoints(cPT).EndDepth, colUnits(tU), LA)
                        Next
                    Case 1
                        For cPT = 0 To Me.LogPoints.GetUpperBound(0)
                            Me.LogPoints(cPT).Correlations.Qt = ConvertPressure(Me.LogPoints(cPT).Correlations.ConeResistance, colUnits(tU), qcA)
                        Next
                    Case 2
                        For cPT = 0 To Me.LogPoints.GetUpperBound(0)
                            Me.LogPoints(cPT).Correlations.SleeveFriction = ConvertPressure(Me.LogPoints(cPT).Correlations.SleeveFriction, colUnits(tU), isonOcr)
                        Next
                    Case 3
                        For cPT = 0 To Me.LogPoints.GetUpperBound(0)
                            Me.LogPoints(cPT).Correlations.PoreWaterPressure = ConvertPressure(Me.LogPoints(cPT).Correlations.PoreWaterPressure, colUnits(tU), fsA)
                        Next
                    Case 4
                        For cPT = 0 To Me.LogPoints.GetUpperBound(0)
                            Me.LogPoints(cPT).Correlations.ConeResistance = ConvertPressure(Me.LogPoints(cPT).Correlations.ConeResistance, colUnits(tU), qcA)
                        Next
                End Select

            Next

        End Sub

        ''' <summary>
        ''' Converts all log points using explicit codes: ilen for depths, iqc for Qt and
        ''' ConeResistance, iqt for SleeveFriction and ifs for PoreWaterPressure. Targets are chosen
        ''' from UnitSystem as in ConvertUnitsGeneralTab.
        ''' </summary>
        Public Sub ConvertUnitsFromImportToLocal(ByVal ilen As Integer,
                                                 ByVal iqc As Integer,
                                                 ByVal iqt As Integer,
                                                 ByVal ifs As Integer,
                                                 ByRef uset As ProjectInfoHelper.ProjectInfo2)

            'input is whatever the table is imported as

            Dim LA As Integer = 1
            Dim qcA As Integer = 3
            Dim fsA As Integer = 3

            Select Case uset.UnitSystem

                Case 3
                    LA = 0
                    qcA = 0
                    fsA = 0

                Case 4
                Case 5
                Case 6
                Case 7

            End Select

            Dim isonOcr As Integer = qcA

            For cPT = 0 To LogPoints.GetUpperBound(0)

                LogPoints(cPT).StartDepth = ConvertLength(LogPoints(cPT).StartDepth, ilen, LA)
                LogPoints(cPT).EndDepth = ConvertLength(LogPoints(cPT).EndDepth, ilen, LA)

                LogPoints(cPT).Correlations.Qt = ConvertPressure(LogPoints(cPT).Correlations.Qt, iqc, qcA)
                LogPoints(cPT).Correlations.ConeResistance = ConvertPressure(LogPoints(cPT).Correlations.ConeResistance, iqc, qcA)
                LogPoints(cPT).Correlations.SleeveFriction = ConvertPressure(LogPoints(cPT).Correlations.SleeveFriction, iqt, isonOcr)
                LogPoints(cPT).Correlations.PoreWaterPressure = ConvertPressure(LogPoints(cPT).Correlations.PoreWaterPressure, ifs, fsA)

            Next

        End Sub

        ''' <summary>
        ''' Scales by the from-factor over the to-factor, where code 0 has factor 1 and code 1 has
        ''' factor 0.3048. So 10 with codes 1 to 0 gives 3.048, and 3.048 with codes 0 to 1 gives 10
        ''' back.
        ''' </summary>
        Public Shared Function ConvertLength(ByVal value As Double, ByRef fromUnit As Integer, ByRef toUnit As Integer) As Double

            Dim ReturnVal As Double = value
            Dim iunitA As Double
            Dim iunitB As Double

            Select Case fromUnit

                Case 0
                    iunitA = 1
                Case 1
                    iunitA = 0.3048
            End Select

            Select Case toUnit

                Case 0
                    iunitB = 1
                Case 1
                    iunitB = 0.3048

            End Select

            ReturnVal *= iunitA / iunitB

            Return ReturnVal

        End Function

        ''' <summary>
        ''' Uses the same factor ratio as ConvertLength, with factors relative to code 0 for codes 0
        ''' to 4. So 2 with codes 3 to 0 gives 202.65, and 202.65 with codes 0 to 3 gives 2. An
        ''' unlisted code leaves its factor at 0, so an unlisted from-code yields 0.
        ''' </summary>
        Public Shared Function ConvertPressure(ByVal value As Double,
                                               ByRef fromUnit As Integer,
                                               ByRef toUnit As Integer) As Double

            Dim ReturnVal As Double = value
            Dim iunitA As Double
            Dim iunitB As Double

            Select Case fromUnit

                Case 0
                    iunitA = 1
                Case 2
                    iunitA = 98.0665
                Case 3
                    iunitA = 101.325
                Case 1
                    iunitA = 101325 / 2116.2
                Case 4
                    iunitA = 6.894757

            End Select

            Select Case toUnit

                Case 0
                    iunitB = 1
                Case 2
                    iunitB = 98.0665
                Case 3
                    iunitB = 101.325
                Case 1
                    iunitB = 101325 / 2116.2
                Case 4
                    iunitB = 6.894757

            End Select

            ReturnVal *= iunitA / iunitB

            Return ReturnVal

        End Function

#End Region

        ''' <summary>
        ''' Iterates only with at least two log points. It first sets every MeanGamma from Bulk,
        ''' computes pore pressure with Bulk passed as WT, and builds total and effective stress.
        ''' Each pass then reprocesses all points and rebuilds both stresses. Passes stop after 76,
        ''' or when the bottom SVt is close to the first estimate SvEnd, which is never updated;
        ''' only that second case sets Test_Depth. The maxima are refreshed even with fewer than two
        ''' points.
        ''' </summary>
        Public Sub ProcessProperties(ByRef uset As ProjectInfoHelper.ProjectInfo2, ByRef Bulk As Double)

            Dim SvStart As Double
            Dim SvEnd As Double
            Dim SvCheck As Double
            Dim SvTolerance As Double

            Dim InitalPlaceHolder As Integer
            Dim VertStressConvergeCount As Integer
            Dim vconvergeCrit As Double

            If LogPoints.GetUpperBound(0) >= 1 Then

                ' CalcTotalVerticalStress uses SvStart only for the extra load on the first point
                ' when WaterDepth is negative.
                SvStart = Bulk * uset.Gap
                vconvergeCrit = 0.01

                AssignInitalGammas(Bulk, 114.794)

                CalcWaterPress(Bulk, uset)
                CalcTotalVerticalStress(uset, SvStart)
                CalcEffectVerticalStress(uset)

                SvEnd = LogPoints(LogPoints.GetUpperBound(0)).SVt
                ' The tolerance is 1% of the first estimate, so an SvEnd of 4000 gives a tolerance
                ' of 40 for VAL_IsWithinTolerance.
                SvTolerance = SvEnd * vconvergeCrit
                VertStressConvergeCount = 76

                Do

                    InitalPlaceHolder = InitalPlaceHolder + 1
                    ProcessCPTpoints(uset, Bulk)
                    CalcTotalVerticalStress(uset, SvStart)
                    CalcEffectVerticalStress(uset)

                    SvCheck = LogPoints(LogPoints.GetUpperBound(0)).SVt

                    ' The pass cap is checked before the tolerance, so the 76th pass stops without
                    ' testing convergence and leaves Test_Depth as it was.
                    If InitalPlaceHolder >= VertStressConvergeCount Then
                        Exit Do
                    Else
                        If GeometryHelpers.VAL_IsWithinTolerance(SvEnd, SvCheck, SvTolerance) Then
                            Test_Depth = LogPoints(LogPoints.GetUpperBound(0)).EndDepth
                            Exit Do
                        End If
                    End If

                Loop

            End If

            Maxfs = ReturnMaxfs()
            MaxConeResistance = ReturnMaxqt()
            MaxU = ReturnMaxu()
            MinU = ReturnMinu()

        End Sub

        ''' <summary>
        ''' Accumulates downward: each point's SVt is the previous point's SVt plus its thickness
        ''' times MeanGamma times uset.Gap. With WaterDepth negative, the first point also gets
        ''' SvStart times WaterDepth's magnitude. Example: thickness 1, MeanGamma 2, Gap 1,
        ''' WaterDepth -3 and SvStart 0.5 give 2 + 1.5 = 3.5. Fewer than two points leaves SVt
        ''' untouched.
        ''' </summary>
        Public Sub CalcTotalVerticalStress(ByRef uset As ProjectInfoHelper.ProjectInfo2, ByVal SvStart As Double)

            'Resets Sv back to True Zero at ground surface

            If (LogPoints.GetUpperBound(0) >= 1) Then

                LogPoints(0).SVt = (LogPoints(0).EndDepth - LogPoints(0).StartDepth) * LogPoints(0).MeanGamma * uset.Gap

                If WaterDepth < 0.0 Then
                    LogPoints(0).SVt += SvStart * System.Math.Abs(WaterDepth)
                End If
                For i = 1 To LogPoints.GetUpperBound(0)
                    LogPoints(i).SVt = LogPoints(i - 1).SVt + (LogPoints(i).EndDepth - LogPoints(i).StartDepth) * LogPoints(i).MeanGamma * uset.Gap
                Next

            End If

        End Sub

        ''' <summary>
        ''' Points ending below WaterDepth get (WaterDepth - EndDepth) times WT times Gap, a
        ''' negative value: WaterDepth 2, EndDepth 5, WT 1 and Gap 1 give -3. Points at or above
        ''' WaterDepth get 0.
        ''' </summary>
        Public Sub CalcWaterPress(ByVal WT As Double,
                                  ByRef uset As ProjectInfoHelper.ProjectInfo2)

            If LogPoints.GetUpperBound(0) >= 0 Then

                For i = 0 To LogPoints.GetUpperBound(0)

                    If LogPoints(i).EndDepth > WaterDepth Then
                        LogPoints(i).Ustatic = (WaterDepth - LogPoints(i).EndDepth) * WT * uset.Gap
                    Else
                        LogPoints(i).Ustatic = 0.0
                    End If

                Next

            End If

        End Sub

        ''' <summary>
        ''' SVeffect is SVt minus Ustatic, so a Ustatic of -3 makes SVeffect 3 more than SVt. Like
        ''' CalcTotalVerticalStress, this needs at least two points.
        ''' </summary>
        Public Sub CalcEffectVerticalStress(ByRef uset As ProjectInfoHelper.ProjectInfo2)

            If LogPoints.GetUpperBound(0) >= 1 Then
                For i = 0 To LogPoints.GetUpperBound(0)
                    LogPoints(i).SVeffect = LogPoints(i).SVt - LogPoints(i).Ustatic
                Next
            End If

        End Sub

        ''' <summary>
        ''' Every point gets the same MeanGamma, AverageSoilBulk times GammaH2O. ProcessProperties
        ''' passes Bulk and 114.794, so a Bulk of 1.1 gives about 126.27.
        ''' </summary>
        Private Sub AssignInitalGammas(ByRef AverageSoilBulk As Double,
                                       ByRef GammaH2O As Double)

            Dim SoilBulk As Double = AverageSoilBulk * GammaH2O

            If LogPoints.GetUpperBound(0) >= 0 Then

                For i = 0 To LogPoints.GetUpperBound(0)

                    LogPoints(i).MeanGamma = SoilBulk

                Next

            End If

        End Sub

        ''' <summary>
        ''' An exception from one point is caught and ignored. That point keeps its earlier values,
        ''' and the remaining points are still processed.
        ''' </summary>
        Private Sub ProcessCPTpoints(ByRef uset As ProjectInfoHelper.ProjectInfo2, ByRef BulkGamma As Double)

            For i = 0 To LogPoints.GetUpperBound(0)
                Try
                    ProcessCPTpoint(LogPoints(i), uset, BulkGamma)
                Catch ex As Exception
                    i = i
                End Try
            Next

        End Sub

        ''' <summary>
        ''' Passes the point's own Correlations, SVeffect and SVt, plus the sounding's
        ''' BearingCapacityFactor, to the point's ProcessDataPoint.
        ''' </summary>
        Private Sub ProcessCPTpoint(ByRef cptPoint As SoilLayer2, ByRef uset As ProjectInfoHelper.ProjectInfo2, ByRef BulkGamma As Double)

            cptPoint.ProcessDataPoint(cptPoint.Correlations, cptPoint.SVeffect, cptPoint.SVt, uset, BulkGamma, BearingCapacityFactor)

        End Sub

        ''' <summary>
        ''' Starts at 0 and keeps the largest Qt, so all-negative values give 0. An empty LogPoints
        ''' array has upper bound -1 and also gives 0, while a Nothing LogPoints throws
        ''' NullReferenceException.
        ''' </summary>
        Public Function ReturnMaxqt() As Double

            Dim MaxQt As Double = 0.0

            If LogPoints.GetUpperBound(0) >= 0 Then

                For i = 0 To LogPoints.GetUpperBound(0)

                    MaxQt = Math.Max(MaxQt, LogPoints(i).Correlations.Qt)

                Next

            End If

            Return MaxQt

        End Function

        ''' <summary>
        ''' Same scan as ReturnMaxqt, over SleeveFriction.
        ''' </summary>
        Public Function ReturnMaxfs() As Double

            Dim maxFsValue As Double = 0.0

            If LogPoints.GetUpperBound(0) >= 0 Then

                For i = 0 To LogPoints.GetUpperBound(0)
                    maxFsValue = Math.Max(maxFsValue, LogPoints(i).Correlations.SleeveFriction)
                Next

            End If

            Return maxFsValue

        End Function

        ''' <summary>
        ''' Same scan as ReturnMaxqt, over PoreWaterPressure.
        ''' </summary>
        Public Function ReturnMaxu() As Double

            Dim maxUValue As Double = 0.0

            If LogPoints.GetUpperBound(0) >= 0 Then

                For i = 0 To LogPoints.GetUpperBound(0)

                    maxUValue = Math.Max(maxUValue, LogPoints(i).Correlations.PoreWaterPressure)

                Next

            End If

            Return maxUValue

        End Function

        ''' <summary>
        ''' Starts at 0 and keeps the smallest value, so it returns 0 unless some pore pressure is
        ''' negative; values -12 and -5 give -12.
        ''' </summary>
        Public Function ReturnMinu() As Double

            Dim minUValue As Double = 0.0

            If LogPoints.GetUpperBound(0) >= 0 Then

                For i = 0 To LogPoints.GetUpperBound(0)

                    minUValue = Math.Min(minUValue, LogPoints(i).Correlations.PoreWaterPressure)

                Next

            End If

            Return minUValue

        End Function

        ''' <summary>
        ''' Fills a bar starting at CustomPosition.X, XScale times SBTn wide, spanning StartDepth to
        ''' EndDepth vertically. Each y is HCorrectPic plus (SoilObj.Top - (Ystart - depth)) times
        ''' ScalePixelsPerFeet. With XScale 290/9, SBTn 3 gives a bar about 96.7 pixels wide.
        ''' </summary>
        Private Sub DrawCPTpoint_SBTn(ByRef CPTobj As SoilLayer2,
                                ByRef G As System.Drawing.Graphics,
                                ByRef pt As GraphDrawing2.GraphSettings,
                                ByRef FeetToPixels As Integer,
                                ByRef HCorrectPic As Integer,
                                ByRef SoilObj As ProjectInfoHelper.ProjectInfo2,
                                ByRef ScalePixelsPerFeet As Double,
                                ByRef Ystart As Double)

            Dim s1 As New System.Drawing.Drawing2D.GraphicsPath

            Dim SoilU As System.Drawing.SolidBrush
            Dim c1 As System.Drawing.Color

            Dim X0 As Integer
            Dim Y0 As Integer
            Dim X1 As Integer
            Dim Y1 As Integer

            c1 = CPTobj.ReturnColorBasedOnSBTn(CPTobj.SBTn)
            SoilU = New System.Drawing.SolidBrush(c1)

            X0 = pt.CustomPosition.X
            X1 = X0 + pt.XScale * CPTobj.SBTn
            Y0 = HCorrectPic + (SoilObj.Top - (Ystart - CPTobj.StartDepth)) * ScalePixelsPerFeet
            Y1 = HCorrectPic + (SoilObj.Top - (Ystart - CPTobj.EndDepth)) * ScalePixelsPerFeet

            s1.AddLine(X0, Y0, X1, Y0)
            s1.AddLine(X1, Y0, X1, Y1)
            s1.AddLine(X1, Y1, X0, Y1)
            s1.CloseFigure()

            G.FillPath(SoilU, s1)

        End Sub
        ''' <summary>
        ''' Draws the same bar as DrawCPTpoint_SBTn, but places depths against the graph's Ymax in
        ''' place of the soil top.
        ''' </summary>
        Private Sub DrawCPTpoint_SBTnBase(ByRef CPTobj As SoilLayer2,
                                ByRef G As System.Drawing.Graphics,
                                ByRef pt As GraphDrawing2.GraphSettings,
                                ByRef FeetToPixels As Integer,
                                ByRef HCorrectPic As Integer,
                                ByRef ScalePixelsPerFeet As Double,
                                ByRef Ystart As Double)

            Dim s1 As New System.Drawing.Drawing2D.GraphicsPath

            Dim SoilU As System.Drawing.SolidBrush
            Dim c1 As System.Drawing.Color

            Dim X0 As Integer
            Dim Y0 As Integer
            Dim X1 As Integer
            Dim Y1 As Integer

            c1 = CPTobj.ReturnColorBasedOnSBTn(CPTobj.SBTn)
            SoilU = New System.Drawing.SolidBrush(c1)

            X0 = pt.CustomPosition.X
            X1 = X0 + pt.XScale * CPTobj.SBTn
            Y0 = HCorrectPic + (pt.Ymax - (Ystart - CPTobj.StartDepth)) * ScalePixelsPerFeet
            Y1 = HCorrectPic + (pt.Ymax - (Ystart - CPTobj.EndDepth)) * ScalePixelsPerFeet

            s1.AddLine(X0, Y0, X1, Y0)
            s1.AddLine(X1, Y0, X1, Y1)
            s1.AddLine(X1, Y1, X0, Y1)
            s1.CloseFigure()

            G.FillPath(SoilU, s1)

        End Sub

        ''' <summary>
        ''' Draws the SBTn zone of each log point as a bar (zones 1 to 9 across the graph width), beside the section at XOffset.
        ''' </summary>
        Public Sub DrawSBTNgraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef XOffset As Integer)
            ' Any error ends the drawing silently at L0 and keeps whatever was already drawn.
            On Error GoTo L0
            ' The axis runs from 0 to 9, one unit per SBTn zone, across 290 pixels.
            Dim MyGSS As GraphDrawing2.GraphSettings = CPTGraphSettings(MyInfo, SCLy, Ymax, Xo, Yo, MyGS, DS, XOffset, 9, 0, "SBTn")
            DrawXAxis(g, MyGSS.CustomPosition.X, MyGSS.CustomPosition.Y - 40, MyGSS, MyFontTitle, MyFont)
            For i = 0 To LogPoints.GetUpperBound(0)
                ' Points with SBTn 0 or below are skipped. Yo is passed as the vertical offset,
                ' SCLy as pixels per depth unit and Ymax as the reference depth.
                If LogPoints(i).SBTn > 0 Then DrawCPTpoint_SBTn(LogPoints(i), g, MyGSS, 0, Yo, MyInfo, SCLy, Ymax)
            Next
L0:
        End Sub

        ''' <summary>
        ''' Draws the cone resistance qt of the log points against depth.
        ''' </summary>
        Public Sub Draw_qtgraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef XOffset As Integer)
            ' SX holds one value per log point, in log point order, because DrawCPTvalueGraph
            ' pairs SX(i) with LogPoints(i).
            Dim SX(LogPoints.GetUpperBound(0)) As Double
            For i = 0 To LogPoints.GetUpperBound(0)
                SX(i) = LogPoints(i).Correlations.Qt
            Next
            ' The axis maximum comes from ReturnMaxqt and the minimum is 0.
            DrawCPTvalueGraph(g, MyInfo, SCLy, Ymax, Xo, Yo, MyFontTitle, MyFont, MyGS, DS, XOffset, SX, ReturnMaxqt(), 0, "qt")
        End Sub

        ''' <summary>
        ''' Draws the sleeve friction fs of the log points against depth.
        ''' </summary>
        Public Sub Draw_fsgraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef XOffset As Integer)
            Dim SX(LogPoints.GetUpperBound(0)) As Double
            For i = 0 To LogPoints.GetUpperBound(0)
                SX(i) = LogPoints(i).Correlations.SleeveFriction
            Next
            ' The axis maximum comes from ReturnMaxfs and the minimum is 0.
            DrawCPTvalueGraph(g, MyInfo, SCLy, Ymax, Xo, Yo, MyFontTitle, MyFont, MyGS, DS, XOffset, SX, ReturnMaxfs(), 0, "fs")
        End Sub

        ''' <summary>
        ''' Draws the pore pressure u2 of the log points against depth (negative values included).
        ''' </summary>
        Public Sub Draw_u2graph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyWidth As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByRef XOffset As Integer)
            Dim SX(LogPoints.GetUpperBound(0)) As Double
            For i = 0 To LogPoints.GetUpperBound(0)
                SX(i) = LogPoints(i).Correlations.PoreWaterPressure
            Next
            ' ReturnMinu supplies the minimum, which DrawCPTvalueGraph rounds down to a multiple
            ' of 10 when it is negative.
            DrawCPTvalueGraph(g, MyInfo, SCLy, Ymax, Xo, Yo, MyFontTitle, MyFont, MyGS, DS, XOffset, SX, ReturnMaxu(), ReturnMinu(), "u2")
        End Sub

        ' Axis settings of one CPT graph, placed as the SPT graph is and moved right by XOffset (the caller steps it 290 + 44 per graph).
        Private Function CPTGraphSettings(ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByVal XOffset As Integer, ByVal Xmax As Double, ByVal Xmin As Double, ByVal XLabel As String) As GraphDrawing2.GraphSettings
            ' Declared without New, so GraphSettings is a structure and every call returns an
            ' independent copy.
            Dim MyGSS As GraphDrawing2.GraphSettings
            MyGSS.Xmax = Xmax
            MyGSS.Xmin = Xmin
            MyGSS.FramePen = New Pen(System.Drawing.Color.Black)
            MyGSS.MinorGridPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.ZeroLinePen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.MajorGridPen = New Pen(System.Drawing.Color.LightGray)
            MyGSS.TickPen = New Pen(System.Drawing.Color.DarkGray)
            MyGSS.ShowLegend = True
            MyGSS.ShowPoints = True
            MyGSS.Enabled = True
            MyGSS.ShowFill = True
            MyGSS.ShowBorder = True
            MyGSS.AbsoluteLabels = True
            MyGSS.DrawCurve = True
            MyGSS.XLabel = XLabel
            MyGSS.YScale = SCLy
            MyGSS.Ymax = MyGS.Ymax
            MyGSS.Ymin = MyGS.Ymin
            MyGSS.HasCustomPosition = True
            ' X starts 100 pixels right of the section's left edge as scaled by MyGS, plus
            ' XOffset. Y aligns the graph top with MyInfo.Top measured against Ymax.
            MyGSS.CustomPosition.X = Xo + (DS.ProjectInfo.Left - MyGS.Xmin) * MyGS.XScale + 100 + XOffset
            MyGSS.CustomPosition.Y = Yo + (MyInfo.Top - Ymax) * SCLy
            ' The full range always spans 290 pixels, so Xmax 50 and Xmin 0 give 5.8 pixels per
            ' unit.
            MyGSS.XScale = 290 / (MyGSS.Xmax - MyGSS.Xmin)
            Return MyGSS
        End Function

        ' One CPT value against depth (the depth of a log point is its EndDepth), drawn as DrawSPTgraph draws the SPT values.
        Private Sub DrawCPTvalueGraph(ByRef g As Graphics, ByRef MyInfo As ProjectInfoHelper.ProjectInfo2, ByRef SCLy As Double, ByRef Ymax As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyFontTitle As Font, ByRef MyFont As Font, ByRef MyGS As GraphDrawing2.GraphSettings, ByRef DS As SummaryTableBuilder.DesignSection, ByVal XOffset As Integer, ByRef SX() As Double, ByVal Xmax As Double, ByVal Xmin As Double, ByVal XLabel As String)
            ' Any error stops the graph silently at L0.
            On Error GoTo L0
            ' The axis ends at the next multiple of 10 above the largest value, as the SPT graph does.
            Xmax = Int(Xmax / 10) * 10 + 10
            ' Int floors, so a maximum of 47 gives 50 and exactly 50 gives 60. A negative minimum
            ' is pushed away from zero the same way, -23 giving -30, while a minimum of 0 or more
            ' is kept.
            If Xmin < 0 Then Xmin = -(Int(-Xmin / 10) * 10 + 10)
            Dim MyGSS As GraphDrawing2.GraphSettings = CPTGraphSettings(MyInfo, SCLy, Ymax, Xo, Yo, MyGS, DS, XOffset, Xmax, Xmin, XLabel)
            Dim Xtemp As Integer = MyGSS.CustomPosition.X
            DrawXAxis(g, Xtemp, MyGSS.CustomPosition.Y - 40, MyGSS, MyFontTitle, MyFont)
            Dim SY(SX.GetUpperBound(0)) As Double
            For i = 0 To SX.GetUpperBound(0)
                ' Depth is measured down from Ymax, so EndDepth 3 with Ymax 10 plots at 7. SY
                ' reads LogPoints by SX's indices, so SX must not be longer than LogPoints.
                SY(i) = Ymax - LogPoints(i).EndDepth
            Next
            Draw_NewSingleArrayGraph(g, SX, SY, 1, MyGSS, DrawResultsSettings(35), MyGSS.XScale, Xtemp, Xo, Yo, False, "", 0, Brushes.LightBlue, False, MyGSS, 2, MyFont)
L0:
        End Sub

        ''' <summary>
        ''' Writes the sounding (its header values, then the number of log points and each log point) for FromString to read back.
        ''' </summary>
        Public Overloads Function ToString(ByRef Separator As String, ByRef Version As Double) As String
            ' Writes the header fields in a fixed order, each followed by Separator. Then comes
            ' the log point upper bound, -1 when LogPoints is Nothing, then each log point's own
            ' ToString. The result is built by assigning to the function name, and FromString must
            ' read in exactly this order.
            ToString = Name & Separator
            ToString = ToString & Number_of_Samples & Separator
            ToString = ToString & Units & Separator
            ToString = ToString & alpha & Separator
            ToString = ToString & CoordinateX & Separator
            ToString = ToString & CoordinateY & Separator
            ToString = ToString & CoordinateZ & Separator
            ToString = ToString & Latitude & Separator
            ToString = ToString & Longitude & Separator
            ToString = ToString & ExplorationTypeCPT & Separator
            ToString = ToString & Test_Depth & Separator
            ToString = ToString & WaterDepth & Separator
            ToString = ToString & BearingCapacityFactor & Separator
            ToString = ToString & MaxConeResistance & Separator
            ToString = ToString & Maxfs & Separator
            ToString = ToString & MaxU & Separator
            ToString = ToString & MinU & Separator
            ToString = ToString & HasGeoReference & Separator
            Dim n As Integer = -1
            If LogPoints IsNot Nothing Then n = LogPoints.GetUpperBound(0)
            ToString = ToString & n & Separator
            For i = 0 To n
                ToString = ToString & LogPoints(i).ToString(Separator, Version)
            Next
        End Function

        ''' <summary>
        ''' Reads a sounding as ToString writes it.
        ''' </summary>
        Public Sub FromString(ByRef Text As String, ByRef Position As Integer, ByRef Separator As String, ByRef Version As Double)
            ' Each field is assigned from GetTextToCharNew's result by implicit conversion to the
            ' field's type, in the order ToString wrote the fields.
            Name = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Number_of_Samples = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Units = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            alpha = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            CoordinateX = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            CoordinateY = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            CoordinateZ = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Latitude = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Longitude = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            ExplorationTypeCPT = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Test_Depth = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            WaterDepth = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            BearingCapacityFactor = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MaxConeResistance = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Maxfs = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MaxU = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            MinU = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            HasGeoReference = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            Dim n As Integer = UnitConversions.GetTextToCharNew(Text, Position, Separator)
            ' A negative count sets LogPoints to Nothing. The other methods here call
            ' LogPoints.GetUpperBound without a Nothing check, so they then throw
            ' NullReferenceException.
            If n < 0 Then
                LogPoints = Nothing
                Exit Sub
            End If
            ' Version is passed unchanged to each new SoilLayer2's FromString.
            ReDim LogPoints(n)
            For i = 0 To n
                LogPoints(i) = New SoilLayer2
                LogPoints(i).FromString(Text, Position, Separator, Version)
            Next
        End Sub

        ''' <summary>
        ''' Needs at least two log points. Returns the first point whose StartDepth-to-EndDepth
        ''' range contains depth, both ends inclusive, so with points 0–1 and 1–2, depth 1 gives
        ''' index 0. If that point's SBTn is 0 or below, the search stops and returns -1 rather than
        ''' trying later points.
        ''' </summary>
        Public Function FindIndexAtDepth(ByRef depth As Double) As Integer

            Dim returnVal As Integer = -1

            If LogPoints.GetUpperBound(0) >= 1 Then
                For i = 0 To LogPoints.GetUpperBound(0)
                    If (depth >= LogPoints(i).StartDepth) = True And (depth <= LogPoints(i).EndDepth) = True Then
                        If LogPoints(i).SBTn <= 0 Then
                            Exit For
                        Else
                            returnVal = i
                            Exit For
                        End If
                    End If
                Next
            End If

            Return returnVal

        End Function

        ''' <summary>
        ''' qC is set to -1 before the lookup. When no usable point covers aTDepth, SoilObj keeps qC
        ''' -1 and the result is False. Otherwise the point's AdjustSoilProp adjusts SoilObj with
        ''' the three flags and the result is True.
        ''' </summary>
        Public Function AdjustSoilAtDepth(ByRef SoilObj As EarthPressure.SoilLayer2,
                                            ByRef aTDepth As Double,
                                            ByRef uset As ProjectInfoHelper.ProjectInfo2,
                                            Optional ByVal forSvOnly As Boolean = False,
                                            Optional ByVal forLocalFsOnly As Boolean = True,
                                            Optional ByVal forTipOnly As Boolean = True) As Boolean

            Dim ReturnVal As Boolean = True

            SoilObj.qC = -1.0
            Dim i As Integer = FindIndexAtDepth(aTDepth)

            If i < 0 Then
                ReturnVal = False
            Else
                LogPoints(i).AdjustSoilProp(SoilObj, uset, forSvOnly, forLocalFsOnly, forTipOnly)
            End If

            Return ReturnVal

        End Function

    End Class

End Module
