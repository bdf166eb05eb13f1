Imports System.IO
Imports DeepEx2
Imports GeometryLibNet
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Solvers
Imports MathNet.Numerics.LinearAlgebra.Single
Imports MathNet.Numerics.LinearAlgebra.Double

Partial Friend Class FeModelImporter
    Sub simplifiedAnalysisCorellatedMaterials(ByVal y As Integer, ByVal solidID As Integer, ByVal outputFile As StreamWriter)
        Dim gamma As Double = BinaryResources.GetDouble(251)
        Dim MC_Method As Double = BinaryResources.GetDouble(8)
        If Project.ModelProperties.UseMinimumCohesion Then MC_Method = Project.ModelProperties.MinCohesion
        Dim ya As Double = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
        Dim err1 As Double = Math.Max(Project.Sleeves(solidID).c, MC_Method) * Project.GeneralInfo.w

        Dim clusterCohesion As Double
        Dim clusterRepresentationFrictionAngle As Double
        Dim clusterRepresentationDilatancyAngle As Double
        Dim EoedSBP As Double
        If Project.Sleeves(solidID).SoilType = 0 Then
            If (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then 'Elastika
                outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            ElseIf Project.Sleeves(solidID).Model = 1 Then
                If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & Math.Max(Project.Sleeves(solidID).c, MC_Method) * Project.GeneralInfo.w & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                End If
            ElseIf Project.Sleeves(solidID).Model = 3 Then
                ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
                outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).Go & ", " & Project.Sleeves(solidID).g70 & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            End If
        ElseIf Project.Sleeves(solidID).SoilType = 1 Then
            Dim EoedU As Double
            If Project.Sleeves(solidID).IsUndrained Then
                EoedU = Project.Sleeves(solidID).E / BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v))
                EoedSBP = BinaryResources.GetDouble(443) * (BinaryResources.GetDouble(1776) - Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v)) * EoedU / (BinaryResources.GetDouble(9) + Project.Sleeves(solidID).v)
                If Project.Sleeves(solidID).k = 0 Then
                    clusterCohesion = Project.Sleeves(solidID).c * Project.GeneralInfo.w
                    clusterRepresentationFrictionAngle = Project.Sleeves(solidID).FR
                    clusterRepresentationDilatancyAngle = ya
                ElseIf Project.Sleeves(solidID).k = 1 Then
                    clusterCohesion = Project.Sleeves(solidID).Su * Project.GeneralInfo.w
                    clusterRepresentationFrictionAngle = BinaryResources.GetDouble(ArgSlotSixteen)
                    clusterRepresentationDilatancyAngle = BinaryResources.GetDouble(ArgSlotSixteen)
                End If
                If (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then ' Elastika 
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                ElseIf Project.Sleeves(solidID).Model = 1 Then ' Hardening Soil
                    If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    End If
                ElseIf Project.Sleeves(solidID).Model = 3 Then 'SoftSoil Model
                    outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).Go & ", " & Project.Sleeves(solidID).g70 & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                End If
            Else
                EoedU = Project.Sleeves(solidID).E / BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v))
                EoedSBP = BinaryResources.GetDouble(443) * (BinaryResources.GetDouble(1776) - Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v)) * EoedU / (BinaryResources.GetDouble(9) + Project.Sleeves(solidID).v)
                If (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then ' Elastika 
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                ElseIf Project.Sleeves(solidID).Model = 1 Then ' Hardening Soil
                    If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                        ya = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                        ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    End If
                ElseIf Project.Sleeves(solidID).Model = 3 Then 'SoftSoil Model
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
                    outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).Go & ", " & Project.Sleeves(solidID).g70 & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                End If
            End If
        Else
            If Project.Sleeves(solidID).SoilType = 5 AndAlso Project.Sleeves(solidID).Model = 4 Then ' Hoek-Brown
                Dim Eerm As Double = BinaryResources.GetDouble(ArgSlotSeventeen) + BinaryResources.GetDouble(710) * (Math.Exp(-Project.Sleeves(solidID).GSI / BinaryResources.GetDouble(96)) - Math.Exp(BinaryResources.GetDouble(789)))
                Dim mb As Double = Math.Exp((Project.Sleeves(solidID).GSI - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(690) - BinaryResources.GetDouble(43) * Project.Sleeves(solidID).Dhb))
                Dim s As Double = Project.Sleeves(solidID).mi * Math.Exp((Project.Sleeves(solidID).GSI - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(367) - BinaryResources.GetDouble(368) * Project.Sleeves(solidID).Dhb))
                Dim sci As Double = Project.Sleeves(solidID).sci
                outputFile.WriteLine(TextDecoder.Decode("", 57818) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).v & ", " & Eerm & ", " & mb & ", " & s & ", " & sci & ", " & ya & ", " & 0)

            ElseIf (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then 'Elastika
                outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            ElseIf Project.Sleeves(solidID).Model = 1 Then
                If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                End If
            ElseIf Project.Sleeves(solidID).Model = 3 Then 'SoftSoil Model
                ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FR)
                outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).rEur * Project.Sleeves(solidID).E & ", " & Project.Sleeves(solidID).Go & ", " & Project.Sleeves(solidID).g70 & ", " & Project.Sleeves(solidID).m & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).v) & ", " & err1 & ", " & Project.Sleeves(solidID).FR & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            End If
        End If

    End Sub
End Class
