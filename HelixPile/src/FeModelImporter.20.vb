Imports System.IO
Imports DeepEx2
Imports GeometryLibNet
Imports MathNet.Numerics.LinearAlgebra
Imports MathNet.Numerics.LinearAlgebra.Solvers
Imports MathNet.Numerics.LinearAlgebra.Single
Imports MathNet.Numerics.LinearAlgebra.Double

Partial Friend Class FeModelImporter
    ''' <summary>
    ''' Writes one comma-separated material record for sleeve solidID, starting with a decoded tag
    ''' and the id y, with the layout picked by SoilType and Model; combinations not matched below,
    ''' such as a FE_HardeningSoil_Solution outside 0 to 2, write nothing.
    ''' </summary>
    Sub simplifiedAnalysisCorellatedMaterials(ByVal y As Integer, ByVal solidID As Integer, ByVal outputFile As StreamWriter)
        ' gamma scales the moduli only in hardening-soil solution 0 records.
        Dim gamma As Double = BinaryResources.GetDouble(251)
        ' MC_Method acts as a cohesion floor, taken from MinCohesion only when UseMinimumCohesion
        ' is set.
        Dim MC_Method As Double = BinaryResources.GetDouble(8)
        If Project.ModelProperties.UseMinimumCohesion Then MC_Method = Project.ModelProperties.MinCohesion
        ' ya, written in the dilatancy field, is clamped between the slot-60 lower bound and
        ' FrictionAngle; a yAngle of 35 with FrictionAngle 30 writes 30 unless the lower bound
        ' itself is above 30. Some branches redo the clamp with the slot-85 bound.
        Dim ya As Double = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
        ' err1 is the cohesion most records write: the larger of sleeve cohesion and the floor,
        ' times GeneralInfo.w; Cohesion 5, floor 10 and w 1 give 10.
        Dim err1 As Double = Math.Max(Project.Sleeves(solidID).Cohesion, MC_Method) * Project.GeneralInfo.w

        ' These hold the strength triple for undrained SoilType 1 records; an UnDrainedType other
        ' than 0 or 1 leaves all three at 0.
        Dim clusterCohesion As Double
        Dim clusterRepresentationFrictionAngle As Double
        Dim clusterRepresentationDilatancyAngle As Double
        Dim EoedSBP As Double
        ' SoilType 0 records have twelve fields after the tag: id, three moduli, exponent, Pref,
        ' Poisson ratio, cohesion, friction, dilatancy, RFhs and a closing flag 0.
        If Project.Sleeves(solidID).SoilType = 0 Then
            If (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then 'Elastika
                ' Elastic models 0 and 2 repeat ElasticModulus in all three modulus fields and
                ' multiply the exponent by the slot-8 factor; the Poisson ratio is capped at the
                ' slot-3176 value in every record except Hoek-Brown.
                outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            ElseIf Project.Sleeves(solidID).Model = 1 Then
                If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                    ' Hardening-soil solution 0 reuses the elastic record's tag, with each modulus
                    ' scaled by a resource factor and gamma.
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & Math.Max(Project.Sleeves(solidID).Cohesion, MC_Method) * Project.GeneralInfo.w & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
                    ' Solutions 1 and 2 switch to another tag and put the unloading-reloading
                    ' modulus, EurRatio times ElasticModulus, in the third modulus field.
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                    ' Solution 2 redoes the clamp with the slot-85 lower bound, then writes the
                    ' same layout as solution 1.
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                End If
            ElseIf Project.Sleeves(solidID).Model = 3 Then
                ' Soft-soil records carry ElasticModulus, the Eur value, ShearModulusG0 and
                ' Gamma70 in place of the three moduli, one field longer than the other layouts,
                ' after clamping ya with the slot-85 bound.
                ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
                outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ShearModulusG0 & ", " & Project.Sleeves(solidID).Gamma70 & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            End If
        ElseIf Project.Sleeves(solidID).SoilType = 1 Then
            ' SoilType 1 records add a thirteenth field after the flag 1: EoedSBP.
            Dim EoedU As Double
            ' IsUndrained only decides which strength values go out; EoedU and EoedSBP are
            ' computed the same way on both branches from ElasticModulus and the Poisson ratio.
            If Project.Sleeves(solidID).IsUndrained Then
                EoedU = Project.Sleeves(solidID).ElasticModulus / BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio))
                EoedSBP = BinaryResources.GetDouble(443) * (BinaryResources.GetDouble(1776) - Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio)) * EoedU / (BinaryResources.GetDouble(9) + Project.Sleeves(solidID).PoissonRatio)
                ' UnDrainedType 0 writes sleeve cohesion times w with the drained friction and ya;
                ' type 1 writes UndrainedShearStrength times w with friction and dilatancy both
                ' set to the ArgSlotSixteen value. Neither applies the MinCohesion floor that err1
                ' uses.
                If Project.Sleeves(solidID).UnDrainedType = 0 Then
                    clusterCohesion = Project.Sleeves(solidID).Cohesion * Project.GeneralInfo.w
                    clusterRepresentationFrictionAngle = Project.Sleeves(solidID).FrictionAngle
                    clusterRepresentationDilatancyAngle = ya
                ElseIf Project.Sleeves(solidID).UnDrainedType = 1 Then
                    clusterCohesion = Project.Sleeves(solidID).UndrainedShearStrength * Project.GeneralInfo.w
                    clusterRepresentationFrictionAngle = BinaryResources.GetDouble(ArgSlotSixteen)
                    clusterRepresentationDilatancyAngle = BinaryResources.GetDouble(ArgSlotSixteen)
                End If
                ' Undrained records put the cluster triple in the cohesion, friction and dilatancy
                ' fields, so the per-model ya clamps of the drained branches do not apply here.
                If (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then ' Elastika 
                    ' The moduli and exponent fields match the SoilType 0 elastic record; only the
                    ' strength fields and the closing flag and EoedSBP differ.
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                ElseIf Project.Sleeves(solidID).Model = 1 Then ' Hardening Soil
                    If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                        ' Hardening-soil solution 0 keeps the resource and gamma scaling on all
                        ' three moduli, as in the drained records.
                        outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    End If
                ElseIf Project.Sleeves(solidID).Model = 3 Then 'SoftSoil Model
                    ' Undrained soft soil takes its dilatancy from the cluster triple, so the
                    ' slot-85 clamp seen in drained soft soil is skipped.
                    outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ShearModulusG0 & ", " & Project.Sleeves(solidID).Gamma70 & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & clusterCohesion & ", " & clusterRepresentationFrictionAngle & ", " & clusterRepresentationDilatancyAngle & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                End If
            Else
                ' Drained SoilType 1 sleeves write the SoilType 0 layouts with err1, FrictionAngle
                ' and ya, followed by flag 1 and EoedSBP.
                EoedU = Project.Sleeves(solidID).ElasticModulus / BinaryResources.GetDouble(43) / (BinaryResources.GetDouble(9) - BinaryResources.GetDouble(11) * Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio))
                EoedSBP = BinaryResources.GetDouble(443) * (BinaryResources.GetDouble(1776) - Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio)) * EoedU / (BinaryResources.GetDouble(9) + Project.Sleeves(solidID).PoissonRatio)
                If (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then ' Elastika 
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                ElseIf Project.Sleeves(solidID).Model = 1 Then ' Hardening Soil
                    If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                        outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                        ya = Math.Min(Math.Max(BinaryResources.GetDouble(60), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                        ' As in SoilType 0, solution 2 re-clamps ya with the slot-85 bound before
                        ' writing.
                        ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
                        outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                    End If
                ElseIf Project.Sleeves(solidID).Model = 3 Then 'SoftSoil Model
                    ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
                    outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ShearModulusG0 & ", " & Project.Sleeves(solidID).Gamma70 & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 1 & ", " & EoedSBP)
                End If
            End If
        Else
            ' Hoek-Brown is reached only for SoilType 5 with Model 4; other models of SoilType 5
            ' fall through to the generic layouts below.
            If Project.Sleeves(solidID).SoilType = 5 AndAlso Project.Sleeves(solidID).Model = 4 Then ' Hoek-Brown
                ' Eerm depends on GeologicalStrengthIndex alone; the values named mb and s both
                ' depend on it through exponentials whose divisors involve HoekBrownDisturbance,
                ' and only s is scaled by HoekBrownMi.
                Dim Eerm As Double = BinaryResources.GetDouble(ArgSlotSeventeen) + BinaryResources.GetDouble(710) * (Math.Exp(-Project.Sleeves(solidID).GeologicalStrengthIndex / BinaryResources.GetDouble(96)) - Math.Exp(BinaryResources.GetDouble(789)))
                Dim mb As Double = Math.Exp((Project.Sleeves(solidID).GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(690) - BinaryResources.GetDouble(43) * Project.Sleeves(solidID).HoekBrownDisturbance))
                Dim s As Double = Project.Sleeves(solidID).HoekBrownMi * Math.Exp((Project.Sleeves(solidID).GeologicalStrengthIndex - BinaryResources.GetDouble(88)) / (BinaryResources.GetDouble(367) - BinaryResources.GetDouble(368) * Project.Sleeves(solidID).HoekBrownDisturbance))
                Dim sci As Double = Project.Sleeves(solidID).IntactStrength
                ' This record writes the uncapped PoissonRatio, IntactStrength as sci and ya from
                ' its first clamp, and closes with flag 0.
                outputFile.WriteLine(TextDecoder.Decode("", 57818) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).PoissonRatio & ", " & Eerm & ", " & mb & ", " & s & ", " & sci & ", " & ya & ", " & 0)

            ElseIf (Project.Sleeves(solidID).Model = 0) Or (Project.Sleeves(solidID).Model = 2) Then 'Elastika
                ' For other soil types, the elastic and hardening-soil solution 0 records match
                ' SoilType 0, including the closing flag 0.
                outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & BinaryResources.GetDouble(8) * Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            ElseIf Project.Sleeves(solidID).Model = 1 Then
                ' Here solutions 1 and 2 both keep ya from the first slot-60 clamp; unlike
                ' SoilType 0, solution 2 does not re-clamp with slot 85.
                If Project.ModelProperties.FE_HardeningSoil_Solution = 0 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63666) & y & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ElasticModulus * BinaryResources.GetDouble(11) * gamma & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 1 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                ElseIf Project.ModelProperties.FE_HardeningSoil_Solution = 2 Then
                    outputFile.WriteLine(TextDecoder.Decode("", 63452) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
                End If
            ElseIf Project.Sleeves(solidID).Model = 3 Then 'SoftSoil Model
                ' Soft soil re-clamps ya with the slot-85 bound, as it does for the other soil
                ' types.
                ya = Math.Min(Math.Max(BinaryResources.GetDouble(85), Project.Sleeves(solidID).yAngle), Project.Sleeves(solidID).FrictionAngle)
                outputFile.WriteLine(TextDecoder.Decode("", 57897) & y & ", " & Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).EurRatio * Project.Sleeves(solidID).ElasticModulus & ", " & Project.Sleeves(solidID).ShearModulusG0 & ", " & Project.Sleeves(solidID).Gamma70 & ", " & Project.Sleeves(solidID).ModulusExponent & ", " & Project.Sleeves(solidID).Pref & ", " & Math.Min(BinaryResources.GetDouble(3176), Project.Sleeves(solidID).PoissonRatio) & ", " & err1 & ", " & Project.Sleeves(solidID).FrictionAngle & ", " & ya & ", " & Project.Sleeves(solidID).RFhs & ", " & 0)
            End If
        End If

    End Sub
End Class
