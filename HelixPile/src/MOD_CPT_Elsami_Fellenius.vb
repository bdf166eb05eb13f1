''' <summary>
''' Estimates pile shaft and toe resistance from CPT readings. A sleeve friction and cone resistance
''' pair is rescaled to the chart's units, then sorted into one of five soil profiles by a log-log
''' chart. That profile picks low, average and high coefficients, which PercentP blends into one
''' factor that multiplies qe to give unit shaft resistance. The depth overload also tapers friction
''' near the surface. Return_Qult scales averaged toe resistance by a coefficient and a diameter
''' reduction.
''' </summary>
Module MOD_CPT_Elsami_Fellenius
    Public Class CPT_Elsami_Fellenious_Method
        Public Const CPTprofiling_CollapsiveSoil As Integer = 1
        Public Const CPTprofiling_SoftClay_softSilt As Integer = 2
        Public Const CPTprofiling_SiltyClay_StiffClay As Integer = 3
        Public Const CPTprofiling_Clay_SiltySand_SandySilt As Integer = 4
        Public Const CPTprofiling_Sand_Gravel As Integer = 5
        ''' <summary>
        ''' The taper grows linearly over eight diameters: at Depth 4 with DiamL 1 the factor is 4/8
        ''' = 0.5, and from 8 diameters down it stays at 1.
        ''' </summary>
        Public Function Returnfs(ByRef fs As Double, ByRef qe As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentP As Double, ByRef Depth As Double, ByRef DiamL As Double) As Double
            'Capacity factor for deep artificial weathering zone

            Return Math.Min(Depth / (8 * DiamL), 1) * Returnfs(fs, qe, MyI, PercentP)

        End Function
        Public Function Returnfs(ByRef fs As Double, ByRef qe As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PercentP As Double) As Double

            Dim SoilProf As Integer = SoilProfile(fs, qe, MyI)
            Dim Cs_Val As Double = ReturnCsVal(SoilProf, PercentP)
            Return Cs_Val * qe

        End Function

        ''' <summary>
        ''' The coefficients are percentages and are passed in ascending order, low then average
        ''' then high. Profile 0 is treated like sand and gravel. Any other value leaves all three
        ''' coefficients at zero.
        ''' </summary>
        Public Function ReturnCsVal(ByRef SoilProf As Integer, ByRef PercentP As Double) As Double

            Dim ValB As Double
            Dim ValC As Double
            Dim ValA As Double
            Select Case SoilProf
                Case CPTprofiling_CollapsiveSoil
                    ValB = 7.37
                    ValA = 8.64
                    ValC = 8
                Case CPTprofiling_SoftClay_softSilt
                    ValB = 4.62
                    ValA = 5.56
                    ValC = 5
                Case CPTprofiling_SiltyClay_StiffClay
                    ValB = 2.06
                    ValA = 2.8
                    ValC = 2.5
                Case CPTprofiling_Clay_SiltySand_SandySilt
                    ValB = 0.87
                    ValA = 1.34
                    ValC = 1
                Case CPTprofiling_Sand_Gravel, 0
                    ValB = 0.34
                    ValA = 0.6
                    ValC = 0.4
            End Select
            Return MOD_Helical.ReturnValBetweenLowAveHigh(ValB, ValC, ValA, PercentP) / 100

        End Function

        ''' <summary>
        ''' ValA is never used, and the average value is passed again as the high one, so the
        ''' blended coefficient lies between 0.89 and 0.98.
        ''' </summary>
        Public Function Return_Qult(ByRef qEgeomAve As Double, ByRef PercentP As Double, ByRef DIAM As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim ValB As Double
            Dim ValC As Double
            Dim ValA As Double
            Dim LDredFact As Double = 1
            ValB = 0.89
            ValC = 0.98
            Dim DiamFeet As Double
            DiamFeet = DIAM * (MyI.ConvDX)
            ' A diameter of 2 ft gives a reduction of 1/2 = 0.5. Any diameter up to 1 ft is capped
            ' at 1.
            If MyI.UnitSystem > 1 Then DiamFeet = DiamFeet * 3.280839895013123
            LDredFact = Math.Min(1 / DiamFeet, 1)
            Return MOD_Helical.ReturnValBetweenLowAveHigh(ValB, ValC, ValC, PercentP) * LDredFact * qEgeomAve

        End Function

        Public Function SoilProfile(fs As Double, ByRef qe As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Integer
            Dim TempFs As Double = fs
            Dim Tempqe As Double = qe
            ' Rescaling by the SectionModulus ratio, plus the 0.001 factor on qe, brings both
            ' readings into the units the chart thresholds assume.
            If MyI.UnitSystem <> UnitConversions.UnitConversion.enumUnitSystem.SI Then
                TempFs = TempFs * (ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus / ModMain.UnitConvert(1).SectionModulus)
                Tempqe = Tempqe * 0.001 * (ModMain.UnitConvert(MyI.UnitSystem - 1).SectionModulus / ModMain.UnitConvert(1).SectionModulus)
            Else
                Tempqe *= 0.001
            End If
            SoilProfile = SoilProfiling(TempFs, Tempqe)
        End Function
        Private Function SoilProfiling(fs, qe) As Integer
            ' The first true test wins, so order matters. fs 10 with qe 0.5 is collapsive. fs 100
            ' with qe 20 gives 1.301 - 0.987 > 0, which is sand.
            If fs <= 19.904 And qe <= 1 Then
                Return CPTprofiling_CollapsiveSoil 'Collapsive artificial weathering zone
            ElseIf Math.Log10(qe) - 0.49358 * Math.Log10(fs) > 0 Then
                Return CPTprofiling_Sand_Gravel
            ElseIf Math.Log10(qe) - 0.456 * Math.Log10(fs) + 0.3879 > 0 Then
                Return CPTprofiling_Clay_SiltySand_SandySilt
            ElseIf Math.Log10(qe) - 0.2816 * Math.Log10(fs) + 0.3757 > 0 Then
                Return CPTprofiling_SiltyClay_StiffClay
            Else
                Return CPTprofiling_SoftClay_softSilt
            End If
        End Function

    End Class
End Module
