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
        If Project.em.UseMinimumCohesion Then MC_Method = Project.em.MinCohesion
        Dim ya As Double = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.by(solidID).yAngle), Project.by(solidID).FR)
        Dim err1 As Double = Math.Max(Project.by(solidID).c, MC_Method) * Project.GeneralInfo.w

        Dim clusterCohesion As Double
        Dim clusterRepresentationFrictionAngle As Double
        Dim clusterRepresentationDilatancyAngle As Double
        Dim EoedSBP As Double
        If Project.by(solidID).SoilType = 0 Then
            If (Project.by(solidID).Model = 0) Or (Project.by(solidID).Model = 2) Then 'Elastika
                outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
            ElseIf Project.by(solidID).Model = 1 Then
                If Project.em.FE_HardeningSoil_Solution = 0 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & Math.Max(Project.by(solidID).c, MC_Method) * Project.GeneralInfo.w & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
                ElseIf Project.em.FE_HardeningSoil_Solution = 1 Then
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.by(solidID).yAngle), Project.by(solidID).FR)
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
                ElseIf Project.em.FE_HardeningSoil_Solution = 2 Then
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.by(solidID).yAngle), Project.by(solidID).FR)
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
                End If
            ElseIf Project.by(solidID).Model = 3 Then
                ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.by(solidID).yAngle), Project.by(solidID).FR)
                outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).Go & ", " & Project.by(solidID).g70 & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
            End If
        ElseIf Project.by(solidID).SoilType = 1 Then
            Dim EoedU As Double
            If Project.by(solidID).IsUndrained Then
                EoedU = Project.by(solidID).E / BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v))
                EoedSBP = BinaryResources.GetDouble(443) * (BinaryResources.GetDouble(1776) - Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v)) * EoedU / (BinaryResources.GetDouble(9) + Project.by(solidID).v)
                If Project.by(solidID).k = 0 Then
                    clusterCohesion = Project.by(solidID).c * Project.GeneralInfo.w
                    clusterRepresentationFrictionAngle = Project.by(solidID).FR
                    clusterRepresentationDilatancyAngle = ya
                ElseIf Project.by(solidID).k = 1 Then
                    clusterCohesion = Project.by(solidID).Su * Project.GeneralInfo.w
                    clusterRepresentationFrictionAngle = BinaryResources.GetDouble(ArgSlotSixteen)
                    clusterRepresentationDilatancyAngle = BinaryResources.GetDouble(ArgSlotSixteen)
                End If
                If (Project.by(solidID).Model = 0) Or (Project.by(solidID).Model = 2) Then ' Elastika 
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                ElseIf Project.by(solidID).Model = 1 Then ' Hardening Soil
                    If Project.em.FE_HardeningSoil_Solution = 0 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.em.FE_HardeningSoil_Solution = 1 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.em.FE_HardeningSoil_Solution = 2 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    End If
                ElseIf Project.by(solidID).Model = 3 Then 'SoftSoil Model
                    outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).Go & ", " & Project.by(solidID).g70 & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                End If
            Else
                EoedU = Project.by(solidID).E / BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v))
                EoedSBP = BinaryResources.GetDouble(443) * (BinaryResources.GetDouble(1776) - Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v)) * EoedU / (BinaryResources.GetDouble(9) + Project.by(solidID).v)
                If (Project.by(solidID).Model = 0) Or (Project.by(solidID).Model = 2) Then ' Elastika 
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                ElseIf Project.by(solidID).Model = 1 Then ' Hardening Soil
                    If Project.em.FE_HardeningSoil_Solution = 0 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.em.FE_HardeningSoil_Solution = 1 Then
                        ya = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.by(solidID).yAngle), Project.by(solidID).FR)
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.em.FE_HardeningSoil_Solution = 2 Then
                        ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.by(solidID).yAngle), Project.by(solidID).FR)
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    End If
                ElseIf Project.by(solidID).Model = 3 Then 'SoftSoil Model
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.by(solidID).yAngle), Project.by(solidID).FR)
                    outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).Go & ", " & Project.by(solidID).g70 & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                End If
            End If
        Else
            If Project.by(solidID).SoilType = 5 AndAlso Project.by(solidID).Model = 4 Then ' Hoek-Brown
                Dim Eerm As Double = BinaryResources.GetDouble(ArgSlotSeventeen) + BinaryResources.GetDouble(710) * (Math.Exp(-Project.by(solidID).GSI / BinaryResources.GetDouble(96)) - Math.Exp(BinaryResources.GetDouble(789)))
                Dim mb As Double = Math.Exp((Project.by(solidID).GSI - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(690) - BinaryResources.GetDouble(43) * Project.by(solidID).Dhb))
                Dim s As Double = Project.by(solidID).mi * Math.Exp((Project.by(solidID).GSI - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(367) - BinaryResources.GetDouble(368) * Project.by(solidID).Dhb))
                Dim sci As Double = Project.by(solidID).sci
                outputFile.WriteLine(TextDecoder.Decode("", 57818) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).v & ", " & Eerm & ", " & mb & ", " & s & ", " & sci & ", " & ya & ", " & 0)

            ElseIf (Project.by(solidID).Model = 0) Or (Project.by(solidID).Model = 2) Then 'Elastika
                outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & BinaryResources.GetDouble(8) * Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
            ElseIf Project.by(solidID).Model = 1 Then
                If Project.em.FE_HardeningSoil_Solution = 0 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).E * BinaryResources.GetDouble(11) * gamma & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
                ElseIf Project.em.FE_HardeningSoil_Solution = 1 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
                ElseIf Project.em.FE_HardeningSoil_Solution = 2 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
                End If
            ElseIf Project.by(solidID).Model = 3 Then 'SoftSoil Model
                ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.by(solidID).yAngle), Project.by(solidID).FR)
                outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.by(solidID).E & ", " & Project.by(solidID).rEur * Project.by(solidID).E & ", " & Project.by(solidID).Go & ", " & Project.by(solidID).g70 & ", " & Project.by(solidID).m & ", " & Project.by(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.by(solidID).v) & ", " & err1 & ", " & Project.by(solidID).FR & ", " & ya & ", " & Project.by(solidID).RFhs & ", " & 0)
            End If
        End If

    End Sub
End Class
