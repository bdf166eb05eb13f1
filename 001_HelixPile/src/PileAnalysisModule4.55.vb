Partial Friend Module PileAnalysisModule4
    Partial Public Class PileAnalyzer
        ' The installation torque over the settings' depth range, as PileAnalysisCalculator holds it (issue 7)
        Sub CalculateInstallationTorqueDepthAnalysis(ByRef DS As SummaryTableBuilder.DesignSection, ByVal tempsoils As List(Of EarthPressure.SoilLayer2), ByRef SP As MOD_Helical.Helical_Pile,
                                                     ByRef HA As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef RES As MOD_HelicalPileResults.HelicalPileResults,
                                                     ByRef OptionLimitSVEtoTopOfPile As Boolean, ByRef P3 As CountryLookup.ProjectModel, ByRef MyTrapLoads As SummaryTableBuilder.LoadCalculator)
            Dim lastDepth As Double
            Dim torqueAtDepth As Double
            ' TorqueIsCalculated is cleared before anything can fail, so an error jumping to
            ' errHandler leaves it False.
            On Error GoTo errHandler
            RES.TorqueIsCalculated = False
            Dim DSTEP As Double = HA.DeltaDepth
            Dim depMAX As Double
            If HA.PerformDepthAnalysis Then
                depMAX = HA.MaxDepth
            Else
                ' Without depth analysis, the torque sweep only runs to the current pile
                ' bottom.
                depMAX = SP.Lfix + SP.Lfree
            End If
            Call CalculateInstallationTorqueDepthAnalysis(DS, tempsoils, SP, depMAX, DSTEP, HA, RES, OptionLimitSVEtoTopOfPile, P3, MyTrapLoads)
            RES.TorqueRequired = 0
            If HA.PerformDepthAnalysis Then
                lastDepth = SP.Lfree + SP.Lfix
                ' Torque is read from the curve at the current pile bottom. If the lookup
                ' fails, TorqueRequired stays 0 and the flag is dropped below.
                If Find_VALatX(RES.Ztorque, RES.TtorqueCalc, lastDepth, torqueAtDepth, 0) Then
                    RES.TorqueRequired = torqueAtDepth
                End If
            Else
                Dim imx As Integer
                imx = RES.TtorqueCalc.GetUpperBound(0)
                ' Without depth analysis, the deepest computed torque is used.
                RES.TorqueRequired = RES.TtorqueCalc(imx)
            End If
            RES.TorqueIsCalculated = True
            ' A zero or negative torque is reported as not calculated.
            If RES.TorqueRequired <= 0 Then RES.TorqueIsCalculated = False
            Exit Sub
errHandler:
        End Sub
    End Class
End Module
