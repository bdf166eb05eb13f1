' Resets a helical pile settings object to fixed defaults and then overwrites those defaults from
' the child elements of one XML node. Each child is matched by its local name and its text is
' assigned straight to a property through Visual Basic's implicit conversion. A few children are
' passed on to nested settings objects (tieback, lateral, risk rating, down-drag), which read
' their own parts. Defaults must be set before the loop, so a setting missing from the XML falls
' back to them. Element names that match no case are skipped without notice.
Partial Module MOD_HelicalPileAnalysisSettings


    '--------------------------------------------------------------------------------------------------
    Partial Public Class Helical_Analysis_Settings
        'This is my implementation of the HelicalPileSettings
        'for now, I will assume default values.
        Public Sub ReadFromXML(ByRef xL As Xml.XmlNode)
            ' These defaults are written before the XML is read, so any element missing from the
            ' file leaves the value shown here. Properties that get no default here, such as DFRP
            ' or TorqueRating, keep whatever they held before the call when their element is
            ' missing.
            IncludeTipResistance = True
            OptionLimitBearingDgamma = False
            LimitFactorBearingDgamma = 2.0
            PerformDepthAnalysis = False
            DefineCapFromSettlement = False ' I want this to be automatic...
            DeltaDepth = 1.0
            MaxDepth = 20.0
            ' When UnitSystem is greater than 1, the depth step and limit become 0.5 and 7.0
            ' instead of 1.0 and 20.0. A DeltaDepth or MaxDepth element in the XML still overrides
            ' either pair.
            If MOD_3D_Project.GeneralInfo.UnitSystem > 1 Then
                DeltaDepth = 0.5
                MaxDepth = 7.0
            End If

            PerformSettlementAnalysis = False
            ConsiderDisturbanceEffects = True
            Settlement_Shaft_RM = 4.0
            Settlement_Shaft_EXP = 1.0
            Settlement_IncludeCorrosion = False
            SoilFrictionFromSPT = 0
            Soil_EstimateE_FromSPT = False
            Soil_EstimateSu_FromSPT = False
            BearingCapacityFormulation = 0
            IgnoreCylinderFailure = False

            Settlement_EXP_Rf = 0.9
            CPT_fs_PercentToUpper = 25
            Use_AdditionalMultipliersOnShaft = False
            MULT_Shaft_Cohesion = 1.0
            MULT_Shaft_Friction = 1
            ' A new LateralAssume instance is created on every call, so the
            ' LateralPileAnalysisSettings child fills a clean object instead of adding to values
            ' from an earlier read. It must exist before the loop, because that case calls
            ' ReadFromXML on it without checking for Nothing.
            LateralAssume = New LateralPileAnalysisAssumptions
            PileSTRcode = -1
            DrilledPile_SteelADH = 0.6
            DrilledPile_NcrRock = 2.5
            DrilledPile_QRockMethod = 1
            DrilledPile_MethodSideRock = 1
            DrilledPile_Cfactor_Rock = 0.65
            UseMobAxialForSTRcheckAxial = False
            ' The CPT search distances of 4.0 above and below the tip are not changed by
            ' UnitSystem, unlike the depth defaults above.
            CPT_TipSearchMethod = 0
            CPT_SearchD_belowTip = 4.0
            CPT_SearchD_aboveTip = 4.0

            ' Only direct children are visited, and they are matched by LocalName, so a namespace
            ' prefix does not affect matching. If an element appears twice, the later one wins. If
            ' an element's text cannot be converted to the property's type, an exception is
            ' raised; it is not caught here except for IncludePileWeight, so reading stops at that
            ' element.
            For Each iNode As Xml.XmlNode In xL.ChildNodes
                Select Case iNode.LocalName
                    Case "DFRP" : DFRP = iNode.InnerText
                    Case "DFRC" : DFRC = iNode.InnerText
                    Case "FS_HelicalBearing" : FS_HelicalBearing = iNode.InnerText
                    Case "FS_HelicalShaft" : FS_HelicalShaft = iNode.InnerText
                    Case "UseLimitingEffectiveStress" : UseLimitingEffectiveStress = iNode.InnerText
                    Case "LimitSVE" : LimitSVE = iNode.InnerText
                    Case "UseSoilBonds" : UseSoilBonds = iNode.InnerText
                    Case "IncludeShaftFriction" : IncludeShaftFriction = iNode.InnerText
                    Case "TorqueRating" : TorqueRating = iNode.InnerText
                    Case "TorqueFactorProfile" : TorqueFactorProfile = iNode.InnerText
                    Case "UseTorqueRatingMethod" : UseTorqueRatingMethod = iNode.InnerText
                    Case "ElasticModification" : ElasticModification = iNode.InnerText
                    Case "ExamineDesignLife" : ExamineDesignLife = iNode.InnerText
                    Case "TimeDesign" : TimeDesign = iNode.InnerText
                    Case "CorrosionApproach" : CorrosionApproach = iNode.InnerText
                    Case "ExposureClassification" : ExposureClassification = iNode.InnerText

                    Case "IncludeTipResistance" : IncludeTipResistance = iNode.InnerText
                    Case "OptionLimitBearingDgamma" : OptionLimitBearingDgamma = iNode.InnerText
                    Case "LimitFactorBearingDgamma" : LimitFactorBearingDgamma = iNode.InnerText
                    Case "BearingCapEquation" : BearingCapEquation = iNode.InnerText
                    Case "BearingCapacityFormulation" : BearingCapacityFormulation = iNode.InnerText
                    ' The element name IgnoreCylinderMode differs from the property
                    ' IgnoreCylinderFailure, so the mapping depends on this exact string.
                    Case "IgnoreCylinderMode" : IgnoreCylinderFailure = iNode.InnerText


                    Case "PerformDepthAnalysis" : PerformDepthAnalysis = iNode.InnerText
                    Case "DeltaDepth" : DeltaDepth = iNode.InnerText
                    Case "MaxDepth" : MaxDepth = iNode.InnerText
                    ' A new Tieback is built from the project's general info each time this
                    ' element appears, and it then reads its own settings from the element. If the
                    ' element is missing, MyTB keeps its previous reference.
                    Case "TiebackSection" : MyTB = New Calculations.Tieback(MOD_3D_Project.GeneralInfo, CountryLookup.Project3D)
                        MyTB.ReadFromXML(iNode)

                    Case "Shaft_Friction_Method" : Shaft_Friction_Method = iNode.InnerText
                    Case "PerformSettlementAnalysis" : PerformSettlementAnalysis = iNode.InnerText
                    Case "DefineCapFromSettlement" : DefineCapFromSettlement = iNode.InnerText
                    Case "ConsiderDisturbanceEffects" : ConsiderDisturbanceEffects = iNode.InnerText
                    Case "ConsiderCustomTipResponse" : ConsiderCustomTipResponse = iNode.InnerText
                    Case "mTipBaseResistance" : mTipBaseResistance = iNode.InnerText
                    Case "mTipElasticResponse" : mTipElasticResponse = iNode.InnerText
                    Case "Settlement_Shaft_RM" : Settlement_Shaft_RM = iNode.InnerText
                    Case "Settlement_Shaft_EXP" : Settlement_Shaft_EXP = iNode.InnerText
                    Case "Settlement_Ymax" : Settlement_Ymax = iNode.InnerText
                    Case "Settlement_Aeffect" : Settlement_Aeffect = iNode.InnerText
                    Case "Settlement_IncludeCorrosion" : Settlement_IncludeCorrosion = iNode.InnerText
                    Case "Settlement_EXP_Rf" : Settlement_EXP_Rf = iNode.InnerText
                    Case "Settlement_UseForOptimization" : Settlement_UseForOptimization = iNode.InnerText
                    Case "UseShaftDisturbanceFactor" : UseShaftDisturbanceFactor = iNode.InnerText
                    ' The element ShaftDisturbanceFactor is stored in the property spelled
                    ' ShaftDistrurbanceFactor, so the two spellings must stay as they are.
                    Case "ShaftDisturbanceFactor" : ShaftDistrurbanceFactor = iNode.InnerText
                    Case "SoilFrictionFromSPT" : SoilFrictionFromSPT = iNode.InnerText
                    Case "Soil_EstimateE_FromSPT" : Soil_EstimateE_FromSPT = iNode.InnerText
                    Case "Soil_EstimateSu_FromSPT" : Soil_EstimateSu_FromSPT = iNode.InnerText
                    Case "Soil_EstimateOCR_FromSPT" : Soil_EstimateOCR_FromSPT = iNode.InnerText
                    Case "Soil_EstimateRQD_FromRecord" : Soil_EstimateRQD_FromRecord = iNode.InnerText
                    Case "Use_AdditionalMultipliersOnShaft" : Use_AdditionalMultipliersOnShaft = iNode.InnerText
                    Case "MULT_Shaft_Friction" : MULT_Shaft_Friction = iNode.InnerText
                    Case "MULT_Shaft_Cohesion" : MULT_Shaft_Cohesion = iNode.InnerText
                    Case "PileSTRcode" : PileSTRcode = iNode.InnerText
                    ' This reads into the instance created before the loop, not into any object
                    ' held from an earlier call.
                    Case "LateralPileAnalysisSettings" : LateralAssume.ReadFromXML(iNode)
                    Case "DrilledPile_SteelADH" : DrilledPile_SteelADH = iNode.InnerText
                    Case "DrilledPile_NcrRock" : DrilledPile_NcrRock = iNode.InnerText
                    Case "DrilledPile_QRockMethod" : DrilledPile_QRockMethod = iNode.InnerText
                    Case "DrilledPile_Cfactor_Rock" : DrilledPile_Cfactor_Rock = iNode.InnerText
                    Case "DrilledPile_MethodSideRock" : DrilledPile_MethodSideRock = iNode.InnerText
                    Case "UseMobAxialForSTRcheckAxial" : UseMobAxialForSTRcheckAxial = iNode.InnerText
                    Case "IncludePileWeight"
                        ' Direct conversion is tried first. For example, text such as "1" is
                        ' stored as is.
                        Try
                            IncludePileWeight = iNode.InnerText
                        Catch ex As Exception
                            ' This runs only when the text could not be assigned directly. If the
                            ' text reads as True, IncludePileWeight becomes 2. If it reads as
                            ' False, the earlier value stays. Text that is not a Boolean either
                            ' raises a new exception from inside this Catch.
                            If iNode.InnerText = True Then IncludePileWeight = 2
                        End Try
                    Case "CPT_fsSideMethod" : CPT_fsSideMethod = iNode.InnerText
                    Case "CPT_fs_PercentToUpper" : CPT_fs_PercentToUpper = iNode.InnerText
                    Case "CPT_EstTipProperties" : CPT_EstTipProperties = iNode.InnerText
                    Case "CPT_TipMethod" : CPT_TipMethod = iNode.InnerText
                    Case "CPT_TipSearchMethod" : CPT_TipSearchMethod = iNode.InnerText
                    Case "CPT_SearchD_aboveTip" : CPT_SearchD_aboveTip = iNode.InnerText
                    Case "CPT_SearchD_belowTip" : CPT_SearchD_belowTip = iNode.InnerText
                    Case "CPT_TipUseGeometricAverage" : CPT_TipUseGeometricAverage = iNode.InnerText

                    ' The element is spelled "Disturbance" while the property is spelled
                    ' "Distrubance", so the mapping depends on both strings as written.
                    Case "DisturbanceMethodHelical_Clays" : DistrubanceMethodHelical_Clays = iNode.InnerText ' added this line: 10/08/2020

                        'Option Recommend, option and observation based on settings saved.
                    Case "PileTestingMethod" : PileTestingMethod = iNode.InnerText
                    Case "PercentTestedPiles" : PercentTestedPiles = iNode.InnerText
                    Case "UseMaximumUpliftQultAsPercentageOfSVE" : UseMaximumUpliftQultAsPercentageOfSVE = iNode.InnerText
                    Case "PercentMaxUpliftSVE" : PercentMaxUpliftSVE = iNode.InnerText

                        'Pile Risk Rating
                    Case "PileRiskRating" : RiskSettings.ReadFromXML(iNode.ChildNodes)

                        'AnalysisCurves (setting added 2/18/2023); Originally, I had saved tipElasic, shaft, etc. from the scale factors, but this really isn't that simple. 
                    Case "SettlementAnalysisCurves" : SettlementAnalysisCurves = iNode.InnerText
                    Case "LimitShaftResistanceMode" : LimitShaftResistanceMode = iNode.InnerText

                        'DownDrag Settings
                    Case "DownDragAnalysisSettings" : DownDragSettings.ReadFromXML(iNode.ChildNodes)

                        'Helical Uplift ##UpliftCone => H:V ratio | Helical Pile Uplift Analysis Method
                    Case "UpliftConeMethod" : UpliftConeMethod = iNode.InnerText
                    Case "UpliftDiameterMethod" : UpliftDiameterMethod = iNode.InnerText
                    Case "UpliftDiameterLimit" : UpliftDiameterLimit = iNode.InnerText
                    Case "UseTexasDOTcone" : UseTexasDOTcone = iNode.InnerText

                        'OCT 5, 2017
                    Case "TXdotMethod" : TXdotMethod = iNode.InnerText
                    Case "ForceHardShale" : ForceHardShale = iNode.InnerText

                        'Timber Piles 1/13/2021
                    Case "DaldetraUseRockQU", "SalmanUseRockQU" : SalmanUseRockQU = iNode.InnerText 'need to see if the method is conservative when qu is high
                    ' The same two-name rule applies to the 2-inch limit flag.
                    Case "DaldetraDontLimitTCPto2INCH", "SalmanDontLimitTCPto2INCH" : SalmanDontLimitTCPto2INCH = iNode.InnerText
                    Case "TimberPilesUseCMI" : TimberPilesUseCMI = iNode.InnerText

                        'Torque and Plug Analysis July 1, 2022
                    Case "TorqueMethod" : TorqueMethod = iNode.InnerText
                    Case "TorqueMethodKt_CapacityMode" : TorqueMethodKt_CapacityMode = iNode.InnerText
                    Case "DCP_Method" : DCP_Method = iNode.InnerText
                    Case "PlugAnalysisMethod" : PlugAnalysisMethod = iNode.InnerText
                    Case "PlugDepthMode" : PlugDepthMode = iNode.InnerText
                    Case "PlugDepthUser" : PlugDepthUser = iNode.InnerText
                    Case "PlugKfactor" : PlugKfactor = iNode.InnerText
                End Select
            Next
        End Sub

    End Class
End Module
