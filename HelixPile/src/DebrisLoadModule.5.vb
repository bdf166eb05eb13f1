Imports System.Xml

Partial Module DebrisLoadModule
    Partial Public Class FloodAnalysisSettings
        ''' <summary>
        ''' Named values for the integer mode fields below. They are plain Integer constants, so
        ''' nothing stops a mode field from holding some other number.
        ''' </summary>
        Public Const ConstantGroup1Value0 As Integer = 0
        Public Const ConstantGroup1Value1 As Integer = 1
        Public Const ConstantGroup1Value2 As Integer = 2
        Public Const ConstantGroup1Value3 As Integer = 3
        Public Const ConstantGroup2Value0 As Integer = 0
        Public Const ConstantGroup2Value1 As Integer = 1
        Public Const ConstantGroup2Value2 As Integer = 2
        Public Const ConstantGroup2Value3 As Integer = 3
        Public Const CalculationModeValue0 As Integer = 0
        Public Const CalculationModeValue1 As Integer = 1
        Public Const CalculationModeValue2 As Integer = 2
        Public Const CalculationModeValue3 As Integer = 3
        Public Const CalculationModeValue4 As Integer = 4
        Public Const CalculationModeValue5 As Integer = 5
        Public Const CalculationModeValue6 As Integer = 6
        ''' <summary>
        ''' Each initialised field takes its starting value from BinaryResources when an instance is
        ''' built. This also happens for the instance Clone creates, before its initializer
        ''' overwrites them.
        ''' </summary>
        Public CalculationMode As Integer = BinaryResources.GetInt(1)
        Public Const WaterVelocityValue0 As Integer = 0
        Public Const WaterVelocityValue1 As Integer = 1
        Public Const WaterVelocityValue2 As Integer = 2
        Public Vuser As Double = BinaryResources.GetDouble(8)
        Public WaterVelocityDistribution As Integer = BinaryResources.GetInt(1)
        Public Const RiskCategoryValue0 As Integer = 0
        Public Const RiskCategoryValue1 As Integer = 1
        Public Const RiskCategoryValue2 As Integer = 2
        Public VbasePercent As Double = BinaryResources.GetDouble(373)
        ''' <summary>
        ''' Risk Category
        ''' </summary>
        Public RiskCategory As Integer = BinaryResources.GetInt(1)
        ''' <summary>
        ''' Selects the CMRI multiplier table and is the value IsCoastal tests.
        ''' </summary>
        Public LocationType As Integer = BinaryResources.GetInt(0)
        Public WaterElevationMode As Integer = BinaryResources.GetInt(1)
        Public Const WaterElevationValue0 As Integer = 0
        Public Const WaterElevationValue1 As Integer = 1
        Public Const WaterElevationValue2 As Integer = 2
        Public Const WaterElevationValue3 As Integer = 3
        Public Dslr As Double = BinaryResources.GetDouble(8)
        ''' <summary>
        ''' SWELmri subtracts Zdatum from SWEL100 before scaling by CMRI and adding Dslr.
        ''' </summary>
        Public Zdatum As Double = BinaryResources.GetDouble(8)
        ''' <summary>
        ''' 100yr flood water surface elevation
        ''' </summary>
        Public SWEL100 As Double = BinaryResources.GetDouble(8)
        Public CMRI_MODE As Integer = BinaryResources.GetInt(1)
        Public Const CmriModeValue0 As Integer = 0
        Public Const CmriModeValue1 As Integer = 1
        Public Cmri As Double = BinaryResources.GetDouble(9)

        Public DragCoefficientMode As Integer = BinaryResources.GetInt(1)
        Public Const DragCoefficientValue0 As Integer = 0
        Public Const DragCoefficientValue1 As Integer = 1
        Public Const DragCoefficientValue2 As Integer = 2

        ''' <summary>
        ''' Drag Coefficient
        ''' </summary>
        Public DragCoefficient As Double = BinaryResources.GetDouble(11)

        Public DebrisImpactMode As Integer = BinaryResources.GetInt(1)
        Public DebrisASCETYPE As Integer = BinaryResources.GetInt(3)
        ''' <summary>
        ''' These four values match the literal cases DebrisImpactLoad switches on.
        ''' SetTypicalMinimumDebrisProperties also uses them as case labels for DebrisASCETYPE.
        ''' </summary>
        Public Const DebrisImpactValue0 As Integer = 0
        Public Const DebrisImpactValue1 As Integer = 1
        Public Const DebrisImpactValue2 As Integer = 2
        Public Const DebrisImpactValue3 As Integer = 3
        ''' <summary>
        ''' In impact mode 2, DebrisImpactLoad overwrites Wdebris and Ke_debris with the typical
        ''' values for DebrisASCETYPE. In mode 3 they are read as stored.
        ''' </summary>
        Public Wdebris As Double = BinaryResources.GetDouble(8)
        Public Ke_debris As Double = BinaryResources.GetDouble(8)

        ''' <summary>
        ''' Has no initializer, so a new instance starts with 0 here instead of a resource value.
        ''' </summary>
        Public HoverGWTtoApply As Double

        Public DebrisDamningClosureMode As Integer = BinaryResources.GetInt(3)
        Public Const DebrisDamningClosureValue0 As Integer = 0
        Public Const DebrisDamningClosureValue1 As Integer = 1
        Public Const DebrisDamningClosureValue2 As Integer = 2

        Public Ccx_User As Double = BinaryResources.GetDouble(2)

        Public DebrisDamningHeightMode As Integer = BinaryResources.GetInt(1)
        Public Const DebrisDamningHeightValue0 As Integer = 0
        Public Const DebrisDamningHeightValue1 As Integer = 1

        Public DebrisHeightUser As Double = BinaryResources.GetDouble(8)

        Public WallSideMode As Integer = BinaryResources.GetInt(1)
        Public Const DebrisImpactDistributionValue0 As Integer = 0
        Public Const DebrisImpactDistributionValue1 As Integer = 1
        Public Const DebrisImpactDistributionValue2 As Integer = 2

        Public DebrisImpactDistribution As Integer = BinaryResources.GetInt(1)
        Public Const DebrisDistributionValue0 As Integer = 0
        Public Const DebrisDistributionValue1 As Integer = 1

        ''' <summary>
        ''' Distance over the width of building/structure in the debris impact
        ''' </summary>
        Public DebrisDistributionWidth As Double = BinaryResources.GetDouble(9)

        ''' <summary>
        ''' Subtracts one resource integer from LocationType. When the difference is from zero up to
        ''' a second resource integer, it returns whether a third is nonzero; otherwise it returns
        ''' whether a fourth is. The result depends only on LocationType and those resource values.
        ''' </summary>
        Public Function IsCoastal() As Boolean
            Dim isCoastalLocation As Boolean
            Select Case LocationType - BinaryResources.GetInt(3)
                Case 0 To BinaryResources.GetInt(0)
                    isCoastalLocation = BinaryResources.GetInt(1) <> 0
                Case Else
                    isCoastalLocation = BinaryResources.GetInt(0) <> 0
            End Select
            Return isCoastalLocation
        End Function

        ''' <summary>
        ''' Returns a new instance with each field declared above copied over. Every field is a
        ''' number, so the copy shares no state with the source. A newly added field has to be
        ''' listed here and in WriteToXML, or it is lost on cloning and saving.
        ''' </summary>
        Public Function Clone() As FloodAnalysisSettings
            Return New FloodAnalysisSettings() With {
                .CalculationMode = CalculationMode,
                .Vuser = Vuser,
                .WaterVelocityDistribution = WaterVelocityDistribution,
                .VbasePercent = VbasePercent,
                .RiskCategory = RiskCategory,
                .LocationType = LocationType,
                .Dslr = Dslr,
                .Zdatum = Zdatum,
                .SWEL100 = SWEL100,
                .CMRI_MODE = CMRI_MODE,
                .Cmri = Cmri,
                .DragCoefficientMode = DragCoefficientMode,
                .DragCoefficient = DragCoefficient,
                .DebrisImpactMode = DebrisImpactMode,
                .DebrisASCETYPE = DebrisASCETYPE,
                .Wdebris = Wdebris,
                .Ke_debris = Ke_debris,
                .HoverGWTtoApply = HoverGWTtoApply,
                .DebrisDamningClosureMode = DebrisDamningClosureMode,
                .Ccx_User = Ccx_User,
                .DebrisDamningHeightMode = DebrisDamningHeightMode,
                .DebrisHeightUser = DebrisHeightUser,
                .WallSideMode = WallSideMode,
                .WaterElevationMode = WaterElevationMode,
                .DebrisDistributionWidth = DebrisDistributionWidth,
                .DebrisImpactDistribution = DebrisImpactDistribution}
        End Function

        ''' <summary>
        ''' Writes one element named GENNAME with ID as an attribute, then one child element per
        ''' field in a fixed order, then closes the element. CStr formats numbers with the current
        ''' culture, so reading the values back needs the same culture.
        ''' </summary>
        Public Sub WriteToXML(ByRef w As XmlWriter, ByRef ID As String, Optional GENNAME As String = "FloodAnalysisSettings")
            w.WriteStartElement(GENNAME)
            w.WriteAttributeString(TextDecoder.Decode("", 62302), ID)
            w.WriteElementString(TextDecoder.Decode("", 58079), CStr(CalculationMode))
            w.WriteElementString(TextDecoder.Decode("", 58577), CStr(Vuser))
            w.WriteElementString(TextDecoder.Decode("", 59153), CStr(WaterVelocityDistribution))
            w.WriteElementString(TextDecoder.Decode("", 58216), CStr(VbasePercent))
            w.WriteElementString(TextDecoder.Decode("", 60130), CStr(RiskCategory))
            w.WriteElementString(TextDecoder.Decode("", 58524), CStr(LocationType))
            w.WriteElementString(TextDecoder.Decode("", 58721), CStr(Dslr))
            w.WriteElementString(TextDecoder.Decode("", 58489), CStr(Zdatum))
            w.WriteElementString(TextDecoder.Decode("", 62454), CStr(SWEL100))
            w.WriteElementString(TextDecoder.Decode("", 59161), CStr(CMRI_MODE))
            w.WriteElementString(TextDecoder.Decode("", 57816), CStr(Cmri))
            w.WriteElementString(TextDecoder.Decode("", 57855), CStr(DragCoefficientMode))
            w.WriteElementString(TextDecoder.Decode("", 59013), CStr(DragCoefficient))
            w.WriteElementString(TextDecoder.Decode("", 60523), CStr(DebrisImpactMode))
            w.WriteElementString(TextDecoder.Decode("", 61945), CStr(DebrisASCETYPE))
            w.WriteElementString(TextDecoder.Decode("", 58021), CStr(Wdebris))
            w.WriteElementString(TextDecoder.Decode("", 61391), CStr(Ke_debris))
            w.WriteElementString(TextDecoder.Decode("", 63153), CStr(HoverGWTtoApply))
            w.WriteElementString(TextDecoder.Decode("", 59995), CStr(DebrisDamningClosureMode))
            w.WriteElementString(TextDecoder.Decode("", 59601), CStr(Ccx_User))
            w.WriteElementString(TextDecoder.Decode("", 59750), CStr(DebrisDamningHeightMode))
            w.WriteElementString(TextDecoder.Decode("", 61750), CStr(DebrisHeightUser))
            w.WriteElementString(TextDecoder.Decode("", 57411), CStr(WallSideMode))
            w.WriteElementString(TextDecoder.Decode("", 63272), CStr(WaterElevationMode))
            w.WriteElementString(TextDecoder.Decode("", 63218), CStr(DebrisDistributionWidth))
            w.WriteElementString(TextDecoder.Decode("", 57909), CStr(DebrisImpactDistribution))
            w.WriteEndElement()
        End Sub

    End Class

    Partial Public Class Context
#Region "Debris"
        ''' <summary>
        ''' Debris impact force, POSITIVE value will be used
        ''' </summary>
        ''' <param name="b_WidthOfB">Projected width of debris</param>
        ''' <param name="Vdebris">Velocity of debris</param>
        ''' <param name="ke_debris">coefficient of elasticity</param>
        ''' <param name="Wdebris">Weight of debris</param>
        ''' <returns>Force</returns>
        Public Shared Function DebrisImpactDetailedEQ(ByRef b_WidthOfB As Double, ByRef Vdebris As Double, ByRef ke_debris As Double, ByRef Wdebris As Double, ByRef CMRI As Double, ByRef unt As ProjectInfoHelper.ProjectInfo2, ByRef lg As FormulaFormatting.FractionBuilder) As Double
            ' The force is a resource constant times width, stiffness and weight, times
            ' (CMRI·Vdebris) raised to a resource exponent. If that exponent is not an integer, a
            ' negative base gives NaN. Two report lines follow, the second showing the force
            ' rounded to unt.Style digits.
            Dim Fdebris As Double = BinaryResources.GetDouble(155) * b_WidthOfB * ke_debris * Wdebris * (CMRI * Vdebris) ^ BinaryResources.GetDouble(17)
            lg.Add_SimpleEqual(TextDecoder.Decode("", 63551), TextDecoder.Decode("", 61047), TextDecoder.Decode("", 59021), TextDecoder.Decode("", 57967))
            lg.Add_SimpleEqual(TextDecoder.Decode("", 58805), TextDecoder.Decode("", 61721), TextDecoder.Decode("", 60356) & CStr(Math.Round(Fdebris, unt.Style)), unt.Material & TextDecoder.Decode("", 58383))
            Return Fdebris
        End Function

        ''' <summary>
        ''' Picks Cr from two height thresholds, which switch to a second pair for any non-metric
        ''' unit system. The upper test runs first and both tests are inclusive, so a height equal
        ''' to a threshold takes that end's value. Heights strictly between the two go to
        ''' Find_VALinBetweenX.
        ''' </summary>
        Public Shared Function Cr_DebrisDepthCoefficient(ByRef Hdebris As Double, ByRef unt As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Cr As Double
            Dim Hhigh = BinaryResources.GetDouble(60)
            Dim Hlow = BinaryResources.GetDouble(9)
            If unt.UnitSystem > BinaryResources.GetInt(0) Then
                Hhigh = BinaryResources.GetDouble(1015)
                Hlow = BinaryResources.GetDouble(5)
            End If

            If Hdebris >= Hhigh Then
                Cr = BinaryResources.GetDouble(9)
            ElseIf Hdebris <= Hlow Then
                Cr = BinaryResources.GetDouble(8)
            Else
                Cr = GeometryHelpers.Find_VALinBetweenX(Hdebris, BinaryResources.GetDouble(8), Hlow, BinaryResources.GetDouble(9), Hhigh)
            End If
            Return Cr
        End Function

        ''' <summary>
        ''' This is basically the stagnation pressure, the force exerted by a flow decelerated at the front of an impact area. 
        ''' It is the dynamic pressure that acts to produce the impact pressure, 
        ''' </summary>
        ''' <param name="C_theta">Coeffcieint of theta</param>
        ''' <param name="V_debris">Velocity of debris</param>
        ''' <param name="unt">Unit</param>
        Public Shared Function Cs_DebrisVelocityStagnationCoeff(ByRef C_theta As Double, ByRef V_debris As Double, ByRef unt As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Cs As Double
            ' The lower threshold scales with C_theta. Vhigh takes the larger of it and the
            ' unit-specific minimum, so the threshold never drops below that minimum. A velocity
            ' exactly equal to Vhigh takes the first coefficient.
            Dim Vlow = BinaryResources.GetDouble(82) * C_theta

            Dim VhignMin = BinaryResources.GetDouble(85)
            If unt.UnitSystem > BinaryResources.GetInt(0) Then
                VhignMin = BinaryResources.GetDouble(2971)
            End If
            Dim Vhigh As Double = Math.Max(VhignMin, Vlow)

            If V_debris <= Vhigh Then
                Cs = BinaryResources.GetDouble(9)
            Else
                Cs = BinaryResources.GetDouble(17)
            End If
            Return Cs
        End Function

        ''' <summary>
        ''' Set typical debris properties
        ''' </summary>
        Public Shared Sub SetTypicalMinimumDebrisProperties(ByRef Wdebris As Double, ByRef Ke_debris As Double, ByRef DebrisASCETYPE As Integer, ByRef unt As ProjectInfoHelper.ProjectInfo2, ByRef lg As FormulaFormatting.FractionBuilder)

            ' Overwrites the caller's Wdebris and Ke_debris with the tabulated pair for
            ' DebrisASCETYPE. Cases 0–3 use the FloodAnalysisSettings constants, while 4 and 5 are
            ' literals. Any other type gets a fallback weight and zero stiffness.
            Dim str = ""
            Select Case DebrisASCETYPE
                Case FloodAnalysisSettings.DebrisImpactValue0
                    str = "Dry land free ground floor"
                    Wdebris = BinaryResources.GetDouble(9)
                    Ke_debris = BinaryResources.GetDouble(2972)
                Case FloodAnalysisSettings.DebrisImpactValue1
                    str = "Dry land on a deep pile or continuous shear wall located on the coastal beach"
                    Wdebris = BinaryResources.GetDouble(883)
                    Ke_debris = BinaryResources.GetDouble(1018)
                Case FloodAnalysisSettings.DebrisImpactValue2
                    str = "Tsunami Velocity or discharge estimated at the site for minimum design flood"
                    Wdebris = BinaryResources.GetDouble(101)
                    Ke_debris = BinaryResources.GetDouble(719)
                Case FloodAnalysisSettings.DebrisImpactValue3
                    str = "Equivalent hydrostatic force for drag coefficient Cd= 1.25"
                    Wdebris = BinaryResources.GetDouble(60)
                    Ke_debris = BinaryResources.GetDouble(2973)
                Case 4
                    str = TextDecoder.Decode("", 62695)
                    Wdebris = BinaryResources.GetDouble(1620)
                    Ke_debris = BinaryResources.GetDouble(2974)
                Case 5
                    str = TextDecoder.Decode("", 57930)
                    Wdebris = BinaryResources.GetDouble(15)
                    Ke_debris = BinaryResources.GetDouble(2975)
                Case Else
                    Wdebris = BinaryResources.GetDouble(3)
                    Ke_debris = 0
            End Select
            lg.Add_SimpleText(str & TextDecoder.Decode("", 60872))
            ' The table values are logged before conversion. For non-metric units they are then
            ' converted and logged again, so the report shows both.
            lg.Add_SimpleEqual("W_{debris}", TextDecoder.Decode("", 63738), CStr(Math.Round(Wdebris, BinaryResources.GetInt(3))), TextDecoder.Decode("", 59639))
            lg.Add_SimpleEqual("k_{e_{debris}}", TextDecoder.Decode("", 62578), CStr(Math.Round(Ke_debris, BinaryResources.GetInt(3))), TextDecoder.Decode("", 62524))
            If unt.UnitSystem > BinaryResources.GetInt(0) Then
                'concvert to SI units
                Wdebris *= UnitConversions.DetermineUnitConvertorForce(BinaryResources.GetInt(0), unt.UnitSystem)
                ' Stiffness uses the force factor divided by a resource factor, while weight uses
                ' the force factor alone. The caller receives these converted values.
                Ke_debris *= UnitConversions.DetermineUnitConvertorForce(BinaryResources.GetInt(0), unt.UnitSystem) / BinaryResources.GetDouble(448)
                lg.Add_SimpleEqual("W_{debris}", TextDecoder.Decode("", 63738), CStr(Math.Round(Wdebris, unt.Style)), unt.Material & TextDecoder.Decode("", 58487))
                lg.Add_SimpleEqual("k_{e_{debris}}", TextDecoder.Decode("", 62578), CStr(Math.Round(Ke_debris, unt.Style + BinaryResources.GetInt(0))), unt.Material & TextDecoder.Decode("", 61661) & unt.Panel & TextDecoder.Decode("", 58487))
            End If

        End Sub


#End Region

        ''' <summary>
        ''' Returns the drag coefficient for the given nonhelical pile, 
        ''' depending on the prevailing mode of the Beam
        ''' </summary>
        ''' <param name="p">Pile</param>
        ''' <param name="Beam_i">beam i of Beam</param>
        ''' <param name="bm">Beam</param>
        ''' <param name="spanInd">Span index of span i</param>
        Public Shared Function GetDragCoefficientPileType(ByRef p As MOD_Helical.Helical_Pile, ByRef Beam_i As Integer, ByRef bm As MOD_HelicalPileResults.HelicalPileResults, ByRef spanInd As Integer)
            ' Declared without an As clause, so the result is Object and callers must convert it.
            ' Helical piles keep the resource default, and all other piles look up their section.
            Dim Cd As Double = BinaryResources.GetDouble(11)
            If p.IsHelical() Then
                GetDragCoefficientPileType = Cd
            Else
                'find the appropriate drag coefficient if the pile is a non-helical pile
                Dim shp As SectionModule.ConcreteSection = CType(CallByName(CountryLookup.NonHelicalSections(bm.StressPoints(Beam_i).NHsectionID(spanInd)), TextDecoder.Decode("", 57633), CallType.Get, New Object(BinaryResources.GetInt(1) - 1) {}), SectionModule.ConcreteSection)

                Dim endseg = BinaryResources.GetInt(1) <> 0
                Cd = DragCoefficientConcreteShape(shp.Type, BinaryResources.GetInt(1) <> 0, endseg)
                GetDragCoefficientPileType = Cd
            End If
        End Function

        ''' <summary>
        ''' Returns drag coefficient from a wall for the given flood mode
        ''' </summary>
        Public Shared Function GetDragCoefficientWallType(ByRef w As WallDesign.Wall, ByRef unt As ProjectInfoHelper.ProjectInfo2, ByVal flmode As Boolean) As Double
            ' Starts from a resource default and changes it only for pile, free and diaphragm
            ' walls. The pier and straight types have empty cases and keep the default, and flmode
            ' matters only for pile walls.
            Dim CD As Double = BinaryResources.GetDouble(11)
            Dim isWallRconcrete As Boolean
            Dim rside As Double
            Dim groundbeamInGround As Boolean
            Dim wt As Integer
            Select Case w.WallType
                Case WallBuilding.WType.PileType
                    If flmode Then
                        ' A reinforced-concrete pile wall uses its diaphragm's shape, with the
                        ' ground-beam flag switched when Width exceeds Swater. Otherwise, a width
                        ' equal to beam depth times unt.Span counts as a steel section, and any
                        ' other width falls back to a fixed concrete shape.
                        If WallDesign.WallUsesRConcrete(w, isWallRconcrete, rside, unt) Then
                            groundbeamInGround = BinaryResources.GetInt(1) <> 0
                            If w.Width > w.Swater Then
                                groundbeamInGround = BinaryResources.GetInt(0) <> 0
                            End If
                            CD = DragCoefficientConcreteShape(w.Diaphragm(BinaryResources.GetInt(1)).Type, BinaryResources.GetInt(1) <> 0, groundbeamInGround)
                        ElseIf Math.Round(w.Width, BinaryResources.GetInt(2)) = Math.Round(w.Beam.D * unt.Span, BinaryResources.GetInt(2)) Then
                            CD = DragCoefficientSteelShape(w.Beam.Type, BinaryResources.GetInt(1) <> 0)
                        Else
                            wt = BinaryResources.GetInt(15)
                            CD = DragCoefficientConcreteShape(wt, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)

                        End If
                    End If
                Case WallBuilding.WType.FreeType
                    'there is one wall face.
                    If w.S > w.Swater Then
                        wt = BinaryResources.GetInt(15)
                        CD = DragCoefficientConcreteShape(wt, BinaryResources.GetInt(1) <> 0, BinaryResources.GetInt(1) <> 0)
                    End If
                Case WallBuilding.WType.CW_Diaphragm
                    If w.S > w.Swater Then
                        groundbeamInGround = BinaryResources.GetInt(1) <> 0
                        If w.Width > w.Swater Then
                            groundbeamInGround = BinaryResources.GetInt(0) <> 0
                        End If
                        CD = DragCoefficientConcreteShape(w.Diaphragm(BinaryResources.GetInt(1)).Type, BinaryResources.GetInt(1) <> 0, groundbeamInGround)
                    End If
                Case WallBuilding.WType.PierType_W
                Case WallBuilding.WType.PierType_X
                Case WallBuilding.WType.PierType_X_capped
                Case WallBuilding.WType.PierType_X_braced
                Case WallBuilding.WType.StraightType
                Case WallBuilding.WType.StraightType_SkewedPierSegs
                Case WallBuilding.WType.StraightType_SkewedBraced
            End Select
            Return CD
        End Function

        ''' <summary>
        ''' Clear distance S − Swater, raised to a resource-given floor. S = 3 and Swater = 5 give
        ''' −2, which the floor then replaces.
        ''' </summary>
        Public Shared Function ReturnClearDistance(ByRef w As WallDesign.Wall) As Double
            Dim sbar As Double
            sbar = w.S - w.Swater
            sbar = Math.Max(sbar, BinaryResources.GetDouble(8))
            Return sbar
        End Function

    End Class
    ' The wall kinds that the drag coefficient reads from WallDesign.Wall.WallType: 0 the soldier pile (a concrete
    ' pile or a steel beam, as WallAxialArea's case 0), then the others in the order the drag routine lists them.
    Public NotInheritable Class WallBuilding
        ''' <summary>
        ''' The numbers are explicit, and GetDragCoefficientWallType compares WallType against them.
        ''' Only the first three members change the drag coefficient there.
        ''' </summary>
        Public Enum WType
            PileType = 0
            FreeType = 1
            CW_Diaphragm = 2
            PierType_W = 3
            PierType_X = 4
            PierType_X_capped = 5
            PierType_X_braced = 6
            StraightType = 7
            StraightType_SkewedPierSegs = 8
            StraightType_SkewedBraced = 9
        End Enum
    End Class
End Module
