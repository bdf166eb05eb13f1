' Turns one material record from the project's Sleeves collection into one comma-separated
' material line for the solver input stream, tagged with the given stage. The FEMmodel code picks
' the line keyword and field layout. IsUndrained, and for codes 0 to 2 also FemModelIndex, decides
' whether strength comes from UndrainedShearStrength or from Cohesion, FrictionAngle and beta. The
' derived values alfa, beta and Max_G are computed once up front and shared by the branches. Max_G
' is also handed to the three handler methods that write codes 8 to 10. The writer must be open
' and matIND a valid index into Sleeves.
Imports System.IO

Partial Class FeModelImporter
    ''' <summary>
    ''' This method writes at most one line itself, for codes 0 to 7. Nothing is written for an
    ''' FEMmodel outside 0 to 10. Nothing is written either for an undrained material under codes 0
    ''' to 2 whose FemModelIndex is neither 0 nor 1. Every line starts with its keyword and then
    ''' stageIND.
    ''' </summary>
    Sub userDefinedMaterials(ByVal stageIND As Integer, ByVal matIND As Integer, ByVal outputFile As StreamWriter)
        ' alfa is used only by code 1, where each of the three stiffness fields is ElasticModulus
        ' * 2 * alfa, four times E; E = 10000 gives 40000.
        Dim alfa As Double = 2
        ' beta is yAngle raised to at least 20 and then capped by FrictionAngle. yAngle 10 with
        ' FrictionAngle 30 gives 20, and yAngle 25 with FrictionAngle 22 gives 22. Any
        ' FrictionAngle below 20 makes beta equal to FrictionAngle.
        Dim beta As Double = Math.Min(Math.Max(20, Me.Project.Sleeves(matIND).yAngle), Me.Project.Sleeves(matIND).FrictionAngle)
        ' Poisson's ratio is capped at 0.495 so that 1 - 2ν never reaches zero in this bulk
        ' modulus form E / (3(1 - 2ν)). E = 30000 with ν = 0.3 gives 30000 / 3 / 0.4 = 25000.
        Dim MaxShear As Double = Me.Project.Sleeves(matIND).ElasticModulus / 3 / (1 - 2 * Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio))
        ' The capped ratio is used in the difference, the uncapped one in 1 + ν. Continuing the
        ' example, 0.722 * 0.195 * 25000 / 1.3 ≈ 2707.5. Any ν at or above 0.495 makes Max_G zero.
        ' Max_G is appended only to undrained lines and passed to the handlers.
        Dim Max_G As Double = 0.722 * (0.495 - Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio)) * MaxShear / (1 + Me.Project.Sleeves(matIND).PoissonRatio)
        ' Codes 0 to 3, 6 and 7 share the tail Pref, capped ν, strength, friction, beta,
        ' RelativeFactorHS, and differ in keyword and leading stiffness fields. Undrained lines
        ' end with 0.1 and Max_G; drained lines end with 0.01 and no Max_G.
        Select Case Me.Project.Sleeves(matIND).FEMmodel
            Case 0
                If Me.Project.Sleeves(matIND).IsUndrained = True Then
                    ' FemModelIndex 1 writes UndrainedShearStrength * w as strength with 0.001 in
                    ' both angle fields. FemModelIndex 0 keeps the drained strength fields but
                    ' uses the undrained tail.
                    If Me.Project.Sleeves(matIND).FemModelIndex = 1 Then
                        ' Code 0 writes ElasticModulus into all three stiffness fields and five
                        ' times ModulusExponent, so an exponent of 0.5 is written as 2.5.
                        outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & 5 * Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    ElseIf Me.Project.Sleeves(matIND).FemModelIndex = 0 Then
                        outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & 5 * Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    End If
                Else
                    ' Cohesion is scaled by the same GeneralInfo.w factor as the undrained
                    ' strength, while FrictionAngle and beta are written unscaled.
                    outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & 5 * Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 1
                If Me.Project.Sleeves(matIND).IsUndrained = True Then
                    If Me.Project.Sleeves(matIND).FemModelIndex = 1 Then
                        ' Code 1 writes ModulusExponent unscaled, unlike code 0, while its
                        ' stiffness fields carry the factor 2 * alfa.
                        outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    ElseIf Me.Project.Sleeves(matIND).FemModelIndex = 0 Then
                        outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    End If
                Else
                    outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ElasticModulus * 2 * alfa & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 2
                If Me.Project.Sleeves(matIND).IsUndrained = True Then
                    If Me.Project.Sleeves(matIND).FemModelIndex = 1 Then
                        ' Code 2 writes three separate stiffnesses: E, Eoed and EurRatio * E.
                        ' EurRatio 3 with E 20000 gives 60000 in the third field.
                        outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).Eoed & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    ElseIf Me.Project.Sleeves(matIND).FemModelIndex = 0 Then
                        outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).Eoed & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                    End If
                Else
                    outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).Eoed & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 3
                ' Code 3 has no FemModelIndex check, so any undrained material takes the
                ' UndrainedShearStrength form. Its leading fields are E, EurRatio * E,
                ' ShearModulusG0 and Gamma70.
                If Me.Project.Sleeves(matIND).IsUndrained = True Then
                    outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ShearModulusG0 & ", " & Me.Project.Sleeves(matIND).Gamma70 & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                Else
                    outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ShearModulusG0 & ", " & Me.Project.Sleeves(matIND).Gamma70 & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 4
                ' Code 4 derives its values from GeologicalStrengthIndex, HoekBrownDisturbance and
                ' HoekBrownMi. Math.Exp(1 - 1 - 1) is e^-1 ≈ 0.368, so GSI = 26 gives gpg = 0.5 +
                ' 1.445 * (e^-1 - e^-1) = 0.5. A larger GSI pushes gpg below 0.5.
                Dim gpg As Double = 0.5 + 1.445 * (Math.Exp((-Me.Project.Sleeves(matIND).GeologicalStrengthIndex) / 26) - Math.Exp(1 - 1 - 1))
                ' s_GSI is 1 at GSI = 100 and falls as GSI drops; GSI = 55 with disturbance 0
                ' gives e^-5 ≈ 0.0067. A larger disturbance shrinks the denominator and lowers
                ' s_GSI further.
                Dim s_GSI As Double = Math.Exp((Me.Project.Sleeves(matIND).GeologicalStrengthIndex - 100) / (9 - 3 * Me.Project.Sleeves(matIND).HoekBrownDisturbance))
                ' mb_GSI scales HoekBrownMi the same way with denominator 28 - 14 * disturbance,
                ' so GSI = 72 with disturbance 0 gives HoekBrownMi * e^-1.
                Dim mb_GSI As Double = Me.Project.Sleeves(matIND).HoekBrownMi * Math.Exp((Me.Project.Sleeves(matIND).GeologicalStrengthIndex - 100) / (28 - 14 * Me.Project.Sleeves(matIND).HoekBrownDisturbance))
                Dim a_GSI As Double = Me.Project.Sleeves(matIND).IntactStrength
                ' Code 4 ignores IsUndrained and writes the uncapped PoissonRatio. It carries no
                ' cohesion or friction field, only beta followed by 0.01.
                outputFile.WriteLine("soil2D, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).PoissonRatio & ", " & gpg & ", " & s_GSI & ", " & mb_GSI & ", " & a_GSI & ", " & beta & ", 0.01,  ")
            Case 5
                If Me.Project.Sleeves(matIND).IsUndrained = True Then
                    ' Code 5 uses a short layout: E, capped ν, strength, 0.001 twice, 0.1, Max_G
                    ' and a final 0. It has no ModulusExponent, Pref or RelativeFactorHS.
                    outputFile.WriteLine("soil2Dundr, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", 0.1,  " & Max_G & ", " & 0)
                Else
                    outputFile.WriteLine("soil2Dundr, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", 0.01,  ")
                End If
            Case 6
                If Me.Project.Sleeves(matIND).IsUndrained = True Then
                    ' Code 6 has the same field sequence as code 2 under its own keyword, and has
                    ' no FemModelIndex check.
                    outputFile.WriteLine("soil2DstOhne, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).Eoed & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                Else
                    outputFile.WriteLine("soil2DstOhne, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).Eoed & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 7
                If Me.Project.Sleeves(matIND).IsUndrained = True Then
                    ' Code 7 drops Eoed from the code 6 layout, so E and EurRatio * E are followed
                    ' directly by ModulusExponent.
                    outputFile.WriteLine("soil2DstMit, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).UndrainedShearStrength * Me.Project.GeneralInfo.w & ", " & 0.001 & ", " & 0.001 & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.1,  " & Max_G)
                Else
                    outputFile.WriteLine("soil2DstMit, " & stageIND & ", " & Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).EurRatio * Me.Project.Sleeves(matIND).ElasticModulus & ", " & Me.Project.Sleeves(matIND).ModulusExponent & ", " & Me.Project.Sleeves(matIND).Pref & ", " & Math.Min(0.495, Me.Project.Sleeves(matIND).PoissonRatio) & ", " & Me.Project.Sleeves(matIND).Cohesion * Me.Project.GeneralInfo.w & ", " & Me.Project.Sleeves(matIND).FrictionAngle & ", " & beta & ", " & Me.Project.Sleeves(matIND).RelativeFactorHS & ", 0.01,  ")
                End If
            Case 8
                ' Codes 8 to 10 leave the writing to separate handlers, passing the Sleeves entry
                ' and the precomputed Max_G. alfa and beta are not passed on.
                HandleBoundingSurfaceModel(stageIND, matIND, outputFile, Max_G, Me.Project.Sleeves(matIND))
            Case 9
                HandleNorSandModel(stageIND, matIND, outputFile, Max_G, Me.Project.Sleeves(matIND))
            Case 10
                HandleCombinedModel(stageIND, matIND, outputFile, Max_G, Me.Project.Sleeves(matIND))
        End Select
    End Sub
End Class
