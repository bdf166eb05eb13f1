' Loads calculation settings into a CalculationInputs instance from a list of XML nodes, matching
' each node's local name to one setting and copying the node's text into it. Names that are not
' recognised are skipped, and settings without a matching node keep the values they already had.
Imports System.Xml

Partial Module FemPileAnalysis
    Partial Public Class CalculationInputs

        ''' <summary>
        ''' The caller supplies the child nodes of the element that holds the settings; the list is
        ''' only read and is not changed. An empty list leaves every setting as it was.
        ''' </summary>
        Public Sub ReadXML(ByRef dg As XmlNodeList)
            ' Nodes are applied in list order, so if the same name appears twice, the later node's
            ' text replaces the earlier one.
            For Each N As XmlNode In dg
                ' Matching uses LocalName, so a namespace prefix on the element does not stop it
                ' from matching.
                Select Case N.LocalName
                    Case = "OverburdenMode"
                        ' Each setting receives the node's raw InnerText string, so any conversion
                        ' to the setting's declared type happens at assignment and can fail if the
                        ' text does not fit that type.
                        Me.OverburdenMode = N.InnerText
                    Case = "StrengthMode"
                        Me.StrengthMode = N.InnerText
                    Case = "RpFactorClays"
                        Me.RpFactorClays = N.InnerText
                    Case = "RpFactorSands"
                        Me.RpFactorSands = N.InnerText
                    Case = "RpFactorSilts"
                        Me.RpFactorSilts = N.InnerText
                    Case = "RpFactorIntermediateGEO"
                        Me.RpFactorIntermediateGEO = N.InnerText
                    Case = "FluidDensityFactor"
                        Me.FluidDensityFactor = N.InnerText
                    Case = "HeadPressure"
                        Me.HeadPressure = N.InnerText
                    Case = "FS"
                        Me.FS = N.InnerText
                    Case = "FracEquation"
                        Me.FracEquation = N.InnerText
                    Case = "ThrustCalcMode"
                        Me.ThrustCalcMode = N.InnerText
                    Case = "TopArchingMode"
                        Me.TopArchingMode = N.InnerText
                    Case = "PointMode"
                        Me.PointMode = N.InnerText
                    Case = "AdhesionMode"
                        Me.AdhesionMode = N.InnerText
                    Case = "AdhesionPercent"
                        Me.AdhesionPercent = N.InnerText
                    Case = "DeltaPercent"
                        Me.DeltaPercent = N.InnerText
                    Case = "FluidDragResistance"
                        Me.FluidDragResistance = N.InnerText
                    Case = "KineticDragCalculationMode"
                        Me.KineticDragCalculationMode = N.InnerText
                    Case = "FluidHydrokineticPressure"
                        Me.FluidHydrokineticPressure = N.InnerText
                    Case = "HydrokineticCalcMode"
                        Me.HydrokineticCalcMode = N.InnerText
                    Case = "PipePercentFilled"
                        Me.PipePercentFilled = N.InnerText
                    Case = "PipeWeightMethod"
                        Me.PipeWeightMethod = N.InnerText
                    Case = "PipeUpliftMethod"
                        Me.PipeUpliftMethod = N.InnerText
                    Case = "InstallationStressCalculation"
                        Me.InstallationStressCalculation = N.InnerText
                    Case = "SettlementMode"
                        Me.SettlementMode = N.InnerText
                    Case = "MudFlowRate"
                        Me.MudFlowRate = N.InnerText
                    Case = "FluidTemp"
                        ' The element name and the setting name differ here: "FluidTemp" in the
                        ' XML fills tFluid.
                        Me.tFluid = N.InnerText
                    Case = "FluidViscocity"
                        Me.FluidViscocity = N.InnerText
                    Case = "HDPE_PHIallow_Install"
                        Me.HDPE_PHIallow_Install = N.InnerText
                    Case = "HDPE_PHIallow_Operational"
                        Me.HDPE_PHIallow_Operational = N.InnerText
                    Case = "HDPE_InstallTimeHours"
                        Me.HDPE_InstallTimeHours = N.InnerText
                    Case = "HDPE_DesignLife"
                        Me.HDPE_DesignLife = N.InnerText
                    Case = "HDPE_PcFS_Install"
                        Me.HDPE_PcFS_Install = N.InnerText
                    Case = "HDPE_PcFS_Operation"
                        Me.HDPE_PcFS_Operation = N.InnerText
                    Case = "TemperatureCalc"
                        Me.TemperatureCalc = N.InnerText
                    Case = "InstallationTemperature"
                        Me.InstallationTemperature = N.InnerText
                    Case = "OperationalTemperature"
                        ' Any node whose name matches none of these cases, such as a comment or an
                        ' unknown element, falls through with no effect.
                        Me.OperationalTemperature = N.InnerText
                End Select

            Next

        End Sub

    End Class
End Module
