' Loads pile analysis settings from an XML element in two passes. First, a fixed subset of
' settings is reset to values fetched by index from BinaryResources. Two depth values are swapped
' for a second pair when the general info's unit system exceeds a resource value. Then each child
' element is matched by local name, and its text is converted into the matching setting,
' overriding the reset. Settings that get no reset and have no tag in the XML keep whatever they
' held before the call. Nested objects (adhesion data, multiplier table, risk rating and down-drag
' settings) parse their own XML.
Imports System.Math
Imports vb = Microsoft.VisualBasic
Imports System.Collections.Concurrent

Partial Module PileAnalysisModule3

    Partial Public Class PileAnalysisSettings

        ''' <summary>
        ''' The reset block must run before the loop, because the loop only overrides tags that are
        ''' present, and the reset supplies the value for any of those settings the file omits. If
        ''' CDbl, CInt or CBool fails on a tag's text, the exception leaves the method with the
        ''' settings partly loaded: earlier tags are applied and later ones are not.
        ''' </summary>
        Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)

            ' Integer resources become Booleans by comparing with zero, so any nonzero resource
            ' value yields True.
            Me.IncludeTipResistance = BinaryResources.GetInt(0) <> 0
            Me.OptionLimitBearingDgamma = BinaryResources.GetInt(1) <> 0
            Me.LimitFactorBearingDgamma = BinaryResources.GetDouble(11)

            Me.PerformDepthAnalysis = BinaryResources.GetInt(1) <> 0
            Me.DefineCapFromSettlement = BinaryResources.GetInt(1) <> 0

            ' These two depth settings are read from one pair of resources here and may be
            ' replaced by a second pair just below.
            Me.DeltaDepth = BinaryResources.GetDouble(9)
            Me.MaxDepth = BinaryResources.GetDouble(97)
            ' When the unit system compares greater than the resource value, both depth values are
            ' replaced together from the second pair; otherwise the first pair stands. A
            ' DeltaDepth or MaxDepth tag in the XML still overrides either choice.
            If CountryLookup.GeneralInfo().UnitSystem > BinaryResources.GetInt(0) Then
                Me.DeltaDepth = BinaryResources.GetDouble(17)
                Me.MaxDepth = BinaryResources.GetDouble(94)
            End If
            Me.PerformSettlementAnalysis = BinaryResources.GetInt(1) <> 0
            Me.ConsiderDisturbanceEffects = BinaryResources.GetInt(0) <> 0

            Me.Settlement_Shaft_RM = BinaryResources.GetDouble(15)
            Me.Settlement_Shaft_EXP = BinaryResources.GetDouble(9)
            Me.Settlement_IncludeCorrosion = BinaryResources.GetInt(1) <> 0

            ' Unlike the flags around it, this resource value is kept as an Integer rather than
            ' compared with zero.
            Me.SoilFrictionFromSPT = BinaryResources.GetInt(1)
            Me.Soil_EstimateE_FromSPT = BinaryResources.GetInt(1) <> 0
            Me.Soil_EstimateSu_FromSPT = BinaryResources.GetInt(1) <> 0

            Me.BearingCapacityFormulation = BinaryResources.GetInt(1)

            Me.IncludeSidewallFriction = BinaryResources.GetInt(1) <> 0
            Me.Settlement_EXP_Rf = BinaryResources.GetDouble(247)
            Me.CPT_fs_PercentToUpper = BinaryResources.GetDouble(288)
            Me.Use_AdditionalMultipliersOnShaft = BinaryResources.GetInt(1) <> 0
            Me.MULT_Shaft_Cohesion = BinaryResources.GetDouble(9)
            Me.MULT_Shaft_Friction = BinaryResources.GetDouble(9)
            ' A new table replaces any table from an earlier load, so a PileSTR element is read
            ' into this new object. Without that element the table stays as newly constructed, and
            ' PileSTRcode stays at -1 unless its own tag sets it.
            Me.Multipliers = New DepthMultiplierTable()
            Me.PileSTRcode = -1

            Me.DrilledPile_SteelADH = BinaryResources.GetDouble(111)

            Me.DrilledPile_NcrRock = BinaryResources.GetDouble(101)
            Me.DrilledPile_QRockMethod = BinaryResources.GetInt(0)
            Me.DrilledPile_MethodSideRock = BinaryResources.GetInt(0)

            Me.DrilledPile_Cfactor_Rock = BinaryResources.GetDouble(58)
            Me.UseMobAxialForSTRcheckAxial = BinaryResources.GetInt(1) <> 0
            Me.CPT_TipSearchMethod = BinaryResources.GetInt(1)
            Me.CPT_SearchD_belowTip = BinaryResources.GetDouble(15)
            Me.CPT_SearchD_aboveTip = BinaryResources.GetDouble(15)
            Me.FDOT_LimeStoneMethod = BinaryResources.GetInt(1)
            ' Tags are matched by local name and there is no Case Else, so unknown elements are
            ' skipped silently. If a tag repeats, the last occurrence wins; apart from repeats,
            ' the order of tags in the file does not affect the result.
            For Each subNode As Xml.XmlNode In xL.ChildNodes
                Select Case subNode.LocalName
                    Case "DFRP"
                        ' DfrPrimary and DfrCurrent get no reset before the loop, so without their
                        ' tags they keep their previous values.
                        Me.DfrPrimary = CDbl(subNode.InnerText)
                    Case "DFRC"
                        Me.DfrCurrent = CDbl(subNode.InnerText)
                    Case "FS_HelicalBearing"
                        Me.FS_HelicalBearing = CDbl(subNode.InnerText)
                    Case "FS_HelicalShaft"
                        Me.FS_HelicalShaft = CDbl(subNode.InnerText)
                    Case "UseLimitingEffectiveStress"
                        ' CBool accepts "True" or "False" text, or numeric text where any nonzero
                        ' number gives True; other text throws.
                        Me.UseLimitingEffectiveStress = CBool(subNode.InnerText)
                    Case "LimitSVE"
                        Me.LimitSVE = CDbl(subNode.InnerText)
                    Case "UseSoilBonds"
                        Me.UseSoilBonds = CBool(subNode.InnerText)
                    Case "IncludeShaftFriction"
                        Me.IncludeShaftFriction = CBool(subNode.InnerText)
                    Case "TorqueRating"
                        Me.TorqueRating = CDbl(subNode.InnerText)
                    Case "TorqueFactorProfile"
                        Me.TorqueFactorProfile = CInt(subNode.InnerText)
                    Case "UseTorqueRatingMethod"
                        Me.UseTorqueRatingMethod = CBool(subNode.InnerText)
                    Case "ElasticModification"
                        Me.ElasticModification = CDbl(subNode.InnerText)
                    Case "ExamineDesignLife"
                        Me.ExamineDesignLife = CBool(subNode.InnerText)
                    Case "TimeDesign"
                        Me.TimeDesign = CDbl(subNode.InnerText)
                    Case "CorrosionApproach"
                        Me.CorrosionApproach = CInt(subNode.InnerText)
                    Case "ExposureClassification"
                        Me.ExposureClassification = CInt(subNode.InnerText)
                    Case "IncludeTipResistance"
                        Me.IncludeTipResistance = CBool(subNode.InnerText)
                    Case "OptionLimitBearingDgamma"
                        Me.OptionLimitBearingDgamma = CBool(subNode.InnerText)
                    Case "LimitFactorBearingDgamma"
                        Me.LimitFactorBearingDgamma = CDbl(subNode.InnerText)
                    Case "BearingCapEquation"
                        Me.BearingCapEquation = CInt(subNode.InnerText)
                    Case "BearingCapacityFormulation"
                        Me.BearingCapacityFormulation = CInt(subNode.InnerText)
                    ' The tag name and the property differ here: Use_CohesionLimit sets
                    ' IncludeSidewallFriction, which was reset from a resource above.
                    Case "Use_CohesionLimit"
                        Me.IncludeSidewallFriction = CBool(subNode.InnerText)

                    Case "PerformDepthAnalysis"
                        Me.PerformDepthAnalysis = CBool(subNode.InnerText)
                    Case "DeltaDepth"
                        Me.DeltaDepth = CDbl(subNode.InnerText)
                    Case "MaxDepth"
                        Me.MaxDepth = CDbl(subNode.InnerText)
                    ' Each occurrence of this tag builds a new Tieback from the current general
                    ' info and 3D project, then lets it read its own child elements. Without the
                    ' tag, Adhesion keeps whatever object it held before.
                    Case "PilePerformanceParameters"
                        Me.Adhesion = New Calculations.Tieback(CountryLookup.GeneralInfo(), CountryLookup.Project3D)
                        Adhesion.ReadFromXML(subNode)

                    Case "Shaft_Friction_Method"
                        Me.Shaft_Friction_Method = CInt(subNode.InnerText)

                    Case "PerformSettlementAnalysis"
                        Me.PerformSettlementAnalysis = CBool(subNode.InnerText)
                    Case "DefineCapFromSettlement"
                        Me.DefineCapFromSettlement = CBool(subNode.InnerText)
                    Case "ConsiderDisturbanceEffects"
                        Me.ConsiderDisturbanceEffects = CBool(subNode.InnerText)
                    Case "ConsiderCustomTipResponse"
                        Me.ConsiderCustomTipResponse = CBool(subNode.InnerText)
                    Case "TipBaseResistance"
                        ' The two tip values are written to the m-prefixed members directly. They
                        ' receive no reset before the loop, so without their tags they keep their
                        ' previous values.
                        Me.mTipBaseResistance = CDbl(subNode.InnerText)
                    Case "TipElasticResponse"
                        Me.mTipElasticResponse = CDbl(subNode.InnerText)
                    Case "Settlement_Shaft_RM"
                        Me.Settlement_Shaft_RM = CDbl(subNode.InnerText)
                    Case "Settlement_Shaft_EXP"
                        Me.Settlement_Shaft_EXP = CDbl(subNode.InnerText)
                    Case "Settlement_Ymax"
                        ' These settlement values are assigned without Me but follow the same
                        ' pattern. Settlement_EXP_Rf is the only one of them given a reset value
                        ' above.
                        Settlement_Ymax = CDbl(subNode.InnerText)
                    Case "Settlement_Aeffect"
                        Settlement_Aeffect = CDbl(subNode.InnerText)
                    Case "Settlement_IncludeCorrosion"
                        Me.Settlement_IncludeCorrosion = CBool(subNode.InnerText)
                    Case "Settlement_EXP_Rf"
                        Settlement_EXP_Rf = CDbl(subNode.InnerText)
                    Case "Settlement_UseForOptimization"
                        Settlement_UseForOptimization = CBool(subNode.InnerText)
                    Case "UseShaftDisturbanceFactor"
                        UseShaftDisturbanceFactor = CBool(subNode.InnerText)
                    ' The tag name and the property differ here too: MobMeyerhof_b sets
                    ' ReferenceLoad.
                    Case "MobMeyerhof_b"
                        Me.ReferenceLoad = CDbl(subNode.InnerText)
                    Case "SoilFrictionFromSPT"
                        Me.SoilFrictionFromSPT = CInt(subNode.InnerText)
                    Case "Soil_EstimateE_FromSPT"
                        Me.Soil_EstimateE_FromSPT = CBool(subNode.InnerText)
                    Case "Soil_EstimateSu_FromSPT"
                        Me.Soil_EstimateSu_FromSPT = CBool(subNode.InnerText)
                    Case "Soil_EstimateOCR_FromSPT"
                        Me.Soil_EstimateOCR_FromSPT = CBool(subNode.InnerText)
                    Case "Soil_EstimateRQD_FromRecord"
                        Me.Soil_EstimateRQD_FromRecord = CInt(subNode.InnerText)
                    Case "Use_AdditionalMultipliersOnShaft"
                        Me.Use_AdditionalMultipliersOnShaft = CBool(subNode.InnerText)
                    Case "MULT_Shaft_Friction"
                        Me.MULT_Shaft_Friction = CDbl(subNode.InnerText)
                    Case "MULT_Shaft_Cohesion"
                        Me.MULT_Shaft_Cohesion = CDbl(subNode.InnerText)
                    Case "PileSTRcode"
                        Me.PileSTRcode = CInt(subNode.InnerText)
                    Case "PileSTR"
                        ' Reads into the table created just before the loop, not into one carried
                        ' over from an earlier load.
                        Me.Multipliers.ReadFromXML(subNode)
                    Case "DrilledPile_SteelADH"
                        Me.DrilledPile_SteelADH = CDbl(subNode.InnerText)
                    Case "DrilledPile_NcrRock"
                        Me.DrilledPile_NcrRock = CDbl(subNode.InnerText)
                    Case "DrilledPile_QRockMethod"
                        Me.DrilledPile_QRockMethod = CInt(subNode.InnerText)
                    Case "DrilledPile_Cfactor_Rock"
                        Me.DrilledPile_Cfactor_Rock = CDbl(subNode.InnerText)
                    Case "DrilledPile_MethodSideRock"
                        Me.DrilledPile_MethodSideRock = CInt(subNode.InnerText)
                    Case "UseMobAxialForSTRcheckAxial"
                        Me.UseMobAxialForSTRcheckAxial = CBool(subNode.InnerText)
                    Case "IncludePileWeight"
                        ' Accepts either an integer code or a Boolean form. For example, "2" gives
                        ' 2, while "True" fails CInt, falls to the catch, and gives 3. "False"
                        ' leaves the previous value unchanged. Text that neither CInt nor CBool
                        ' accepts throws from inside the catch.
                        Try
                            Me.IncludePileWeight = CInt(subNode.InnerText)
                        Catch ex As Exception
                            If CBool(subNode.InnerText) Then Me.IncludePileWeight = 3
                        End Try
                    Case "CPT_fsSideMethod"
                        Me.CPT_fsSideMethod = CInt(subNode.InnerText)
                    Case "CPT_fs_PercentToUpper"
                        Me.CPT_fs_PercentToUpper = CDbl(subNode.InnerText)
                    Case "CPT_EstTipProperties"
                        Me.CPT_EstTipProperties = CBool(subNode.InnerText)
                    Case "CPT_TipMethod"
                        Me.CPT_TipMethod = CInt(subNode.InnerText)
                    Case "CPT_TipSearchMethod"
                        Me.CPT_TipSearchMethod = CInt(subNode.InnerText)
                    Case "CPT_SearchD_aboveTip"
                        Me.CPT_SearchD_aboveTip = CDbl(subNode.InnerText)
                    Case "CPT_SearchD_belowTip"
                        Me.CPT_SearchD_belowTip = CDbl(subNode.InnerText)
                    Case "CPT_TipUseGeometricAverage"
                        Me.CPT_TipUseGeometricAverage = CBool(subNode.InnerText)
                    Case "SelectedSoilLayer"
                        Me.SelectedSoilLayer = CInt(subNode.InnerText)
                    Case "PileTestingMethod"
                        Me.PileTestingMethod = CInt(subNode.InnerText)
                    Case "PercentTestedPiles"
                        Me.PercentTestedPiles = CDbl(subNode.InnerText)
                    Case "UseMaximumUpliftQultAsPercentageOfSVE"
                        Me.UseMaximumUpliftQultAsPercentageOfSVE = CBool(subNode.InnerText)
                    Case "PercentMaxUpliftSVE"
                        Me.PercentMaxUpliftSVE = CDbl(subNode.InnerText)
                    Case "PileRiskRating"
                        ' PileRiskRating and DownDragSettings are read into the objects these
                        ' properties already hold, and this method does not create them. They are
                        ' passed the element's child list, unlike Adhesion and Multipliers, which
                        ' receive the element itself.
                        Me.PileRiskRating.ReadFromXML(subNode.ChildNodes)
                    Case "SettlementAnalysisCurves"
                        Me.SettlementAnalysisCurves = CInt(subNode.InnerText)
                    Case "LimitShaftResistanceMode"
                        Me.LimitShaftResistanceMode = CInt(subNode.InnerText)
                    Case "DownDragAnalysisSettings"
                        Me.DownDragSettings.ReadFromXML(subNode.ChildNodes)

                    ' The uplift settings below have no reset before the loop, so a file without
                    ' these tags keeps their prior values.
                    Case "UpliftConeMethod"
                        Me.UpliftConeMethod = CInt(subNode.InnerText)
                    Case "UpliftDiameterMethod"
                        Me.UpliftDiameterMethod = CInt(subNode.InnerText)
                    Case "UpliftDiameterLimit"
                        Me.UpliftDiameterLimit = CDbl(subNode.InnerText)
                    Case "UseTexasDOTcone"
                        Me.UseTexasDOTcone = CBool(subNode.InnerText)
                    Case "TXdotMethod"
                        Me.TXdotMethod = CInt(subNode.InnerText)
                    Case "ForceHardShale"
                        Me.ForceHardShale = CBool(subNode.InnerText)
                    Case "SalmanUseRockQU"
                        Me.SalmanUseRockQU = CBool(subNode.InnerText)
                    Case "SalmanDontLimitTCPto2INCH"
                        Me.SalmanDontLimitTCPto2INCH = CBool(subNode.InnerText)
                    Case "TimberPilesUseCMI"
                        Me.TimberPilesUseCMI = CBool(subNode.InnerText)
                    Case "TorqueMethod"
                        Me.TorqueMethod = CInt(subNode.InnerText)
                    Case "TorqueMethodKt_CapacityMode"
                        Me.TorqueMethodKt_CapacityMode = CInt(subNode.InnerText)
                    Case "DCP_Method"
                        Me.DCP_Method = CInt(subNode.InnerText)
                    Case "PlugAnalysisMethod"
                        Me.PlugAnalysisMethod = CInt(subNode.InnerText)
                    Case "PlugDepthMode"
                        Me.PlugDepthMode = CInt(subNode.InnerText)
                    ' PlugDepthUser and PlugKfactor are stored as converted, and no range check is
                    ' applied in this method.
                    Case "PlugDepthUser"
                        Me.PlugDepthUser = CDbl(subNode.InnerText)
                    Case "PlugKfactor"
                        Me.PlugKfactor = CDbl(subNode.InnerText)
                    Case "IgnoreCPTsoilStrengths"
                        Me.IgnoreCPTsoilStrengths = CBool(subNode.InnerText)
                    Case "NorlandAdjustmentMethod"
                        Me.NorlandAdjustmentMethod = CInt(subNode.InnerText)
                    ' FDOT_LimeStoneMethod was given a reset value before the loop, so it falls
                    ' back to that resource value when this tag is absent.
                    Case "FDOT_LimeStoneMethod"
                        Me.FDOT_LimeStoneMethod = CInt(subNode.InnerText)

                End Select
            Next
        End Sub
    End Class

End Module
