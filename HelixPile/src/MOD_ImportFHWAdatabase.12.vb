Partial Module MOD_ImportFHWAdatabase

    Partial Public Class FHWAUnitConverter

        ' Conversion dictionaries

        ' FHWA field unit tracking

        ''' <summary>
        ''' Initialize unit conversion dictionaries with SI conversion factors
        ''' </summary>
        Private Shared Sub InitializeConversionDictionaries()
            ' Conversion factors to SI units
            ConversionToSI = New Dictionary(Of String, Double)()

            ' Length units - Convert to meters (SI)
            ConversionToSI.Add("mm", 0.001)      ' millimeters to meters
            ' Each factor is the SI amount of one source unit. For example, 250 mm × 0.001 = 0.25
            ' m.
            ConversionToSI.Add("cm", 0.01)       ' centimeters to meters
            ConversionToSI.Add("in", 0.0254)     ' inches to meters
            ConversionToSI.Add("ft", 0.3048)     ' feet to meters
            ConversionToSI.Add("m", 1.0)         ' meters (already SI)
            ConversionToSI.Add("km", 1000.0)     ' kilometers to meters
            ConversionToSI.Add("yd", 0.9144)     ' yards to meters

            ' Force units - Convert to Newtons (SI)
            ConversionToSI.Add("N", 1.0)         ' Newtons (already SI)
            ' Dictionary.Add throws on a duplicate key, so each unit symbol may be registered only
            ' once. Re-running this sub is still allowed because it creates new dictionaries
            ' first.
            ConversionToSI.Add("kN", 1000.0)     ' kiloNewtons to Newtons
            ConversionToSI.Add("lbf", 4.448221615)  ' pound-force to Newtons
            ConversionToSI.Add("kip", 4448.221615)     ' kip (1000 lbf) to Newtons
            ' Both "kip" and "kips" are keyed because lookup is exact. Each is 1000 × 4.448221615
            ' N.
            ConversionToSI.Add("kips", 4448.221615) ' kips (1000 lbf) to Newtons
            ConversionToSI.Add("kgf", 9.80665)      ' kilogram-force to Newtons
            ' "T(s)" is a force unit: 2000 lbf × 4.448221615 = 8896.44323 N. Keep it apart from
            ' the mass key "T(short)" further down, since the symbols differ only in spelling.
            ConversionToSI.Add("T(s)", 8896.4432565)  ' US short ton to Newtons 1 tonf = 8,896.4432565 N
            ConversionToSI.Add("T(l)", 9964.01644728) ' long ton to Newtons

            ' Pressure/Stress units - Convert to Pascals (SI)
            ConversionToSI.Add("Pa", 1.0)        ' Pascals (already SI)
            ConversionToSI.Add("kPa", 1000.0)    ' kiloPascals to Pascals
            ConversionToSI.Add("MPa", 1000000.0) ' MegaPascals to Pascals
            ' The psf factor equals this value divided by 144 in² per ft²: 6894.757293178 / 144 =
            ' 47.8802588889792.
            ConversionToSI.Add("psi", 6894.757293178)  ' pounds per square inch to Pascals
            ConversionToSI.Add("psf", 47.8802588889792) ' pounds per square foot to Pascals
            ' "psf" and "lbf/ft2" are separate keys with the same factor, so both spellings
            ' resolve.
            ConversionToSI.Add("lbf/ft2", 47.8802588889792) ' pounds per square foot to Pascals
            ConversionToSI.Add("lbf/in2", 6894.757293178)  ' pounds per square inch to Pascals
            ' The kip-based factors are 1000 × the lbf-based ones. For example, ksf = 1000 ×
            ' 47.8802588889792 Pa.
            ConversionToSI.Add("kips/ft2", 47880.2588889792)  ' kips per square foot to Pascals
            ConversionToSI.Add("kips/in2", 6894757.293178)  ' kips per square inch to Pascals
            ConversionToSI.Add("ksf", 47880.2588889792) ' kip per square foot to Pascals
            ConversionToSI.Add("ksi", 6894757.293178)  ' kip per square inch to Pascals
            ' 1 kgf/cm² = 9.80665 N / 0.0001 m² = 98066.5 Pa.
            ConversionToSI.Add("kg/cm2", 98066.5)   ' kilogram-force per square centimeter to Pascals
            ConversionToSI.Add("kg/m2", 9.80665)    ' kilogram-force per square meter to Pascals
            ' Short-ton factors are 2000 × the psf and psi factors: 2000 × 47.8802588889792 =
            ' 95760.5177779584.
            ConversionToSI.Add("T/ft2", 95760.5177779584)  ' US short ton per square foot to Pascals
            ConversionToSI.Add("T/in2", 13789514.586356)  ' US short ton per square inch to Pascals

            ' Area units - Convert to square meters (SI)
            ConversionToSI.Add("mm2", 0.000001)  ' square millimeters to square meters
            ConversionToSI.Add("cm2", 0.0001)    ' square centimeters to square meters
            ' Area and volume factors are powers of the length factors. For example, 0.0254² =
            ' 0.00064516 and 0.3048³ = 0.028316846592.
            ConversionToSI.Add("in2", 0.00064516)  ' square inches to square meters
            ConversionToSI.Add("ft2", 0.09290304) ' square feet to square meters
            ConversionToSI.Add("m2", 1.0)        ' square meters (already SI)

            ' Volume units - Convert to cubic meters (SI)
            ConversionToSI.Add("mm3", 0.000000001) ' cubic millimeters to cubic meters
            ConversionToSI.Add("cm3", 0.000001)   ' cubic centimeters to cubic meters
            ConversionToSI.Add("in3", 0.000016387064) ' cubic inches to cubic meters
            ConversionToSI.Add("ft3", 0.028316846592) ' cubic feet to cubic meters
            ConversionToSI.Add("m3", 1.0)         ' cubic meters (already SI)
            ConversionToSI.Add("L", 0.001)        ' liters to cubic meters
            ConversionToSI.Add("mL", 0.000001)    ' milliliters to cubic meters

            ' Mass units - Convert to kilograms (SI)
            ConversionToSI.Add("g", 0.001)        ' grams to kilograms
            ConversionToSI.Add("kg", 1.0)         ' kilograms (already SI)
            ConversionToSI.Add("lb", 0.45359237)  ' pounds to kilograms
            ConversionToSI.Add("T(short)", 907.1847) ' US short tons to kilograms
            ConversionToSI.Add("T(metric)", 1000.0) ' metric tons to kilograms
            ConversionToSI.Add("T(long)", 1016.0469088) ' long tons to kilograms

            ' Density units - Convert to kg/m³ (SI)
            ConversionToSI.Add("kg/m3", 1.0)      ' kg per cubic meter (already SI)
            ' 0.45359237 kg / 0.028316846592 m³ ≈ 16.018463 kg/m³. The kips/ft3 factor below
            ' treats a kip as 1000 lb of mass.
            ConversionToSI.Add("lb/ft3", 16.018463) ' lb per cubic foot to kg/m³
            ConversionToSI.Add("pcf", 16.018463)  ' lbs per cubic foot to kg/m³
            ConversionToSI.Add("kips/ft3", 16018.463)  ' kips per cubic foot to kg/m³
            ' This factor is about kips/ft3 × 1728 in³ per ft³.
            ConversionToSI.Add("kips/in3", 27679900)   ' kips per cubic inch to kg/m³
            ConversionToSI.Add("g/cm3", 1000.0)   ' gram per cubic centimeter to kg/m³
            ConversionToSI.Add("mm4", 0.000000000001) ' mm⁴ to m⁴
            ConversionToSI.Add("m4", 1.0)         ' m⁴ (already SI)

            ' Velocity units - Convert to m/s (SI)
            ConversionToSI.Add("m/s", 1.0)        ' meters per second (already SI)
            ConversionToSI.Add("cm/s", 0.01)      ' centimeters per second to m/s
            ConversionToSI.Add("mm/s", 0.001)     ' millimeters per second to m/s
            ConversionToSI.Add("ft/s", 0.3048)    ' feet per second to m/s
            ConversionToSI.Add("in/s", 0.0254)    ' inches per second to m/s
            ' 0.3048 m / 60 s = 0.00508 m/s.
            ConversionToSI.Add("ft/min", 0.00508) ' feet per minute to m/s
            ' 1000 m / 3600 s.
            ConversionToSI.Add("km/h", 0.277777777778) ' kilometers per hour to m/s

            ' Time units - Convert to seconds (SI)
            ConversionToSI.Add("s", 1.0)          ' seconds (already SI)
            ConversionToSI.Add("min", 60.0)       ' minutes to seconds
            ConversionToSI.Add("hr", 3600.0)      ' hours to seconds
            ConversionToSI.Add("days", 86400.0)   ' days to seconds
            ConversionToSI.Add("ms", 0.001)       ' milliseconds to seconds

            ' Define DeepFND's standard metric units (target units for conversion)
            TargetUnits = New Dictionary(Of String, String)()
            TargetUnits.Add("Length", "m")        ' Meters
            ' Displacements use this target instead of Length. For example, 12.7 mm becomes 1.27
            ' cm.
            TargetUnits.Add("SmallLength", "cm")  ' Centimeters for displacements
            TargetUnits.Add("Force", "kN")        ' Kilonewtons
            TargetUnits.Add("Stress", "kPa")      ' Kilopascals
            TargetUnits.Add("MaterialStress", "MPa") ' Megapascals for material properties
            ' This target is a weight per volume in kN/m3. The density factors above reach kg/m³,
            ' which is a mass per volume.
            TargetUnits.Add("Density", "kN/m3")   ' Kilonewtons per cubic meter
            TargetUnits.Add("Area", "m2")         ' Square meters
            TargetUnits.Add("Volume", "m3")       ' Cubic meters
            TargetUnits.Add("Velocity", "m/s")    ' Meters per second
            TargetUnits.Add("Time", "s")          ' Seconds
            TargetUnits.Add("Mass", "kg")         ' Kilograms
            TargetUnits.Add("Inertia", "m4")      ' Meters to the fourth
        End Sub

        ' Initialize comprehensive FHWA field unit dictionary with CORRECTED source units
        Private Shared Sub InitializeFHWAFieldUnits()
            ' Initialize the dictionary for FHWA to DeepFND unit conversion
            FHWAFieldUnits = New Dictionary(Of String, FHWAFieldUnit)()

            ' === HPile Properties ===
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_DepthSection", "Length", True, "mm", "in", 3, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_FlangeWidth", "Length", True, "mm", "in", 3, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_FlangeDepth", "Length", True, "mm", "in", 3, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_WebThickness", "Length", True, "mm", "in", 3, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_CrossSectionArea", "Area", True, "mm2", "in2", 2, "m2", 4)
            ' The "Modulus" category with "modulus" in the field name always maps to
            ' MaterialStress. The Pa value therefore targets MPa.
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_SteelModulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_SteelYieldStrength", "Pressure, Stress", True, "Pa", "ksi", 0, "MPa", 0)
            ' GetDeepFNDQuantityType passes this category through as "Mass/Length".
            Call AddFHWAFieldUnit("tbl_DescriptionHPile", "dbl_WeightPerUnitLength", "Mass/Length", True, "kg/m", "lbf/ft", 1, "kN/m", 2)

            ' === SteelPipe Properties ===
            ' DeepFND stores SI units, FHWA format specification shows English units
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_OuterDiameter", "Length", True, "mm", "in", 2, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_InnerDiameter", "Length", True, "mm", "in", 2, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_WallThickness", "Length", True, "mm", "in", 2, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_CrossSectionArea", "Area", True, "mm2", "in2", 2, "m2", 4)
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_SteelModulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_SteelYieldStrength", "Pressure, Stress", True, "Pa", "ksi", 0, "MPa", 0)
            ' The category text must match GetDeepFNDQuantityType exactly after lowercasing,
            ' including the comma and space in "Pressure, Stress".
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_ConcreteStrength", "Pressure, Stress", True, "Pa", "psi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionSteelPipe", "dbl_ConcreteModulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)

            ' === DrilledShaft Properties ===
            ' DeepFND stores SI units, FHWA format specification shows English units
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_DiameterMain", "Length", True, "mm", "in", 2, "m", 2)
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_DiameterSocket", "Length", True, "mm", "in", 2, "m", 2)
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_CrossSectionArea", "Area", True, "mm2", "in2", 2, "m2", 4)
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_ConcreteStrength", "Pressure, Stress", True, "Pa", "psi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_ConcreteModulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_ReinforcementYieldStrength", "Pressure, Stress", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_ReinforcementModulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionDrilledShaft", "dbl_ReinforcementTotalXArea", "Area", True, "mm2", "in2", 2, "m2", 4)


            ' === AugerCast Properties ===
            ' DeepFND stores SI units, FHWA format specification shows English units
            Call AddFHWAFieldUnit("tbl_DescriptionAugerCast", "dbl_Diameter", "Length", True, "mm", "in", 2, "m", 2)
            Call AddFHWAFieldUnit("tbl_DescriptionAugerCast", "dbl_CrossSectionArea", "Area", True, "mm2", "in2", 2, "m2", 4)
            Call AddFHWAFieldUnit("tbl_DescriptionAugerCast", "dbl_ConcreteStrength", "Pressure, Stress", True, "Pa", "psi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionAugerCast", "dbl_ConcreteModulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionAugerCast", "dbl_ReinforcementYieldStrength", "Pressure, Stress", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionAugerCast", "dbl_ReinforcementModulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)

            ' === Timber Properties ===
            ' DeepFND stores SI units, FHWA format specification shows English units
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_TopDiameter", "Length", True, "mm", "in", 2, "m", 2)
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_TipDiameter", "Length", True, "mm", "in", 2, "m", 2)
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_Modulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_Strength", "Pressure, Stress", True, "Pa", "psi", 0, "MPa", 0)
            ' "Unit Weight" maps to the Density quantity type.
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_UnitWeight", "Unit Weight", True, "kg/m3", "pcf", 1, "kN/m3", 2)

            ' === DeepFoundation Properties ===
            ' DeepFND stores SI units (mm, m), FHWA shows English units (ft)
            Call AddFHWAFieldUnit("tbl_DeepFoundation", "dbl_TotalLength", "Length", True, "mm", "ft", 1, "m", 2)
            Call AddFHWAFieldUnit("tbl_DeepFoundation", "dbl_EmbeddedLength", "Length", True, "mm", "ft", 1, "m", 2)
            ' Elevations are stored in mm like the lengths, not in the feet the display shows.
            Call AddFHWAFieldUnit("tbl_DeepFoundation", "dbl_GroundElevation", "Length", True, "mm", "ft", 1, "m", 2)
            Call AddFHWAFieldUnit("tbl_DeepFoundation", "dbl_TipElevation", "Length", True, "mm", "ft", 1, "m", 2)
            Call AddFHWAFieldUnit("tbl_DeepFoundation", "dbl_TopElevation", "Length", True, "mm", "ft", 1, "m", 2)
            Call AddFHWAFieldUnit("tbl_DeepFoundation", "dbl_PermanentCasedLength", "Length", True, "mm", "ft", 1, "m", 2)

            ' === StepTaper Properties ===
            ' DeepFND stores SI units, FHWA shows English units
            Call AddStepTaperFieldUnits()

            ' === SoilLayer Properties ===
            ' DeepFND stores SI units (Pa, kg/m3, Pa), FHWA shows English units (psf, pcf, ksf)
            Call AddFHWAFieldUnit("tbl_DeepFoundationSoilLayer", "dbl_CohesionInterpreted", "Pressure, Stress", True, "Pa", "psf", 0, "kPa", 0)
            Call AddFHWAFieldUnit("tbl_DeepFoundationSoilLayer", "dbl_UnitWeightInterpreted", "Unit Weight", True, "kg/m3", "pcf", 1, "kN/m3", 2)
            ' Soil moduli also map to MaterialStress because the name contains "modulus". This
            ' matches the MPa metric display unit.
            Call AddFHWAFieldUnit("tbl_DeepFoundationSoilLayer", "dbl_ShearModulusInterpreted", "Modulus", True, "Pa", "ksf", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_DeepFoundationSoilLayer", "dbl_YoungsModulusInterpreted", "Modulus", True, "Pa", "ksf", 0, "MPa", 0)

            ' === ExplorationSoilLayerBoring Properties ===
            Call AddFHWAFieldUnit("tbl_ExplorationSoilLayerBoring", "dbl_CohesionInterpreted", "Pressure, Stress", True, "Pa", "psf", 0, "kPa", 0)
            Call AddFHWAFieldUnit("tbl_ExplorationSoilLayerBoring", "dbl_UnitWeightInterpreted", "Unit Weight", True, "kg/m3", "pcf", 1, "kN/m3", 2)
            Call AddFHWAFieldUnit("tbl_ExplorationSoilLayerBoring", "dbl_ShearModulusInterpreted", "Modulus", True, "Pa", "ksf", 0, "MPa", 0)
            Call AddFHWAFieldUnit("tbl_ExplorationSoilLayerBoring", "dbl_YoungsModulusInterpreted", "Modulus", True, "Pa", "ksf", 0, "MPa", 0)
            ' This key is registered again under the sounding tables with identical settings. The
            ' later call replaces this entry.
            Call AddFHWAFieldUnit("tbl_ExplorationSoilLayerBoring", "dbl_KeyDepthToBottom", "Length", True, "mm", "ft", 1, "m", 2)

            ' === Exploration Properties ===
            Call AddFHWAFieldUnit("tbl_Exploration", "dbl_GroundElevation", "Length", True, "mm", "ft", 1, "m", 2)
            ' Coordinates keep 3 English and 4 metric decimals, more than the elevations.
            Call AddFHWAFieldUnit("tbl_Exploration", "dbl_Easting", "Length", True, "mm", "ft", 3, "m", 4)
            Call AddFHWAFieldUnit("tbl_Exploration", "dbl_Northing", "Length", True, "mm", "ft", 3, "m", 4)

            ' === LoadTest Properties ===
            Call AddLoadTestFieldUnits()

            ' === SOUNDING TABLES ===
            ' === ExplorationBoring Properties ===
            Call AddFHWAFieldUnit("tbl_ExplorationBoring", "dbl_KeyDepth", "Length", True, "mm", "ft", 1, "m", 2)

            ' === ExplorationCPT Properties ===
            Call AddFHWAFieldUnit("tbl_ExplorationCPT", "dbl_KeyDepth", "Length", True, "mm", "ft", 1, "m", 2)

            ' === ExplorationSoilLayerBoring Properties ===
            Call AddFHWAFieldUnit("tbl_ExplorationSoilLayerBoring", "dbl_KeyDepthToBottom", "Length", True, "mm", "ft", 1, "m", 2)

            ' === ExplorationSoilLayerCPT Properties ===
            Call AddFHWAFieldUnit("tbl_ExplorationSoilLayerCPT", "dbl_KeyDepthToBottom", "Length", True, "mm", "ft", 1, "m", 2)

            ' === DeepFoundationSoilLayer Properties ===
            Call AddFHWAFieldUnit("tbl_DeepFoundationSoilLayer", "dbl_KeyDepthToBottom", "Length", True, "mm", "ft", 1, "m", 2)

            ' === Exploration Properties (Add Groundwater Interpreted) ===
            Call AddFHWAFieldUnit("tbl_Exploration", "dbl_GroundElevation", "Length", True, "mm", "ft", 1, "m", 2)
            ' The GroundElevation call just before this one repeats an earlier key and replaces
            ' it. The settings are identical, so nothing changes unless only one copy is edited.
            Call AddFHWAFieldUnit("tbl_Exploration", "dbl_DepthToWaterStatic", "Length", True, "mm", "ft", 1, "m", 2)

            ' === Additional Timber Properties ===
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_TopDiameter", "Length", True, "mm", "in", 2, "m", 2)
            ' Both timber diameters repeat earlier registrations. The later call wins, so any edit
            ' must be made here as well.
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_TipDiameter", "Length", True, "mm", "in", 2, "m", 2)
            Call AddFHWAFieldUnit("tbl_DescriptionTimber", "dbl_MomentInertia", "Inertia", True, "mm4", "in4", 2, "m4", 6)

            Console.WriteLine("Initialized FHWA field units with corrected source units")
        End Sub

        ' Helper function to add field unit configuration
        Private Shared Sub AddFHWAFieldUnit(tableName As String, fieldName As String, unitCategory As String,
                                          shouldConvert As Boolean, storedUnit As String, englishUnit As String, englishDigits As Integer,
                                          metricUnit As String, metricDigits As Integer)
            ' The key is "table.field" and is matched case-sensitively by
            ' ConvertFHWAFieldToDeepFND, so callers must use the same spelling.
            Dim fieldKey As String = $"{tableName}.{fieldName}"
            ' Item assignment, rather than Add, lets a repeated table/field pair overwrite
            ' silently instead of throwing. The last registration wins.
            FHWAFieldUnits.Item(fieldKey) = New FHWAFieldUnit With {
                .TableName = tableName,
                .FieldName = fieldName,
                .UnitCategory = unitCategory,
                .ShouldConvert = shouldConvert,
                .StoredUnit = storedUnit,
                .EnglishUnit = englishUnit,
                .EnglishDigits = englishDigits,
                .MetricUnit = metricUnit,
                .MetricDigits = metricDigits
            }
        End Sub

        ' Load Test Properties section
        Private Shared Sub AddLoadTestFieldUnits()
            ' === LoadTestStatic Properties ===
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_TotalAppliedLoadGeneric", "Force", True,
                                "N", "kips", 0, "kN", 0)
            ' All load-test forces are stored in N, displayed as kips with 0 decimals, or as kN.
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_TotalAppliedLoadCell", "Force", True,
                                "N", "kips", 0, "kN", 0)
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_TotalAppliedLoadJack", "Force", True,
                                "N", "kips", 0, "kN", 0)
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_TotalAppliedLoadStrainGage", "Force", True,
                                "N", "kips", 0, "kN", 0)

            ' LoadTestStatic displacement fields - stored as mm, shown as inches in FHWA Format
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_DisplGeneric", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_DisplPileHeadSurvey", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_DisplDialGage", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_DisplWireLine", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)
            Call AddFHWAFieldUnit("tbl_LoadTestStatic", "dbl_DisplLiquidLevelGage", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)

            Call AddFHWAFieldUnit("tbl_LoadTest", "dbl_StaticTotalLoadApplied", "Force", True,
                                "N", "kips", 0, "kN", 0)
            Call AddFHWAFieldUnit("tbl_LoadTest", "dbl_StaticTotalDisplacement", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)

            ' === LoadTestStatnamic Properties ===
            Call AddFHWAFieldUnit("tbl_LoadTestStatnamic", "dbl_StatnamicForce", "Force", True,
                                "N", "kips", 1, "kN", 0)
            Call AddFHWAFieldUnit("tbl_LoadTestStatnamic", "dbl_StatnamicDisplacement", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)
            Call AddFHWAFieldUnit("tbl_LoadTestStatnamic", "dbl_StatnamicForceMiddendorp", "Force", True,
                                "N", "kips", 1, "kN", 0)
            Call AddFHWAFieldUnit("tbl_LoadTestStatnamic", "dbl_StatnamicDisplacementMiddendorp", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)

            ' === LoadTestOsterberg Properties ===
            Call AddFHWAFieldUnit("tbl_LoadTestOsterberg", "dbl_TopLoad", "Force", True,
                                "N", "kips", 0, "kN", 0)
            Call AddFHWAFieldUnit("tbl_LoadTestOsterberg", "dbl_TopDisplacement", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)
            Call AddFHWAFieldUnit("tbl_LoadTestOsterberg", "dbl_TipLoad", "Force", True,
                                "N", "kips", 0, "kN", 0)
            Call AddFHWAFieldUnit("tbl_LoadTestOsterberg", "dbl_TipDisplacement", "SmallLength", True,
                                "mm", "in", 2, "cm", 1)

            Console.WriteLine("Added corrected load test field unit conversions")
        End Sub

        ' StepTaper Properties
        Private Shared Sub AddStepTaperFieldUnits()
            ' This is called from InitializeFHWAFieldUnits, so it needs FHWAFieldUnits to exist
            ' already.
            Call AddFHWAFieldUnit("tbl_DescriptionStepTaper", "dbl_Diameter", "Length", True, "mm", "in", 2, "m", 2)
            Call AddFHWAFieldUnit("tbl_DescriptionStepTaper", "dbl_Gauge", "Length", True, "mm", "in", 2, "m", 3)
            Call AddFHWAFieldUnit("tbl_DescriptionStepTaper", "dbl_SurfaceArea", "Area", True, "mm2", "in2", 2, "m2", 4)
            Call AddFHWAFieldUnit("tbl_DescriptionStepTaper", "dbl_CrossSectionArea", "Area", True, "mm2", "in2", 2, "m2", 4)
            Call AddFHWAFieldUnit("tbl_DescriptionStepTaper", "dbl_MomentInertia", "Inertia", True, "mm4", "in4", 2, "m4", 6)
            Call AddFHWAFieldUnit("tbl_DescriptionStepTaper", "dbl_Modulus", "Modulus", True, "Pa", "ksi", 0, "MPa", 0)
        End Sub

        ' Convert value from FHWA to DeepFND format using the stored unit of the field configuration
        Public Shared Function ConvertFHWAFieldToDeepFND(value As Double?, tableName As String, fieldName As String) As Double?
            ' Nothing and zero return unchanged, before any lookup or logging, because scaling
            ' zero gives zero. HasValue is tested first so the comparison never sees Nothing.
            If Not value.HasValue OrElse value = 0 Then Return value

            ' FHWAFieldUnits must already be initialised, since the lookup sits outside the Try.
            ' Keys not registered fall to name-based inference, which assumes stored units such as
            ' mm, ft, in, N and Pa.
            Dim fieldKey As String = $"{tableName}.{fieldName}"

            ' Check if we have specific configuration for this field
            If FHWAFieldUnits.ContainsKey(fieldKey) Then
                Dim fieldUnit As FHWAFieldUnit = FHWAFieldUnits.Item(fieldKey)

                ' Check if conversion is needed
                If Not fieldUnit.ShouldConvert Then
                    ' All entries registered here set the flag True. A False entry returns the raw
                    ' stored value.
                    Return value
                End If

                Try
                    ' Use the stored source unit
                    Dim sourceUnit As String = fieldUnit.StoredUnit
                    ' The target is derived from the category and the field name, not from
                    ' MetricUnit. Editing MetricUnit alone does not change what this conversion
                    ' produces.
                    Dim targetQuantityType As String = GetDeepFNDQuantityType(fieldUnit.UnitCategory, fieldUnit.FieldName)

                    Console.WriteLine($"Converting {value} {sourceUnit} to {targetQuantityType} for field {fieldName}")

                    ' Convert using the stored source unit
                    Dim convertedValue As Double? = ConvertToDeepFNDMetric(value, sourceUnit, targetQuantityType)

                    Return convertedValue

                Catch ex As Exception
                    Console.WriteLine($"Error converting field {fieldKey}: {ex.Message}")
                    ' On failure the raw stored value is returned, and the caller cannot tell it
                    ' apart from a converted one.
                    Return value ' Return original value if conversion fails
                End Try
            Else
                ' Field not in FHWAFieldUnits dictionary - use auto-conversion
                ' This handles special cases like load test fields, sounding fields, etc.
                Return AutoConvertFHWAFieldWithProperUnits(value, fieldName)
            End If
        End Function

        ' Helper function specifically for load test value conversion
        Public Shared Function ConvertFHWALoadTestValue(value As Double?, fieldName As String, sourceUnit As String, targetQuantityType As String) As Double?
            ' Nothing and zero return unchanged.
            If Not value.HasValue OrElse value = 0 Then Return value

            ' Null arguments make ToLower throw inside this Try. The caught exception then returns
            ' the value unconverted.
            Try
                ' Forces stored in N are converted to kN, displacements stored in mm to cm

                Select Case targetQuantityType.ToLower()
                    ' Only an "n" source is handled directly, compared case-insensitively. For
                    ' example, 445000 N / 1000 = 445 kN. Any other source unit falls through to
                    ' ConvertToDeepFNDMetric.
                    Case "force"
                        If sourceUnit.ToLower() = "n" Then
                            ' Source is N, convert to kN for DeepFND
                            Return value.Value / 1000.0 ' N to kN
                        End If

                    ' "displacement" is accepted as an alias for SmallLength. For example, 25.4 mm
                    ' / 10 = 2.54 cm.
                    Case "smalllength", "displacement"
                        If sourceUnit.ToLower() = "mm" Then
                            ' Source is mm, convert to cm for DeepFND
                            Return value.Value / 10.0 ' mm to cm
                        End If
                End Select

                ' For other units, use normal conversion
                Return ConvertToDeepFNDMetric(value, sourceUnit, targetQuantityType)

            Catch ex As Exception
                Console.WriteLine($"Error converting load test value {value} {sourceUnit}: {ex.Message}")
                Return value ' Return original value if conversion fails
            End Try
        End Function

        ' Auto-conversion for field names without explicit configuration
        Public Shared Function AutoConvertFHWAField(value As Double?, fieldName As String, Optional hintUnit As String = "") As Double?
            ' Only Nothing short-circuits here, so zero still goes through the conversion.
            If Not value.HasValue Then Return value

            ' fieldName must not be Nothing, because it is lowercased outside any Try.
            Dim lowerField As String = fieldName.ToLower()

            ' Get quantity type from field name
            Dim quantityType As String = ""
            ' A non-empty hint overrides every default unit below. A hint is ignored when the name
            ' matches no branch, and the value then returns unchanged.
            Dim sourceUnit As String = hintUnit

            ' Determine quantity type from field name
            If lowerField.Contains("length") OrElse lowerField.Contains("depth") OrElse
               lowerField.Contains("diameter") OrElse lowerField.Contains("thickness") OrElse
               lowerField.Contains("elevation") OrElse lowerField.Contains("distance") Then
                ' Branches are tested in order and the first match wins. A name containing both
                ' "depth" and "displacement" is therefore treated as a Length in ft.
                quantityType = "Length"
                ' Unlike AutoConvertFHWAFieldWithProperUnits, diameters and thicknesses default to
                ' ft here, not mm.
                If String.IsNullOrEmpty(sourceUnit) Then sourceUnit = "ft"

            ElseIf lowerField.Contains("displacement") OrElse lowerField.Contains("settlement") Then
                quantityType = "SmallLength"
                If String.IsNullOrEmpty(sourceUnit) Then sourceUnit = "in"

            ElseIf lowerField.Contains("load") OrElse lowerField.Contains("force") OrElse
                   lowerField.Contains("resistance") OrElse lowerField.Contains("capacity") Then
                ' "resistance" catches cone tip resistance as a Force in kips here. The other
                ' auto-converter treats those names as Stress in Pa.
                quantityType = "Force"
                If String.IsNullOrEmpty(sourceUnit) Then sourceUnit = "kips"

            ElseIf lowerField.Contains("stress") OrElse lowerField.Contains("pressure") OrElse
                   lowerField.Contains("strength") OrElse lowerField.Contains("cohesion") OrElse
                   lowerField.Contains("modulus") Then
                If lowerField.Contains("concrete") OrElse lowerField.Contains("steel") OrElse
                   lowerField.Contains("reinforcement") OrElse lowerField.Contains("timber") Then
                    ' Names that also mention a material default to psi and target MPa. Other
                    ' stress names default to psf and target kPa.
                    quantityType = "MaterialStress"
                    If String.IsNullOrEmpty(sourceUnit) Then sourceUnit = "psi"
                Else
                    quantityType = "Stress"
                    If String.IsNullOrEmpty(sourceUnit) Then sourceUnit = "psf"
                End If

            ElseIf lowerField.Contains("weight") OrElse lowerField.Contains("density") OrElse
                   lowerField.Contains("unitweight") Then
                quantityType = "Density"
                If String.IsNullOrEmpty(sourceUnit) Then sourceUnit = "pcf"

            ElseIf lowerField.Contains("area") Then
                ' Area is tested last, so any name that also contains a length, force or stress
                ' word takes that branch instead.
                quantityType = "Area"
                If String.IsNullOrEmpty(sourceUnit) Then sourceUnit = "in2"

            Else
                ' Default: return original value if we can't determine type
                Return value
            End If

            ' Perform conversion
            Return ConvertToDeepFNDMetric(value, sourceUnit, quantityType)
        End Function

        ' Automatic unit conversion helper that determines appropriate units from field names
        Private Shared Function AutoConvertFHWAFieldWithProperUnits(value As Double?, fieldName As String) As Double?
            ' Only fields absent from FHWAFieldUnits reach this function. The stored units assumed
            ' here differ from the English defaults of AutoConvertFHWAField.
            If Not value.HasValue Then Return value

            ' Automatic unit conversion only for special cases not in FHWAFieldUnits dictionary
            ' This includes: load test fields, sounding fields, multi-field columns, etc.

            Dim lowerField As String = fieldName.ToLower()
            ' Order matters. The section-dimension test must precede the general "depth" test, and
            ' the sounding test must precede the force test.
            Dim storedUnit As String = ""
            Dim targetQuantityType As String = ""

            ' Determine the appropriate stored unit and target quantity type based on field name patterns
            If lowerField.Contains("diameter") OrElse lowerField.Contains("thickness") OrElse
               lowerField.Contains("width") OrElse (lowerField.Contains("depth") AndAlso lowerField.Contains("section")) Then
                ' Pile section dimensions stored in mm, converted to meters
                storedUnit = "mm"
                ' "dbl_DepthSection" contains both "depth" and "section", so it is taken as mm.
                ' "dbl_KeyDepth" contains no "section" and falls to the next branch as ft.
                targetQuantityType = "Length"

            ElseIf lowerField.Contains("length") OrElse lowerField.Contains("elevation") OrElse
                   lowerField.Contains("distance") OrElse lowerField.Contains("depth") Then
                ' Foundation lengths taken as feet, converted to meters
                storedUnit = "ft"
                ' Lengths reaching this branch are taken as feet, not as the mm used by the
                ' registered fields.
                targetQuantityType = "Length"

            ElseIf lowerField.Contains("displacement") OrElse lowerField.Contains("settlement") Then
                ' Displacement taken as inches, converted to cm
                storedUnit = "in"
                targetQuantityType = "SmallLength"

            ElseIf lowerField.Contains("uncorrectedtipresistance") OrElse lowerField.Contains("sleevefriction") OrElse
                   lowerField.Contains("measuredporepressure") OrElse lowerField.Contains("conetipresistance") Then
                ' Sounding pressure data stored in Pa, converted to kPa
                storedUnit = "Pa"
                ' Cone tip names contain "resistance", so this branch must stay above the force
                ' branch. Otherwise those values would be read as N forces.
                targetQuantityType = "Stress"

            ElseIf lowerField.Contains("load") OrElse lowerField.Contains("force") OrElse
                   lowerField.Contains("capacity") OrElse lowerField.Contains("resistance") Then
                ' Forces stored in native precision (N), shown in kips in FHWA Format, converted to kN
                storedUnit = "N"
                ' For example, 445000 N becomes 445 kN.
                targetQuantityType = "Force"

            ElseIf lowerField.Contains("area") OrElse lowerField.Contains("crosssection") Then
                storedUnit = "mm2"
                targetQuantityType = "Area"

            ElseIf lowerField.Contains("stress") OrElse lowerField.Contains("pressure") OrElse
                   lowerField.Contains("strength") OrElse lowerField.Contains("cohesion") OrElse
                   lowerField.Contains("modulus") Then
                ' Pressure values stored in Pa
                ' Covers: soil stress, material strength/modulus
                If lowerField.Contains("concrete") OrElse lowerField.Contains("steel") OrElse
                   lowerField.Contains("reinforcement") OrElse lowerField.Contains("timber") Then
                    ' Material stresses and moduli target MPa. Soil stresses in the Else branch
                    ' target kPa, and both are taken as stored in Pa.
                    storedUnit = "Pa"
                    targetQuantityType = "MaterialStress"
                Else
                    storedUnit = "Pa"
                    targetQuantityType = "Stress"
                End If

            ElseIf lowerField.Contains("weight") OrElse lowerField.Contains("density") Then
                ' Any name containing "weight" lands here, including weight-per-length names.
                storedUnit = "kg/m3"
                targetQuantityType = "Density"

            Else
                ' Could not determine units - log warning and return original value
                ' This prevents incorrect conversions for unknown fields
                Console.WriteLine($"Warning: Could not determine units for field {fieldName}")
                ' Unrecognised names return the stored value unchanged instead of guessing a unit.
                Return value
            End If

            ' Log the conversion for debugging
            Console.WriteLine($"Auto-converting {value} {storedUnit} to {targetQuantityType} for field {fieldName}")

            ' Perform the conversion
            Return ConvertToDeepFNDMetric(value, storedUnit, targetQuantityType)
        End Function

        ' Helper function to map FHWA unit categories to DeepFND unit quantity types
        Private Shared Function GetDeepFNDQuantityType(unitCategory As String, fieldName As String) As String
            ' The category is lowercased and compared exactly. Any text not listed below yields
            ' "Unknown".
            Select Case unitCategory.ToLower()
                Case "modulus", "pressure, stress"
                    ' Distinguish between soil stress and material stress
                    If fieldName.ToLower().Contains("concrete") OrElse fieldName.ToLower().Contains("steel") OrElse
                       fieldName.ToLower().Contains("reinforcement") OrElse fieldName.ToLower().Contains("timber") OrElse
                       fieldName.ToLower().Contains("modulus") Then
                        Return "MaterialStress"
                    Else
                        Return "Stress"
                    End If
                Case "length"
                    ' Small lengths like displacements use cm
                    If fieldName.ToLower().Contains("displacement") OrElse fieldName.ToLower().Contains("settlement") Then
                        Return "SmallLength"
                    Else
                        Return "Length"
                    End If
                Case "force"
                    Return "Force"
                Case "area"
                    Return "Area"
                Case "unit weight", "density"
                    Return "Density"
                Case "mass/length"
                    Return "Mass/Length"
                Case "smalllength"
                    Return "SmallLength"
                Case "inertia"
                    Return "Inertia"
                Case Else
                    Return "Unknown"
            End Select
        End Function

    End Class

End Module
