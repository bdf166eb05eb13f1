''' <summary>
''' The cost statics of the program; here the excavation quantities and costs of a tunnel station
''' (TunnelCostLibrary.AddExcavationVolumes). Partial: the plan drawing reads its current costs from the
''' same class (CostStatics.Current).
''' </summary>
Partial Class CostStatics

    Friend Class CostCalculator

        ''' <summary>
        ''' The thickness of rock that an excavation from topEL down to bottomEL passes through in the
        ''' boring: the rock layers (a soil of the rock type, as CostReports.A_Rock finds them), each from
        ''' its EL to the next layer's EL, the last one down to bottomEL. The caller takes it off the
        ''' station's depth to leave the soil part. The perimeter of the station does not enter it.
        ''' </summary>
        Public Function VOL_RockUser(ByRef boring As BoringHelpers.Boring, ByVal topEL As Double, ByVal bottomEL As Double,
                                     ByVal perimeter As Double, ByRef project As CountryLookup.ProjectModel) As Double
            Dim thickness As Double = 0.0
            Dim n As Integer = boring.Nlayers()
            For i As Integer = 1 To n
                If project.Sleeves(boring.Layers(i).SoilTypeIndex).SoilType <> BinaryResources.GetInt(16) Then Continue For
                Dim layerTop As Double = boring.Layers(i).EL
                Dim layerBottom As Double = bottomEL
                If i < n Then layerBottom = boring.Layers(i + 1).EL
                thickness += Math.Max(0.0, Math.Min(topEL, layerTop) - Math.Max(bottomEL, layerBottom))
            Next
            Return thickness
        End Function

        ''' <summary>
        ''' The station's excavation costs from the quantities the caller has put in the result
        ''' (compaction grout Factor94, used compaction grout Factor95, soil Factor93, rock Factor96,
        ''' excavated total Factor98), as the excavation's stage costs are worked out
        ''' (CostReports.COST_ExcavationAddToStageCost, its factors in the order they are passed; the last
        ''' factor has no place there and is not applied).
        ''' </summary>
        Public Sub Calculate_ExcavationCost(ByRef volumes As CostReports.CostResult, ByRef soilFactor As Double, ByRef excavationFactor As Double,
                                            ByRef sizeFactor As Double, ByRef inputs As CostReports.CostInputs, ByVal factor As Double)
            CostReports.COST_ExcavationAddToStageCost(volumes, soilFactor, excavationFactor, sizeFactor, inputs,
                                                      volumes.Factor94, volumes.Factor95, volumes.Factor93, volumes.Factor96, volumes.Factor98)
        End Sub

    End Class

End Class
