Partial Module PileAnalysisModule4
    Partial Public Class PileAnalyzer

        ''' <summary>
        ''' Finds the soil layer at the plate position and the vertical effective stress there, then
        ''' asks the DCP record for an averaged bearing pressure over two zones. One zone lies on
        ''' each side of the plate elevation, each as deep as flangeOffset. Both pressures are
        ''' turned into forces through the plate area Ah. Everything is stored in the plateResults
        ''' arrays at stageIndex, and the compression capacity is returned. The tension capacity
        ''' goes back to the caller through the ByRef upliftPressure.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_DCP(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef stageIndex As Integer, ByRef stageSettings As StageListHelpers.StageSettings, ByRef options As FlowBoundaryHelpers.AnalysisOptions, ByRef boring As BoringHelpers.Boring, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef designCode As SoilCodeDefaults.SoilCodeSet, ByRef section As SummaryTableBuilder.DesignSection, ByRef useCustomLineMode As Boolean, ByRef pile As MOD_Helical.Helical_Pile, ByRef borehole As MOD_DCP.DCP_Record, ByRef sptBearing As SptAnalysis.SPT_Bearing_Analysis, ByRef upliftPressure As Double, ByRef report As FormulaFormatting.FractionBuilder, ByRef label As String, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef project As CountryLookup.ProjectModel) As Double
            upliftPressure = BinaryResources.GetDouble(8)
            Dim bearingPressure As Double
            Dim layer As New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))
            Dim cohesionRatio As Double
            Dim frictionRadians As Double
            Dim unitFactor As Double
            ' The cohesion divisor starts as a resource default. When the section's unit system
            ' index reaches the threshold, it is replaced by the project-wide GeneralInfo().w.
            unitFactor = BinaryResources.GetDouble(86)
            If section.ProjectInfo.UnitSystem >= BinaryResources.GetInt(3) Then
                unitFactor = CountryLookup.GeneralInfo().w
                CountryLookup.GeneralInfo()
            End If
            Dim stressRatio As Double
            Dim ratioAbove As Double
            Dim offsetAbove As Double
            Dim ratioBelow As Double
            Dim offsetBelow As Double
            Dim eurRatio As Double

            ' The looked-up layer replaces the placeholder built at declaration. All later
            ' strength values, and the layer stored in MySL, come from this soil at the plate's X
            ' and Z for this stage.
            layer = UnitConversions.SoilAt_XYZ(stageIndex, plateResults.X, plateResults.Z, section, boring, soilLayers, designCode, CBool(BinaryResources.GetInt(1)), useCustomLineMode, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project) 'get corresponding soil layer at X,Y,Z
            cohesionRatio = layer.Cohesion / unitFactor
            ' The angle is converted by the ratio of GetDouble(10) to GetDouble(90). Where PHI is
            ' stored, the inverse ratio is applied, so PHI ends up in the layer's original angle
            ' units, rounded.
            frictionRadians = layer.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            ' Any exception while storing the layer for this stage is swallowed, and the capacity
            ' calculation goes on without it.
            Try
                plateResults.MySL(stageIndex) = layer
            Catch ex As Exception
            End Try
            'get pore pressure
            Dim porePressure As Double = FlowBoundaryHelpers.Water_UatXYZ(stageIndex, section, plateResults.X, plateResults.Z, BinaryResources.GetDouble(8), section.ProjectInfo)
            Dim waterIndex As Integer
            ' The water surface elevation at the plate's X is passed, together with the pore
            ' pressure above, into the effective stress calculation.
            Dim waterElevation As Double = FlowBoundaryHelpers.Water_EL(stageIndex, plateResults.X, section, waterIndex) 'get water surface elevation
            ' The influence-zone factor depends on pile type: helical piles use GetDouble(83),
            ' others GetDouble(11).
            Dim offsetFactor As Double = BinaryResources.GetDouble(11)
            If pile.IsHelical() Then
                offsetFactor = BinaryResources.GetDouble(83)
            End If

            ' The zone depth scales linearly with plate diameter converted by Span. Doubling D
            ' doubles the distance averaged on each side of the plate.
            Dim flangeOffset As Double = plateResults.D * section.ProjectInfo.Span * offsetFactor
            ' This vertical effective stress has two uses. It divides the bearing pressure to give
            ' nQ, and it is stored as V_SVE, which LimitTensionToPercentOfVerticalEffectiveStress
            ' later reads to cap tension.
            Dim verticalStress As Double = SurfaceCalculations.SVE(stageIndex, plateResults.X, plateResults.Z, waterElevation, porePressure, boring, BinaryResources.GetInt(0), section.ProjectInfo.UnitSystem, soilLayers, section, CBool(BinaryResources.GetInt(0)), useCustomLineMode, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project)
            ' Writes to the report the compression zone being averaged, from the plate elevation
            ' down to Z minus flangeOffset, just before the DCP call that works on it.
            report.Add_SimpleText("Soil layer elevation = " & Math.Round(plateResults.Z, BinaryResources.GetInt(2)) & CountryLookup.GeneralInfo().pan & TextDecoder.Decode("", 62929) & Math.Round(plateResults.Z - flangeOffset, BinaryResources.GetInt(2)) & CountryLookup.GeneralInfo().pan)

            ' Bearing (compression) pressure for the zone offset by +flangeOffset. Through ByRef
            ' arguments this call also fills ratioAbove, offsetAbove, MyNSPT(stageIndex) and
            ' eurRatio, and it writes its own steps into the report.
            bearingPressure = borehole.GetAverageBearingPressure(stageIndex, section, stageSettings, boring, soilLayers, designCode, sptBearing, plateResults.Z, plateResults.X, BinaryResources.GetDouble(11), flangeOffset,
                                               useCustomLineMode, CBool(BinaryResources.GetInt(0)), ratioAbove, offsetAbove, plateResults.MyNSPT(stageIndex),
                                               report, pile.PileInstallMethod, eurRatio, project)

            ' Writes to the report the uplift zone, from the plate elevation up to Z plus
            ' flangeOffset, ahead of the mirrored DCP call.
            report.Add_SimpleText("Soil layer elevation = " & Math.Round(plateResults.Z, BinaryResources.GetInt(2)) & CountryLookup.GeneralInfo().pan & TextDecoder.Decode("", 62929) & Math.Round(plateResults.Z + flangeOffset, BinaryResources.GetInt(2)) & CountryLookup.GeneralInfo().pan)
            ' The same averaging with the offset negated gives the uplift pressure. This call
            ' fills ratioBelow, offsetBelow and MyNSPT_TENS. eurRatio is passed to both calls, so
            ' the value later stored is whatever it holds after this second call.
            upliftPressure = borehole.GetAverageBearingPressure(stageIndex, section, stageSettings, boring, soilLayers, designCode, sptBearing, plateResults.Z, plateResults.X, BinaryResources.GetDouble(11), -flangeOffset,
                                               useCustomLineMode, CBool(BinaryResources.GetInt(0)), ratioBelow, offsetBelow, plateResults.MyNSPT_TENS(stageIndex),
                                               report, pile.PileInstallMethod, eurRatio, project)
            ' Pressures are kept only when the vertical effective stress exceeds GetDouble(8).
            ' Otherwise both pressures are reset to that same constant, and stressRatio keeps its
            ' Double default of 0, which is then stored as nQ.
            If verticalStress > BinaryResources.GetDouble(8) Then
                ' nQ is the averaged bearing pressure divided by the vertical effective stress,
                ' plus GetDouble(9). It is rounded only for the report; the stored value keeps
                ' full precision.
                stressRatio = bearingPressure / verticalStress + BinaryResources.GetDouble(9)
                report.Add_OneParameterMergeTwoParameterFraction(TextDecoder.Decode("", 58675), TextDecoder.Decode("", 57681), TextDecoder.Decode("", 63712), "", TextDecoder.Decode("", 59334), TextDecoder.Decode("", 57681), TextDecoder.Decode("", 62882), GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 58235), Math.Round(stressRatio, BinaryResources.GetInt(2)), TextDecoder.Decode("", 58186))
            Else
                bearingPressure = BinaryResources.GetDouble(8)
                upliftPressure = BinaryResources.GetDouble(8)
            End If
            ' Pressure times plate area gives a force. For example, 500 on Ah = 0.07 gives 35. The
            ' return value, CAPGEOULT and CAPGEOULT_TENS are therefore forces.
            bearingPressure = bearingPressure * plateResults.Ah
            upliftPressure = upliftPressure * plateResults.Ah
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60691), label & "Soil Friction Angle (Deg) = ", TextDecoder.Decode("", 57681), TextDecoder.Decode("", 59997), TextDecoder.Decode("", 63299), TextDecoder.Decode("", 61404), Math.Round(bearingPressure, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.UnitName)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 60691), label & "Soil Friction Angle (Deg) = ", TextDecoder.Decode("", 57681), TextDecoder.Decode("", 59850), TextDecoder.Decode("", 63299), TextDecoder.Decode("", 61404), Math.Round(upliftPressure, BinaryResources.GetInt(2)), CountryLookup.Project3D.GeneralInfo.UnitName)

            ' Esoil and Gsoil receive the ByRef outputs of the compression-zone call.
            plateResults.Esoil(stageIndex) = ratioAbove
            plateResults.Gsoil(stageIndex) = offsetAbove
            plateResults.MySL(stageIndex).EurRatio = eurRatio
            ' The inverse of the earlier angle conversion restores the layer's friction angle
            ' units before rounding for storage.
            plateResults.PHI(stageIndex) = Math.Round(frictionRadians * BinaryResources.GetDouble(90) / BinaryResources.GetDouble(10), BinaryResources.GetInt(2))
            plateResults.c(stageIndex) = cohesionRatio
            plateResults.nQ(stageIndex) = stressRatio
            plateResults.V_SVE(stageIndex) = verticalStress
            ' These two stored capacities are the inputs that the tension cap and later capacity
            ' steps read for the same stageIndex, so this function must run first for that stage.
            plateResults.CAPGEOULT(stageIndex) = bearingPressure
            plateResults.CAPGEOULT_TENS(stageIndex) = upliftPressure
            Return bearingPressure
        End Function

        ''' <summary>
        ''' Caps the stored uplift capacity at plate area times a fraction of the stored vertical
        ''' effective stress. The fraction is the setting PercentMaxUpliftSVE divided by
        ''' GetDouble(88). It reads V_SVE and CAPGEOULT_TENS, so it is meaningful only after
        ''' CalculatePlateCapGEO_ULT_DCP has filled them for this stageIndex. Every step is echoed
        ''' to the report.
        ''' </summary>
        Public Sub LimitTensionToPercentOfVerticalEffectiveStress(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef stageIndex As Integer, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef report As FormulaFormatting.FractionBuilder)

            Dim stressLimit As Double, tensionLimit As Double
            ' The stress limit is computed once here and reused both for the report and for the
            ' force limit below.
            stressLimit = plateResults.V_SVE(stageIndex) * settings.PercentMaxUpliftSVE / BinaryResources.GetDouble(88) 'apply the max ratio factor
            report.Add_SimpleText(TextDecoder.Decode("", 59805))
            report.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61280), Math.Round(plateResults.V_SVE(stageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(3)), CountryLookup.Project3D.GeneralInfo.UnitName)
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 59893), TextDecoder.Decode("", 61141), Math.Round(settings.PercentMaxUpliftSVE / BinaryResources.GetDouble(88), BinaryResources.GetInt(2)), "", GeometryHelpers.ConfigTextFour, TextDecoder.Decode("", 61280), Math.Round(stressLimit, CountryLookup.Project3D.GeneralInfo.RoundingDigits + BinaryResources.GetInt(3)), CountryLookup.Project3D.GeneralInfo.UnitName)
            ' Multiplying by the same Ah used for the capacity keeps both sides of the comparison
            ' as forces.
            tensionLimit = plateResults.Ah * stressLimit
            report.Add_TwoParameterMultiply(TextDecoder.Decode("", 63132), TextDecoder.Decode("", 61141), TextDecoder.Decode("", 58042), TextDecoder.Decode("", 58596), TextDecoder.Decode("", 59893), TextDecoder.Decode("", 61141), Math.Round(tensionLimit, CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)
            ' Math.Min can only lower the capacity. For example, a stored 120 with a limit of 90
            ' becomes 90, while with a limit of 150 it stays 120.
            plateResults.CAPGEOULT_TENS(stageIndex) = Math.Min(plateResults.CAPGEOULT_TENS(stageIndex), tensionLimit)
            report.Add_SimpleEqual(TextDecoder.Decode("", 63132), TextDecoder.Decode("", 57436), Math.Round(plateResults.CAPGEOULT_TENS(stageIndex), CountryLookup.Project3D.GeneralInfo.RoundingDigits), CountryLookup.Project3D.GeneralInfo.b)

        End Sub

        ''' <summary>
        ''' Sets the CPT averaging window around the plate tip through the ByRef upperDepth and
        ''' lowerDepth. Each offset is a multiple of the plate diameter times the absolute sine of
        ''' the pile angle, so the window shrinks as the pile tilts away from the orientation where
        ''' that sine is largest. Every depth is clamped to at least GetDouble(8).
        ''' </summary>
        Public Sub GetCPT_EslamiFellenius_DepthAboveAndBelowTip(ByRef sounding As CptAnalysis.CptSounding, ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef projectInfo As ProjectInfoHelper.ProjectInfo2, ByRef tipDepth As Double, ByRef upperDepth As Double, ByRef lowerDepth As Double, ByRef pile As MOD_Helical.Helical_Pile)
            Dim diameter As Double = plateResults.D * projectInfo.Span
            Dim distanceFactor As Double = BinaryResources.GetDouble(93)
            ' Default window: GetDouble(93) diameters above the tip and GetDouble(15) diameters
            ' below it.
            upperDepth = Math.Max(BinaryResources.GetDouble(8), tipDepth - distanceFactor * diameter * Math.Abs(Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
            lowerDepth = Math.Max(BinaryResources.GetDouble(8), tipDepth + BinaryResources.GetDouble(15) * diameter * Math.Abs(Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))

            Dim qtAbove As Double
            Dim qtBelow As Double
            Dim qtFarBelow As Double
            ' A second pair of probe depths is used only for the layering check below. It reaches
            ' GetDouble(15) diameters above and GetDouble(83) diameters below.
            Dim depthAbove As Double = Math.Max(BinaryResources.GetDouble(8), tipDepth - BinaryResources.GetDouble(15) * diameter * Math.Abs(Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
            Dim depthBelow As Double = Math.Max(BinaryResources.GetDouble(8), tipDepth + BinaryResources.GetDouble(83) * diameter * Math.Abs(Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
            ' Findaverage_qt returns through its third argument. qtAbove covers the probe zone
            ' above the tip, qtBelow the default zone below, and qtFarBelow the deeper probe zone.
            sounding.Findaverage_qt(depthAbove, tipDepth, qtAbove)
            sounding.Findaverage_qt(tipDepth, lowerDepth, qtBelow)
            sounding.Findaverage_qt(tipDepth, depthBelow, qtFarBelow)
            ' The upper bound is recomputed with factor GetDouble(11) only when two things hold.
            ' Soil above must exceed GetDouble(102) times the near-below average, and the
            ' far-below average must exceed GetDouble(50) times it. lowerDepth is never changed by
            ' this check.
            If qtAbove > BinaryResources.GetDouble(102) * qtBelow Then
                If qtFarBelow > BinaryResources.GetDouble(50) * qtBelow Then
                    distanceFactor = BinaryResources.GetDouble(11)
                    upperDepth = Math.Max(BinaryResources.GetDouble(8), tipDepth - distanceFactor * diameter * Math.Abs(Math.Sin(pile.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))))
                End If
            End If
        End Sub

        ''' <summary>
        ''' Weights each station's side and uplift resistance factors, chosen by soil type, code and
        ''' case, by the station's tf_cylinder and averages them. For example, weights 2 and 3 with
        ''' factors 0.6 and 0.8 give (1.2 + 2.4) / 5 = 0.72. When the total weight does not exceed
        ''' GetDouble(8), both outputs are left as the caller passed them.
        ''' </summary>
        Public Sub ReturnEquivalentPhi_AASHTOtype(ByRef sideResistance As Double, ByRef upliftResistance As Double, ByRef point As MOD_HelicalPileResults.StressPoint, ByRef resistanceFactor As SoilCodeDefaults.PileResistanceFactor, ByRef codeIndex As Integer, ByRef caseIndex As Integer)
            Dim layerIndex As Integer
            ' Initialising a Double to Nothing gives 0, so the running sums start empty.
            Dim sideSum As Double = Nothing
            Dim weightSum As Double = Nothing
            Dim upliftSum As Double = Nothing

            ' tf_cylinder is indexed alongside SL, so it must have at least as many entries as SL
            ' along this dimension.
            For layerIndex = BinaryResources.GetInt(1) To point.SL.GetUpperBound(BinaryResources.GetInt(1))
                sideSum += point.tf_cylinder(layerIndex) * resistanceFactor.Return_SideResist(point.SL(layerIndex).SoilType, codeIndex, caseIndex)
                upliftSum += point.tf_cylinder(layerIndex) * resistanceFactor.Return_SideResistUplift(point.SL(layerIndex).SoilType, codeIndex, caseIndex)
                weightSum += point.tf_cylinder(layerIndex)
            Next layerIndex
            If weightSum > BinaryResources.GetDouble(8) Then
                sideResistance = sideSum / weightSum
                upliftResistance = upliftSum / weightSum
            End If

        End Sub

        ''' <summary>
        ''' Same weighted average, restricted to stations no farther than maxDistance from the
        ''' start. The loop exits at the first station beyond that distance, so any later station is
        ''' skipped even if it lies closer.
        ''' </summary>
        Public Sub ReturnEquivalentPhi_AASHTOtype(ByRef sideResistance As Double, ByRef upliftResistance As Double, ByRef point As MOD_HelicalPileResults.StressPoint, ByRef resistanceFactor As SoilCodeDefaults.PileResistanceFactor, ByRef codeIndex As Integer, ByRef caseIndex As Integer, ByRef maxDistance As Double)
            Dim layerIndex As Integer
            Dim sideSum As Double = Nothing
            Dim weightSum As Double = Nothing
            Dim upliftSum As Double = Nothing

            For layerIndex = BinaryResources.GetInt(1) To point.SL.GetUpperBound(BinaryResources.GetInt(1))
                If StressPointDistanceFromStart(layerIndex, point) > maxDistance Then Exit For
                sideSum += point.tf_cylinder(layerIndex) * resistanceFactor.Return_SideResist(point.SL(layerIndex).SoilType, codeIndex, caseIndex)
                upliftSum += point.tf_cylinder(layerIndex) * resistanceFactor.Return_SideResistUplift(point.SL(layerIndex).SoilType, codeIndex, caseIndex)
                weightSum += point.tf_cylinder(layerIndex)
            Next layerIndex
            If weightSum > BinaryResources.GetDouble(8) Then
                sideResistance = sideSum / weightSum
                upliftResistance = upliftSum / weightSum
            End If

        End Sub

        ''' <summary>
        ''' Resets tf_cylinder to GetDouble(8) outside the stretch bounded by the plates, so that
        ''' only stations between plates keep cylinder strength. Station offsets from the start are
        ''' compared with the 3D offsets of the first and last plate from the first station.
        ''' </summary>
        Public Sub SetCylinderStrenghtToZero(ByRef point As MOD_HelicalPileResults.StressPoint, ByRef pile As MOD_Helical.Helical_Pile)
            Dim pointIndex As Integer
            Dim lastPlate As Integer
            Dim firstIndex As Integer
            Dim lastIndex As Integer
            Dim startX As Double
            Dim startZ As Double
            Dim lastPlateDistance As Double
            Dim firstPlateDistance As Double
            ' When MyPlates' upper bound is 0, every station is reset and nothing further is
            ' computed.
            If pile.MyPlates.GetUpperBound(BinaryResources.GetInt(1)) = 0 Then
                For pointIndex = BinaryResources.GetInt(1) To point.X.GetUpperBound(BinaryResources.GetInt(1))
                    point.tf_cylinder(pointIndex) = BinaryResources.GetDouble(8)
                Next pointIndex
                Exit Sub
            End If
            lastPlate = pile.MyPlates.GetUpperBound(BinaryResources.GetInt(1))
            startX = point.X(BinaryResources.GetInt(1))
            startZ = point.Z(BinaryResources.GetInt(1))
            lastPlateDistance = Math.Sqrt((pile.MyPlates(lastPlate).X - startX) ^ BinaryResources.GetDouble(11) + (pile.MyPlates(lastPlate).Z - startZ) ^ BinaryResources.GetDouble(11) + (pile.MyPlates(lastPlate).Y - point.Y(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
            firstPlateDistance = Math.Sqrt((pile.MyPlates(BinaryResources.GetInt(1)).X - startX) ^ BinaryResources.GetDouble(11) + (pile.MyPlates(BinaryResources.GetInt(1)).Z - startZ) ^ BinaryResources.GetDouble(11) + (pile.MyPlates(BinaryResources.GetInt(1)).Y - point.Y(BinaryResources.GetInt(1))) ^ BinaryResources.GetDouble(11))
            ' The forward scan finds the first station farther from the start than the last plate.
            ' If there is none, firstIndex keeps its default of 0.
            For pointIndex = BinaryResources.GetInt(1) To point.X.GetUpperBound(BinaryResources.GetInt(1))
                If StressPointDistanceFromStart(pointIndex, point) > lastPlateDistance Then
                    firstIndex = pointIndex - BinaryResources.GetInt(0)
                    Exit For
                End If
            Next pointIndex
            lastIndex = point.X.GetUpperBound(BinaryResources.GetInt(1))
            ' The backward scan stops at firstIndex and finds the deepest station closer than the
            ' first plate. If there is none, lastIndex stays at the upper bound and the second
            ' reset block is skipped.
            For pointIndex = point.X.GetUpperBound(BinaryResources.GetInt(1)) To firstIndex Step -1
                If StressPointDistanceFromStart(pointIndex, point) < firstPlateDistance Then
                    lastIndex = pointIndex + BinaryResources.GetInt(0)
                    Exit For
                End If
            Next pointIndex
            If firstIndex > BinaryResources.GetInt(1) Then
                For pointIndex = BinaryResources.GetInt(1) To firstIndex
                    point.tf_cylinder(pointIndex) = BinaryResources.GetDouble(8)
                Next pointIndex
            End If
            If lastIndex < point.X.GetUpperBound(BinaryResources.GetInt(1)) Then
                For pointIndex = lastIndex To point.X.GetUpperBound(BinaryResources.GetInt(1))
                    point.tf_cylinder(pointIndex) = BinaryResources.GetDouble(8)
                Next pointIndex
            End If
        End Sub

        ''' <summary>
        ''' Builds a profile of effective diameter along the stress-point stations, between the
        ''' plates, with a floor of helix.Dp times Span. It converts each station's unit friction
        ''' into a torque rate and integrates that rate between the plate offsets. When MyPlates'
        ''' upper bound is 0, the If is skipped and the function returns its Double default of 0.
        ''' </summary>
        Public Function Return_InstallationTorque(ByRef helix As MOD_Helical.Helical_Anchor, ByRef section As SummaryTableBuilder.DesignSection, ByRef point As MOD_HelicalPileResults.StressPoint, ByRef pile As MOD_Helical.Helical_Pile) As Double

            'Installation Torque
            Dim lastPlate As Integer = pile.MyPlates.GetUpperBound(BinaryResources.GetInt(1))
            If lastPlate <> 0 Then
                Dim lastPoint As Integer = point.Z.GetUpperBound(BinaryResources.GetInt(1))
                Dim stationDistance(lastPoint) As Double, stationDiameter(lastPoint) As Double
                Dim index As Integer
                Dim plateDistance(lastPlate) As Double, plateDiameter(lastPlate) As Double
                Dim plateIndex As Integer
                Dim minDiameter As Double = helix.Dp * section.ProjectInfo.Span
                ' Plates are read in reverse, so plateDistance and plateDiameter at index k
                ' describe plate lastPlate minus k. The tables are therefore ordered opposite to
                ' MyPlates.
                For index = lastPlate To BinaryResources.GetInt(1) Step -1
                    plateIndex = lastPlate - index
                    plateDistance(plateIndex) = Math.Sqrt((point.X(BinaryResources.GetInt(1)) - pile.MyPlates(index).X) ^ BinaryResources.GetDouble(11) + (point.Z(BinaryResources.GetInt(1)) - pile.MyPlates(index).Z) ^ BinaryResources.GetDouble(11) + (point.Y(BinaryResources.GetInt(1)) - pile.MyPlates(index).Y) ^ BinaryResources.GetDouble(11))
                    plateDiameter(plateIndex) = (pile.MyPlates(index).D * section.ProjectInfo.Span)
                Next index
                For index = BinaryResources.GetInt(1) To lastPoint Step BinaryResources.GetInt(0)
                    stationDistance(index) = StressPointDistanceFromStart(index, point)
                    ' Stations before the first tabulated plate take its diameter, and stations
                    ' past the last take the last plate's diameter. Only stations in between are
                    ' interpolated by Find_VALatX.
                    If stationDistance(index) <= plateDistance(BinaryResources.GetInt(1)) Then
                        stationDiameter(index) = plateDiameter(BinaryResources.GetInt(1))
                    ElseIf stationDistance(index) >= plateDistance(lastPlate) Then
                        stationDiameter(index) = plateDiameter(lastPlate)
                    Else
                        GeometryHelpers.Find_VALatX(plateDistance, plateDiameter, stationDistance(index), stationDiameter(index), BinaryResources.GetInt(1))
                    End If
                    ' The floor applies everywhere. For example, an interpolated 0.25 with Dp
                    ' times Span of 0.3 becomes 0.3.
                    stationDiameter(index) = Math.Max(stationDiameter(index), minDiameter)
                Next index
                ' The end stations are pinned: the first at distance GetDouble(8) and the last at
                ' the pile's Lfix. Each end takes its end plate's diameter, floored at the
                ' minimum.
                stationDistance(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                stationDiameter(BinaryResources.GetInt(1)) = Math.Max(plateDiameter(BinaryResources.GetInt(1)), minDiameter)
                stationDistance(lastPoint) = pile.Lfix
                stationDiameter(lastPoint) = Math.Max(plateDiameter(lastPlate), minDiameter)

                Dim torqueRate(lastPoint) As Double, slopeAngle(lastPoint) As Double
                slopeAngle(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                For index = BinaryResources.GetInt(0) To lastPoint Step BinaryResources.GetInt(0)
                    ' Each slope comes from the angle of the line joining the previous station's
                    ' distance and scaled diameter to the current one's. The first slope is preset
                    ' and not recomputed.
                    slopeAngle(index) = GeometryHelpers.FindAnglefromX(stationDistance(index - BinaryResources.GetInt(0)), stationDiameter(index - BinaryResources.GetInt(0)) / BinaryResources.GetDouble(11), stationDistance(index), stationDiameter(index) / BinaryResources.GetDouble(11))
                Next index
                For index = BinaryResources.GetInt(1) To lastPoint
                    ' Where tf_cylinder exceeds GetDouble(8), the cylinder friction drives the
                    ' torque; otherwise tf_shaft does. Stations reset by SetCylinderStrenghtToZero
                    ' hold exactly that constant, so they fall back to shaft friction.
                    If point.tf_cylinder(index) > BinaryResources.GetDouble(8) Then
                        torqueRate(index) = stationDiameter(index) * point.tf_cylinder(index) * BinaryResources.GetDouble(10) * Math.Abs(Math.Cos(slopeAngle(index))) * stationDiameter(index) / BinaryResources.GetDouble(11)
                    Else
                        torqueRate(index) = stationDiameter(index) * point.tf_shaft(index) * BinaryResources.GetDouble(10) * Math.Abs(Math.Cos(slopeAngle(index))) * stationDiameter(index) / BinaryResources.GetDouble(11)
                    End If
                Next index
                ' Integral_Array integrates the torque rate over station distance, limited to the
                ' span between the first and last tabulated plate offsets.
                Return_InstallationTorque = GeometryHelpers.Integral_Array(stationDistance, torqueRate, plateDistance(BinaryResources.GetInt(1)), plateDistance(lastPlate))
            End If

        End Function

        ''' <summary>
        ''' Estimates uplift resistance from the weight of a soil cone above the plate. It finds
        ''' where the pile axis meets the ground, then walks along the axis from the plate in fixed
        ''' steps. At each step the cone widens with the local friction angle, capped at a maximum
        ''' width, and a slice weight is added. The sum is scaled by ProjectInfo.Gap. Every early
        ''' exit returns GetDouble(8) through the Done label.
        ''' </summary>
        Public Function ConeWedgeWeightResistance(ByRef plateResults As MOD_Helical.HelicPlateResults, ByRef pile As MOD_Helical.Helical_Pile, ByRef section As SummaryTableBuilder.DesignSection, ByRef stageIndex As Integer, ByRef soilLayers As List(Of EarthPressure.SoilLayer2), ByRef designCode As SoilCodeDefaults.SoilCodeSet, ByRef settings As MOD_HelicalPileAnalysisSettings.Helical_Analysis_Settings, ByRef project As CountryLookup.ProjectModel) As Double

            Dim result As Double
            Dim intersectX As Double
            Dim intersectZ As Double
            Dim totalWeight As Double
            Dim waterLevel As Double = FlowBoundaryHelpers.Y_water(stageIndex, section.Stages(stageIndex).WaterData, plateResults.X, plateResults.X)
            Dim porePressure As Double = BinaryResources.GetDouble(8)
            Dim tangent As Double
            Dim diameter As Double
            Dim coneWidth As Double
            Dim maxWidth As Double
            Dim stepLength As Double
            Dim unitWeight As Double
            Dim widthIncrement As Double
            Dim walkX As Double
            Dim walkZ As Double
            Dim sliceWeight As Double
            Dim verticalStress As Double
            verticalStress = SurfaceCalculations.SVE(stageIndex, plateResults.X, plateResults.Z, waterLevel, porePressure, project.Borings(section.BoringIndex), BinaryResources.GetInt(1), section.ProjectInfo.UnitSystem, soilLayers, section, CBool(BinaryResources.GetInt(1)),
                        section.UseCustomLineMode, designCode, CBool(BinaryResources.GetInt(1)), project)
            ' Returns at once when there is no positive vertical effective stress at the plate.
            If verticalStress <= BinaryResources.GetDouble(8) Then result = BinaryResources.GetDouble(8) : GoTo Done

            ' When the rounded sine of the pile angle equals GetDouble(9), the axis meets the
            ' ground straight above the plate's X. Otherwise the intersection comes from the line
            ' through the plate with the angle's tangent.
            If Math.Round(Math.Sin(GeometryHelpers.ToRadians(pile.Angle)), BinaryResources.GetInt(3)) = BinaryResources.GetDouble(9) Then
                intersectX = plateResults.X
                intersectZ = SurfaceCalculations.Y_SurfaceGeneral(stageIndex, plateResults.X, section)
            Else
                tangent = Math.Tan(GeometryHelpers.ToRadians(pile.Angle))
                If StageArrayUtils.Find_Line_StageIntersection(BinaryResources.GetInt(0), plateResults.X, plateResults.Z, tangent, section.Stages(stageIndex), intersectX, intersectZ) = False Then result = BinaryResources.GetDouble(8) : GoTo Done
            End If
            ' Gives no resistance when the ground intersection is not above the plate elevation.
            If intersectZ <= plateResults.Z Then result = BinaryResources.GetDouble(8) : GoTo Done

            diameter = plateResults.D * section.ProjectInfo.Span
            ' The maximum cone width defaults to GetDouble(86) diameters. The setting's
            ' UpliftDiameterLimit replaces it only when UpliftDiameterMethod equals GetInt(0).
            maxWidth = BinaryResources.GetDouble(86) * diameter
            If settings.UpliftDiameterMethod = BinaryResources.GetInt(0) Then maxWidth = settings.UpliftDiameterLimit * diameter
            stepLength = BinaryResources.GetDouble(17)
            ' The step length depends on the unit system, and the width increment starts equal to
            ' it.
            If section.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then stepLength = BinaryResources.GetDouble(1)
            widthIncrement = stepLength
            walkX = plateResults.X
            walkZ = plateResults.Z
            coneWidth = diameter
            ' This average overburden unit weight only lets the loop start when it is positive.
            ' Each pass overwrites it before any slice uses it.
            unitWeight = verticalStress / Math.Abs(intersectZ - plateResults.Z)
            ' The walk ends when the unit weight at the current step is not above GetDouble(8).
            Do While unitWeight > BinaryResources.GetDouble(8)
                Dim layer As New EarthPressure.SoilLayer2(CBool(BinaryResources.GetInt(1)))

                walkX = walkX + stepLength * System.Math.Cos(GeometryHelpers.ToRadians(pile.Angle))
                walkZ = walkZ + stepLength * System.Math.Sin(GeometryHelpers.ToRadians(pile.Angle))
                layer = UnitConversions.SoilAt_XYZ(stageIndex, walkX, walkZ, section, project.Borings(section.BoringIndex), soilLayers, designCode, CBool(BinaryResources.GetInt(0)), section.UseCustomLineMode, CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)), project)
                Dim frictionAngle As Double = layer.FrictionAngle
                ' A layer of soil type GetInt(0) with friction angle equal to GetDouble(8) is
                ' given the substitute angle GetDouble(231), so the cone still widens.
                If layer.FrictionAngle = BinaryResources.GetDouble(8) And layer.SoilType = BinaryResources.GetInt(0) Then
                    frictionAngle = BinaryResources.GetDouble(231)
                End If
                widthIncrement = BinaryResources.GetDouble(11) * stepLength * Math.Tan(frictionAngle)
                ' The submerged value is the total unit weight minus the section water Height,
                ' kept at or above GetDouble(8). It is replaced by the dry unit weight when the
                ' step lies above the water level found at that point.
                unitWeight = Math.Max(layer.UnitWeightTotal - section.Water().Height, BinaryResources.GetDouble(8))
                coneWidth = coneWidth + widthIncrement
                ' Once the cone reaches maxWidth it stops growing, and later slices use that
                ' width.
                coneWidth = Math.Min(coneWidth, maxWidth)
                waterLevel = FlowBoundaryHelpers.Y_water(stageIndex, section.Stages(stageIndex).WaterData, walkX, walkZ)
                If walkZ > waterLevel Then unitWeight = layer.UnitWeightDry
                ' Each slice combines the current cone width and the plate diameter with the step
                ' length and the step's unit weight, so wider cones and heavier soil add more.
                sliceWeight = BinaryResources.GetDouble(231) * (coneWidth ^ BinaryResources.GetDouble(11) + diameter ^ BinaryResources.GetDouble(11)) * stepLength * unitWeight / BinaryResources.GetDouble(11)
                totalWeight = totalWeight + sliceWeight
            Loop
            ' The accumulated weight is scaled by ProjectInfo.Gap before it is returned.
            totalWeight = totalWeight * section.ProjectInfo.Gap
            result = totalWeight
' Every early exit sets result before jumping here, so the function always returns the value
' assigned along its path.
Done:
            ConeWedgeWeightResistance = result
        End Function

    End Class

End Module
