Imports System.IO

Partial Class FeModelImporter
    Sub userDefinedMaterials(ByVal stageIND As Integer, ByVal matIND As Integer, ByVal dationami As StreamWriter)
        Dim alfa As Double = 2
        Dim beta As Double = Math.Min(Math.Max(20, Me.Project.by(matIND).yAngle), Me.Project.by(matIND).FrictionAngle)
        Dim MaxShear As Double = Me.Project.by(matIND).ElasticModulus / 3 / (1 - 2 * Math.Min(0.495, Me.Project.by(matIND).PoissonRatio))
        Dim Max_G As Double = 0.722 * (0.495 - Math.Min(0.495, Me.Project.by(matIND).PoissonRatio)) * MaxShear / (1 + Me.Project.by(matIND).PoissonRatio)
        Select Case Me.Project.by(matIND).FEMmodel
            Case 0
                If Me.Project.by(matIND).IsUndrained = True Then
                    If Me.Project.by(matIND).FemModelIndex = 1 Then
                        dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ElasticModulus & ", " & 5 * Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    ElseIf Me.Project.by(matIND).FemModelIndex = 0 Then
                        dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ElasticModulus & ", " & 5 * Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    End If
                Else
                    dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ElasticModulus & ", " & 5 * Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 1
                If Me.Project.by(matIND).IsUndrained = True Then
                    If Me.Project.by(matIND).FemModelIndex = 1 Then
                        dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    ElseIf Me.Project.by(matIND).FemModelIndex = 0 Then
                        dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    End If
                Else
                    dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 2
                If Me.Project.by(matIND).IsUndrained = True Then
                    If Me.Project.by(matIND).FemModelIndex = 1 Then
                        dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).Eoed & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    ElseIf Me.Project.by(matIND).FemModelIndex = 0 Then
                        dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).Eoed & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    End If
                Else
                    dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).Eoed & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 3
                If Me.Project.by(matIND).IsUndrained = True Then
                    dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ShearModulusG0 & ", " & Me.Project.by(matIND).Gamma70 & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                Else
                    dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ShearModulusG0 & ", " & Me.Project.by(matIND).Gamma70 & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 4
                Dim gpg As Double = 0.5 + 1.445 * (Math.Exp((-Me.Project.by(matIND).GeologicalStrengthIndex) / 26) - Math.Exp(1 - 1 - 1))
                Dim s_GSI As Double = Math.Exp((Me.Project.by(matIND).GeologicalStrengthIndex - 100) / (9 - 3 * Me.Project.by(matIND).HoekBrownDisturbance))
                Dim mb_GSI As Double = Me.Project.by(matIND).HoekBrownMi * Math.Exp((Me.Project.by(matIND).GeologicalStrengthIndex - 100) / (28 - 14 * Me.Project.by(matIND).HoekBrownDisturbance))
                Dim a_GSI As Double = Me.Project.by(matIND).IntactStrength
                dationami.WriteLine("soil2D, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).PoissonRatio & ", " & gpg & ", " & s_GSI & ", " & mb_GSI & ", " & a_GSI & ", " & beta & ", 0.01,  ")
            Case 5
                If Me.Project.by(matIND).IsUndrained = True Then
                    dationami.WriteLine("soil2Dundr, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", 0.1,  " & Max_G & ", " & 0)
                Else
                    dationami.WriteLine("soil2Dundr, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", 0.01,  ")
                End If
            Case 6
                If Me.Project.by(matIND).IsUndrained = True Then
                    dationami.WriteLine("soil2DstOhne, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).Eoed & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                Else
                    dationami.WriteLine("soil2DstOhne, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).Eoed & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 7
                If Me.Project.by(matIND).IsUndrained = True Then
                    dationami.WriteLine("soil2DstMit, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                Else
                    dationami.WriteLine("soil2DstMit, " & stageIND & ", " & Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).EurRatio * Me.Project.by(matIND).ElasticModulus & ", " & Me.Project.by(matIND).ModulusExponent & ", " & Me.Project.by(matIND).Pref & ", " & Math.Min(0.495, Me.Project.by(matIND).PoissonRatio) & ", " & Me.Project.by(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.by(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.by(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 8
                HandleBoundingSurfaceModel(stageIND, matIND, dationami, Max_G, Me.Project.by(matIND))
            Case 9
                HandleNorSandModel(stageIND, matIND, dationami, Max_G, Me.Project.by(matIND))
            Case 10
                HandleCombinedModel(stageIND, matIND, dationami, Max_G, Me.Project.by(matIND))
        End Select
    End Sub
End Class
