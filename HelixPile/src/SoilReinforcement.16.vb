Partial Module SoilReinforcement


#Region "Class"

    Partial Public Class Support

        ''' <summary>
        ''' Computes the structural resistance of one element for one stage and returns it; the
        ''' allowable force is passed back through allowableForce. The factor from
        ''' Return_FS_SoilReinforcement multiplies every resistance formula and is divided out again
        ''' at the end. allowableForce is therefore the unfactored capacity, times the capacity-loss
        ''' ratio when that is used.
        ''' </summary>
        Public Function CalculateSTR_OneStage_OneSoilReinf(ByRef stageIndex As Integer, ByRef section As SummaryTableBuilder.DesignSection, ByRef codeSet As SoilCodeDefaults.SoilCodeSet, ByRef project As CountryLookup.ProjectModel, ByRef parameters As AnchorModule.ReinforcementParameters, ByRef allowableForce As Double, ByRef builder As FormulaFormatting.FractionBuilder) As Double
            Dim widthB As Double = Return_b_Geo(section, project)
            Dim factorOfSafety As Double = CDbl(Return_FS_SoilReinforcement(section, codeSet, stageIndex, project))
            Dim resistance As Double
            Dim rfC As Double
            Dim rfD As Double
            Dim rfI As Double
            Dim capacityRatio As Double

            builder.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60216), CStr(Math.Round(factorOfSafety, BinaryResources.GetInt(2))), TextDecoder.Decode("", 60626))
            builder.Add_SimpleEqual(TextDecoder.Decode("", 59362), TextDecoder.Decode("", 62793), CStr(Math.Round(widthB, BinaryResources.GetInt(2))), section.ProjectInfo.LengthUnit)

            ' Reduction factors and CapLoss that are zero or negative fall back to a resource
            ' default. A positive CapLoss is divided by a resource double to form the ratio.
            If parameters.ReductionFactorC <= BinaryResources.GetDouble(8) Then
                rfC = BinaryResources.GetDouble(9)
            Else
                rfC = parameters.ReductionFactorC
            End If
            If parameters.ReductionFactorD <= BinaryResources.GetDouble(8) Then
                rfD = BinaryResources.GetDouble(9)
            Else
                rfD = parameters.ReductionFactorD
            End If
            If parameters.ReductionFactorI <= BinaryResources.GetDouble(8) Then
                rfI = BinaryResources.GetDouble(9)
            Else
                rfI = parameters.ReductionFactorI
            End If
            If parameters.CapLoss <= BinaryResources.GetDouble(8) Then
                capacityRatio = BinaryResources.GetDouble(9)
            Else
                capacityRatio = parameters.CapLoss / BinaryResources.GetDouble(88)
            End If

            ' For the steel Type, all three reduction factors are reset to the resource default
            ' and left out of the report. For other types they are reported and used as divisors.
            If Type <> BinaryResources.GetInt(19) Then
                builder.Add_SimpleEqual(TextDecoder.Decode("", 59802), TextDecoder.Decode("", 61506), CStr(Math.Round(rfC, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59742))
                builder.Add_SimpleEqual(TextDecoder.Decode("", 59802), TextDecoder.Decode("", 63077), CStr(Math.Round(rfI, BinaryResources.GetInt(2))), TextDecoder.Decode("", 57732))
                builder.Add_SimpleEqual(TextDecoder.Decode("", 59802), TextDecoder.Decode("", 60372), CStr(Math.Round(rfD, BinaryResources.GetInt(2))), TextDecoder.Decode("", 58867))
            Else
                rfC = BinaryResources.GetDouble(9)
                rfD = BinaryResources.GetDouble(9)
                rfI = BinaryResources.GetDouble(9)
            End If

            Dim zincLife As Double
            Dim exposureLife As Double
            Dim thicknessLoss As Double
            Dim areaWithLoss As Double

            ' Type is offset by BinaryResources.GetInt(19): 0 is a steel strip, 1 a
            ' connection-rated element and 2 a geotextile. Any other offset leaves resistance at
            ' 0, which makes allowableForce 0 as well.
            Select Case Type - BinaryResources.GetInt(19)
                Case 0
                    builder.Add_SimpleText(TextDecoder.Decode("", 58398) & project.SteelStrips(Index).Name)
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 59957), TextDecoder.Decode("", 58823), CStr(Math.Round(project.SteelStrips(Index).Fy, section.ProjectInfo.ForceDecimals + BinaryResources.GetInt(0))), section.ProjectInfo.StressUnit & TextDecoder.Decode("", 62836))
                    ' With corrosion examined, the steel area is reduced by a thickness loss equal
                    ' to exposure life × soil corrosion rate, for example 60 × 0.012 = 0.72 in
                    ' thickness units. Zinc life counts only when zinc protection is used and is 0
                    ' otherwise. The reduced area comes from GetAreaWithLoss.
                    If section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).ShearSettings.ExamineCorrosion Then
                        builder.Add_SimpleEqual(TextDecoder.Decode("", 58985), TextDecoder.Decode("", 63206), CStr(Math.Round(parameters.ZincDesignLife, BinaryResources.GetInt(0))), TextDecoder.Decode("", 57944))
                        zincLife = BinaryResources.GetDouble(8)
                        If parameters.UseZincProtection Then
                            zincLife = parameters.ZincDesignLife
                            builder.Add_SimpleEqual(TextDecoder.Decode("", 58985), TextDecoder.Decode("", 63206), zincLife, TextDecoder.Decode("", 59560))
                        Else
                            builder.Add_SimpleEqual(TextDecoder.Decode("", 58985), TextDecoder.Decode("", 63206), zincLife, TextDecoder.Decode("", 62813))
                        End If
                        exposureLife = CDbl(CBool(BinaryResources.GetInt(1)) > section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).ShearSettings.ExamineCorrosion) - zincLife
                        builder.Add_TwoParameterSubtract(TextDecoder.Decode("", 62514), TextDecoder.Decode("", 58379), TextDecoder.Decode("", 60847), TextDecoder.Decode("", 62641), TextDecoder.Decode("", 58985), TextDecoder.Decode("", 63206), CStr(Math.Round(exposureLife, BinaryResources.GetInt(2))), TextDecoder.Decode("", 59890))
                        builder.Add_SimpleEqual(TextDecoder.Decode("", 61516), TextDecoder.Decode("", 61380), CStr(Math.Round(section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).ShearSettings.CorrosionRateSoil, section.ProjectInfo.ThicknessDecimals + BinaryResources.GetInt(2))), section.ProjectInfo.ThicknessUnit & TextDecoder.Decode("", 59511))
                        thicknessLoss = exposureLife * section.Walls(BinaryResources.GetInt(1)).Stages(stageIndex).ShearSettings.CorrosionRateSoil
                        builder.Add_TwoParameterMultiply(TextDecoder.Decode("", 61629), TextDecoder.Decode("", 63323), TextDecoder.Decode("", 58104), TextDecoder.Decode("", 58379), TextDecoder.Decode("", 62791), TextDecoder.Decode("", 61380), CStr(Math.Round(thicknessLoss, section.ProjectInfo.ThicknessDecimals + BinaryResources.GetInt(2))), section.ProjectInfo.ThicknessUnit & TextDecoder.Decode("", 62147))
                        areaWithLoss = project.SteelStrips(Index).GetAreaWithLoss(thicknessLoss, builder, section.ProjectInfo.ThicknessDecimals + BinaryResources.GetInt(0))
                        builder.Add_SimpleEqual(TextDecoder.Decode("", 58803), TextDecoder.Decode("", 57441), CStr(Math.Round(areaWithLoss, section.ProjectInfo.Precision)), section.ProjectInfo.AreaUnit & TextDecoder.Decode("", 58973))
                        ' The strip's yield times the corroded area, converted by UnitFactor, is
                        ' scaled by the safety factor.
                        resistance = factorOfSafety * project.SteelStrips(Index).Fy * areaWithLoss * section.ProjectInfo.UnitFactor
                        builder.Add_ThreeParameterMultiply(TextDecoder.Decode("", 57597), TextDecoder.Decode("", 61894), GeometryHelpers.ConfigTextTwo, "", TextDecoder.Decode("", 59957), TextDecoder.Decode("", 58823), TextDecoder.Decode("", 58803), TextDecoder.Decode("", 57441), CStr(Math.Round(resistance, section.ProjectInfo.ForceDecimals)), section.ProjectInfo.ForceUnit & TextDecoder.Decode("", 60814))
                    Else
                        ' Without a corrosion check, the full area from GetArea is used in the
                        ' same yield × area × UnitFactor formula.
                        resistance = factorOfSafety * project.SteelStrips(Index).Fy * project.SteelStrips(Index).GetArea() * section.ProjectInfo.UnitFactor
                        builder.Add_SimpleEqual(TextDecoder.Decode("", 58803), TextDecoder.Decode("", 59863), CStr(Math.Round(project.SteelStrips(Index).GetArea(), section.ProjectInfo.Precision)), section.ProjectInfo.AreaUnit & TextDecoder.Decode("", 58955))
                        builder.Add_ThreeParameterMultiply(TextDecoder.Decode("", 57597), TextDecoder.Decode("", 61894), GeometryHelpers.ConfigTextTwo, "", TextDecoder.Decode("", 59957), TextDecoder.Decode("", 58823), TextDecoder.Decode("", 58803), TextDecoder.Decode("", 59863), CStr(Math.Round(resistance, section.ProjectInfo.ForceDecimals)), section.ProjectInfo.ForceUnit & TextDecoder.Decode("", 60814))
                    End If
                Case 1
                    ' A zero effective width, such as the 0 Return_b_Geo gives for unlisted types,
                    ' falls back to Spacing before the width enters the resistance.
                    If widthB = BinaryResources.GetDouble(8) Then
                        widthB = Spacing
                    End If
                    builder.Add_SimpleText(TextDecoder.Decode("", 63125) & project.Connections(Index).Name)
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 59873), TextDecoder.Decode("", 57532), CStr(Math.Round(project.Connections(Index).ULS)), section.ProjectInfo.StrengthUnit & TextDecoder.Decode("", 57963))
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 59362), TextDecoder.Decode("", 58754), CStr(Math.Round(widthB, BinaryResources.GetInt(2))), section.ProjectInfo.LengthUnit & TextDecoder.Decode("", 58112))
                    ' Resistance is ULS × width / (rfC × rfD × rfI), scaled by the factor. For
                    ' example, factor 1, ULS 40, width 1 and factors 1.1, 1.2, 1.05 give 40 /
                    ' 1.386 ≈ 28.86.
                    resistance = factorOfSafety * project.Connections(Index).ULS * widthB / (rfC * rfD * rfI)
                    builder.Add_FractionTwoByTwo(TextDecoder.Decode("", 57597), TextDecoder.Decode("", 61894), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60216), "", TextDecoder.Decode("", 61545), TextDecoder.Decode("", 58754), "", TextDecoder.Decode("", 59601), TextDecoder.Decode("", 63077), "", TextDecoder.Decode("", 59802), TextDecoder.Decode("", 60372), "", CStr(Math.Round(resistance, section.ProjectInfo.ForceDecimals)), section.ProjectInfo.ForceUnit)
                Case 2
                    If widthB = BinaryResources.GetDouble(8) Then
                        widthB = Spacing
                    End If
                    builder.Add_SimpleText(TextDecoder.Decode("", 63125) & project.Connections(Index).Name)
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 59873), TextDecoder.Decode("", 63696), CStr(Math.Round(project.Connections(Index).ULS)), section.ProjectInfo.StrengthUnit & TextDecoder.Decode("", 59394))
                    builder.Add_SimpleEqual(TextDecoder.Decode("", 59362), TextDecoder.Decode("", 58754), CStr(Math.Round(widthB, BinaryResources.GetInt(2))), section.ProjectInfo.LengthUnit & TextDecoder.Decode("", 58112))
                    ' The geotextile resistance is computed from project.GeoTextiles(Index).LTS,
                    ' with the same width and reduction-factor divisor as the connection case.
                    resistance = factorOfSafety * project.GeoTextiles(Index).LTS * widthB / (rfC * rfD * rfI)
                    builder.Add_FractionTwoByTwo(TextDecoder.Decode("", 57597), TextDecoder.Decode("", 61894), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60216), "", TextDecoder.Decode("", 62634), TextDecoder.Decode("", 58754), "", TextDecoder.Decode("", 59601), TextDecoder.Decode("", 63077), "", TextDecoder.Decode("", 59802), TextDecoder.Decode("", 60372), "", CStr(Math.Round(resistance, section.ProjectInfo.ForceDecimals)), section.ProjectInfo.ForceUnit)
            End Select

            ' The capacity-loss ratio is applied only when UseCapacityLoss is set. A CapLoss that
            ' is missing or not positive leaves the resource default ratio.
            If parameters.UseCapacityLoss Then
                builder.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61129), CStr(Math.Round(capacityRatio, BinaryResources.GetInt(0))), TextDecoder.Decode("", 60869))
                resistance *= capacityRatio
                builder.Add_TwoParameterMultiply(TextDecoder.Decode("", 57597), TextDecoder.Decode("", 61894), GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 61129), TextDecoder.Decode("", 57597), TextDecoder.Decode("", 61894), CStr(Math.Round(resistance, section.ProjectInfo.ForceDecimals)), section.ProjectInfo.ForceUnit & TextDecoder.Decode("", 59726))
            End If

            ' Dividing by the factor removes the multiplier applied in the resistance formulas. A
            ' factor of 0 would give Infinity or NaN here.
            allowableForce = resistance / factorOfSafety
            builder.Add_FractionSimple(TextDecoder.Decode("", 57597), TextDecoder.Decode("", 59871), "", TextDecoder.Decode("", 57597), TextDecoder.Decode("", 61894), "", "", GeometryHelpers.ConfigTextTwo, TextDecoder.Decode("", 60216), "", "", CStr(Math.Round(resistance, section.ProjectInfo.ForceDecimals)), section.ProjectInfo.ForceUnit)
            Return resistance
        End Function

    End Class


#End Region

End Module
