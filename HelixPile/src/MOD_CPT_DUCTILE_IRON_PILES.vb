Option Explicit On

Imports System.Math

Module MOD_CPT_DUCTILE_IRON_PILES
    ''' <summary>
    ''' Ductile iron pile side friction and base resistance from cone resistance. SOIL_TYPE 1 takes
    ''' the cohesive formula and any other value the granular one. Results come back in the
    ''' project's unit system.
    ''' </summary>
    Public Class CPT_DIP_TRM_Piles
        Public Sub New()

        End Sub

        ''' <summary>
        ''' Side friction entry point. The table factors are read at a percent, and the result is
        ''' then worked out from qc (and overburden for cohesive soil).
        ''' </summary>
        Public Function Returnfs(ByRef SOIL_TYPE As Integer, ByRef qC As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentP As Double, ByRef Depth As Double, ByRef svo As Double) As Double

            If SOIL_TYPE = 1 Then
                'COHESIVE Conditions
                'use table 4.6.14.1 from TRM Manual.  use up to 6000 kPa

                Dim Low As Double = 8
                Dim Ave As Double = 7
                Dim High As Double = 6

                ' Percent is held to 10-90 before the lookup, so values outside that range give
                ' the same factor as the nearer end.
                Dim Curpercent As Double = System.Math.Max(PercentP, 10)
                Curpercent = System.Math.Min(Curpercent, 90)

                Dim curvalue As Double = ReturnValBetweenLowAveHigh(High, Ave, Low, Curpercent)

                Return ReturnQsiCohesive(svo, qC, MyI, curvalue)
            Else
                'NONCOHESIVE CONDITIONS
                'Use table 4.6 of TRM Manual.  Use up to 25000 kpa
                Dim Low As Double = 70
                Dim Ave As Double = 60
                Dim High As Double = 50

                Dim Curpercent As Double = System.Math.Max(PercentP, 10)
                Curpercent = System.Math.Min(Curpercent, 90)

                Dim curvalue As Double = ReturnValBetweenLowAveHigh(High, Ave, Low, Curpercent)

                Return ReturnQsiNonCohesive(qC, MyI, curvalue)

            End If

        End Function

        Public Function ReturnQsiCohesive(ByRef svo As Double, ByRef qC As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef cFactor As Double) As Double

            'PER TRM Manual, eq 4.6.14.4

            'qsi <= 120 kpa  qsi = Cf * Sqrt (50 * Qci - sv0/20)
            'qci <1 return qsi = 0
            'if qci > 6 use 6

            Dim OverBurden As Double = svo
            ' Local copies keep the unit conversion below from changing the caller's ByRef
            ' arguments.
            Dim lqC As Double = qC




            ' The formula takes qc in MPa and overburden in unit system 2 stress. In other systems
            ' both are scaled to system 2 first; in system 2 the overburden is used as given.
            If MyI.UnitSystem = 2 Then
                'qc is already in kPa, no adjustment is needed for qc or the overburden
                'in metric.  convert qc to MPa

                lqC *= 0.001
            Else
                'qc is in SI, need to convert to metric and convert to MPa
                Dim conv = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)

                OverBurden *= conv
                lqC *= conv 'convert qc to kPa
                lqC *= 0.001
            End If


            ' Below 1 MPa no friction is credited. Above 6 MPa qc is capped, so the result stops
            ' growing past that.
            If lqC < 1 Then
                Return 0
            End If

            ' Example in system 2 with cFactor 7, qc 3000 kPa and overburden 100: 7 * Sqrt(50*3 -
            ' 100/20) = 7 * Sqrt(145), about 84.3. Math.Sqrt yields NaN when OverBurden/20 is
            ' larger than 50 times lqC.
            If lqC > 6 Then lqC = 6

            'formula given on page 204 of FHWA-HIF-09-022
            Dim reduced As Double = cFactor * Sqrt(50 * lqC - OverBurden / 20)


            ' The result goes back to the caller's system with the reverse stress converter.
            If MyI.UnitSystem <> 2 Then
                'convert back if needed
                Dim conv = ModMain.DetermineUnitConvertorStress(2, MyI.UnitSystem)
                reduced *= conv
            End If

            Return reduced



        End Function

        ''' <summary>
        ''' Every caller shown passes PercFromLow already held to 10-90, so Curvalue runs from -40 to
        ''' 40. 40 is the span each branch divides by.
        ''' </summary>
        Public Function ReturnValBetweenLowAveHigh(ByRef Qlow As Double, ByRef Qave As Double, ByRef Qhigh As Double, ByVal PercFromLow As Double) As Double

            'we need to map  a percent from 0 -100 to a percent 10 to 90 (changes per spt)
            'and create 3 separate lines.
            '10 to 50 is a b1
            '50 to 90 is b2
            'the returned values should be based on a 50% value of qsi  (the average
            'so 10 percent would be the average value minus (ave -low)
            '90 percent is average plus (high - ave)
            'with that 40% value from base 50% we can interpolate to find the percent value
            '50 percent is simply the average
            Dim Curvalue As Double = PercFromLow - 50
            'so the 10 to 90 maps from -40 to 40 around the average.
            'interpolate from Vavg to Vhigh for the high end or from Qavg to Qlow
            If Curvalue <= 0 Then
                'we are between vavg and vlow
                '50 is from 50 to 10
                Return Qave + (Qave - Qlow) * Curvalue / 40
            Else
                'we are between vavg and vhigh
                '50 is from 50 to 90 or 40 units from the base
                Return Qave + (Qhigh - Qave) * Curvalue / 40
            End If

        End Function

        Public Function ReturnQsiNonCohesive(ByRef qC As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef cFactor As Double) As Double
            'FHWA-HIF-09-022, pg 207 describes how to do this

            ', Qsi = CF * sqrt$(Qci), where qsi <= 160 kpa  and qci --> note qci > 25000 us 25000
            'the sqrt needs units of kpa

            'need to get qc in kpa first.  
            Dim lqC As Double = qC

            ' lqC ends in MPa, and the 5 and 25 bounds below are MPa.
            If MyI.UnitSystem = 2 Then
                'qc already in KPa
                lqC *= 0.001


            Else
                'qc is in SI, need to convert to metric 
                Dim conv = ModMain.DetermineUnitConvertorStress(MyI.UnitSystem, 2)
                lqC *= conv
                lqC *= 0.001 'convert to kPA
            End If


            ' Under 5 MPa no friction is credited and above 25 MPa qc is capped. Example: qc 16000
            ' kPa is 16 MPa, Sqrt gives 4, and cFactor 60 makes 240 in system 2 units.
            If lqC < 5 Then Return 0
            If lqC > 25 Then lqC = 25

            'on page 207, notes qc values in kPa

            Dim Reduced As Double = cFactor * System.Math.Sqrt(lqC)


            If MyI.UnitSystem <> 2 Then
                'convert back if needed
                Dim conv As Double = ModMain.DetermineUnitConvertorStress(2, MyI.UnitSystem)
                Reduced *= conv
            End If


            Return Reduced
        End Function

        ''' <summary>
        ''' Base resistance entry point. It uses the same percent handling as Returnfs, with the
        ''' base resistance table factors.
        ''' </summary>
        Public Function Return_Qult(ByRef SOIL_TYPE As Integer, ByRef qC As Double,
                         ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentP As Double, ByRef Depth As Double,
                         ByRef svo As Double) As Double


            If SOIL_TYPE = 1 Then
                'COHESIVE Conditions
                'use table 4.6.14.2 from TRM Manual.  use up to 6000 kPa

                Dim Low As Double = 179
                Dim Ave As Double = 154
                Dim High As Double = 129

                Dim Curpercent As Double = System.Math.Max(PercentP, 10)
                Curpercent = System.Math.Min(Curpercent, 90)

                Dim curvalue As Double = ReturnValBetweenLowAveHigh(High, Ave, Low, Curpercent)

                Return ReturnQbCohesive(svo, qC, MyI, curvalue)
            Else
                'NONCOHESIVE CONDITIONS
                'Use table 4.6.14.2 of TRM Manual.  Use up to 25000 kpa
                Dim Low As Double = 1653
                Dim Ave As Double = 1425
                Dim High As Double = 1197

                Dim Curpercent As Double = System.Math.Max(PercentP, 10)
                Curpercent = System.Math.Min(Curpercent, 90)

                Dim curvalue As Double = ReturnValBetweenLowAveHigh(High, Ave, Low, Curpercent)

                Return ReturnQbiNonCohesive(qC, MyI, curvalue)

            End If

        End Function


        ''' <summary>
        ''' Shares the cohesive side friction routine, so the same 1-6 MPa qc limits, overburden
        ''' term and unit handling apply.
        ''' </summary>
        Public Function ReturnQbCohesive(ByRef svo As Double, ByRef qC As Double,
                             ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef cFactor As Double) As Double
            'FHWA-HIF-09-022.pdf, pg 203 eq 137, this is identical in form to qsi, as given:
            'hence our procedure will be the same
            Return ReturnQsiCohesive(svo, qC, MyI, cFactor)

        End Function

        ''' <summary>
        ''' Shares the granular side friction routine, so the same 5-25 MPa qc limits and unit
        ''' handling apply.
        ''' </summary>
        Public Function ReturnQbiNonCohesive(ByRef qC As Double,
                                            ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef cFactor As Double) As Double
            'FHWA-HIF-09-022, pg 207 describes how to do this

            ', Qsi = CF * sqrt$(Qci), where qsi <= 160 kpa  and qci --> note qci > 25000 us 25000
            'the sqrt needs units of kpa


            Return ReturnQsiNonCohesive(qC, MyI, cFactor)

        End Function
    End Class

End Module
