Partial Module MOD_ImportFHWAdatabase


    Partial Public Class FHWAUnitConverter

        ' Unit conversion factors to SI (meters, kilonewtons)

        ' Target DeepFND units


        ' Field to unit mappings

        ''' <summary>
        ''' Describes how one database field is stored and shown: its unit category, whether it is
        ''' converted, the unit it is stored in, and the English and metric display units with their
        ''' decimal digits.
        ''' </summary>
        Public Structure FHWAFieldUnit
            Public TableName As String
            Public FieldName As String
            Public UnitCategory As String
            Public ShouldConvert As Boolean
            Public StoredUnit As String
            Public EnglishUnit As String
            Public EnglishDigits As Integer
            Public MetricUnit As String
            Public MetricDigits As Integer
        End Structure


        ''' <summary>
        ''' Convert FHWA imperial data to DeepFND metric units based on stored values
        ''' </summary>
        ''' <param name="value">Value to convert</param>
        ''' <param name="fromUnit">Source unit from database (case-insensitive)</param>
        ''' <param name="quantityType">Type of quantity (Stress, Length, Force, etc.)</param>
        ''' <returns>Converted value in DeepFND metric units</returns>
        ''' <remarks>Always converts TO metric regardless of source system</remarks>
        Public Shared Function ConvertToDeepFNDMetric(ByVal value As Double?, ByVal fromUnit As String, ByVal quantityType As String) As Double?
            ' Null passes through as null. Zero is returned without a unit lookup, which is what
            ' any linear factor would give anyway.
            If Not value.HasValue OrElse value.Value = 0 Then Return value
            ' With no source unit there is nothing to convert from, so the value is returned
            ' unchanged rather than guessed.
            If String.IsNullOrEmpty(fromUnit) Then Return value

            Try
                ' The cleaned unit is lowercase unless one of the named spellings maps to a
                ' canonical form. The dictionary lookups and the density and mass branches below
                ' all see this string.
                Dim cleanFromUnit As String = CleanUnitString(fromUnit)
                Dim targetUnit As String = ""

                ' Determine target metric unit based on quantity type
                Select Case quantityType
                    Case "MaterialStress"
                        targetUnit = "MPa"  ' DeepFND uses MPa for stress values
                    Case "Stress"
                        targetUnit = "kPa"  ' Standard stress in kPa for other uses
                    Case "SmallLength"
                        targetUnit = "cm"   ' Small lengths like displacement in cm
                    Case "Length"
                        targetUnit = "m"    ' Regular lengths in meters
                    Case "Force"
                        targetUnit = "kN"
                    Case "Area"
                        targetUnit = "m2"
                    ' Density and mass per length return here and never reach the ConversionToSI
                    ' path, so their factors live in the helper methods.
                    Case "Density"
                        ' Special handling for density (pcf/lb/ft3 to kN/m³)
                        Return ConvertDensityToKNPerM3(value.Value, cleanFromUnit)
                    Case "Mass/Length"
                        ' Special handling for pile mass per length (lbf/ft to kg/m)
                        Return ConvertMassPerLength(value.Value, cleanFromUnit)
                    ' A quantity type without a TargetUnits entry yields "unknown", which then
                    ' goes through the target check below like any other missing key.
                    Case Else
                        ' Use target unit from mapping
                        targetUnit = GetTargetUnit(quantityType)
                End Select

                ' Check if source unit is recognized
                If Not ConversionToSI.ContainsKey(cleanFromUnit) Then
                    Console.WriteLine(String.Format("Warning: Unknown unit '{0}' for {1}", cleanFromUnit, quantityType))
                    Return value
                End If

                ' The result is value × factor(from) ÷ factor(to). If "ft" holds 0.3048 and "m"
                ' holds 1, then 10 ft gives 3.048 m.
                Dim valueInSI As Double = value.Value * ConversionToSI(cleanFromUnit)

                ' Check if target unit is recognized  
                If Not ConversionToSI.ContainsKey(targetUnit) Then
                    Console.WriteLine(String.Format("Warning: Unknown target unit '{0}' for {1}", targetUnit, quantityType))
                    ' This fallback is in ConversionToSI's base unit, not the requested target
                    ' unit, so the caller gets a differently scaled number with only a console
                    ' warning.
                    Return valueInSI ' Return SI value as fallback
                End If

                Return valueInSI / ConversionToSI(targetUnit)

            Catch ex As Exception
                ' Any exception returns the original unconverted value, so a caller cannot tell a
                ' failed conversion from a value already in metric.
                Console.WriteLine(String.Format("Error converting {0} from {1} to {2}: {3}", value, fromUnit, quantityType, ex.Message))
                Return value
            End Try
        End Function

        ''' <summary>
        ''' Convert pile mass per length from FHWA to DeepFND units
        ''' </summary>
        ''' <param name="value">Mass value (FHWA may already store as kg/m)</param>
        ''' <param name="fromUnit">Source unit string</param>
        ''' <returns>Mass in kg/m (SI)</returns>
        Private Shared Function ConvertMassPerLength(ByVal value As Double, ByVal fromUnit As String) As Double
            ' Lowering here keeps matching case-insensitive even if the unit was not cleaned
            ' first.
            Dim cleanInputUnit As String = fromUnit.ToLower()

            Select Case cleanInputUnit
                Case "kg/m"
                    ' FHWA already stores in kg/m, no conversion needed
                    Return value
                ' lbf/ft is handled as a mass per length, the same as lb/ft. For example, 20 lb/ft
                ' × 1.48816 = 29.76 kg/m.
                Case "lbf/ft", "lb/ft"
                    ' Convert from pounds per foot to kilograms per meter
                    ' 1 lbf/ft = 1.48816 kg/m
                    Return value * 1.48816
                ' An unrecognized unit returns the number unchanged and, unlike the general path,
                ' gives no warning.
                Case Else
                    ' Return as-is for unrecognized units
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Get FHWA field unit information
        ''' </summary>
        Public Shared Function GetFHWAFieldUnit(ByVal tableName As String, ByVal fieldName As String) As FHWAFieldUnit?
            ' Keys have the form "Table.Field". A missing pair returns Nothing, so callers must
            ' test HasValue.
            Dim key As String = $"{tableName}.{fieldName}"
            If FHWAFieldUnits.ContainsKey(key) Then
                Return FHWAFieldUnits(key)
            End If

            ' If not found, return Nothing
            Return Nothing
        End Function

        ''' <summary>
        ''' Check if a field should be converted
        ''' </summary>
        Public Shared Function ShouldConvertField(ByVal tableName As String, ByVal fieldName As String) As Boolean
            Dim fieldUnit As FHWAFieldUnit? = GetFHWAFieldUnit(tableName, fieldName)
            ' An unmapped field counts as one not to be converted.
            Return fieldUnit.HasValue AndAlso fieldUnit.Value.ShouldConvert
        End Function

        ''' <summary>
        ''' Convert density from various units to kN/m³
        ''' </summary>
        ''' <param name="value">Value to convert</param>
        ''' <param name="fromUnit">Source unit (pcf, lb/ft3, kg/m3, etc.)</param>
        ''' <returns>Density in kN/m³</returns>
        ''' <remarks>1 pcf = 0.157084511467 kN/m³</remarks>
        Private Shared Function ConvertDensityToKNPerM3(ByVal value As Double, ByVal fromUnit As String) As Double
            Dim cleanUnit As String = fromUnit.ToLower()

            Select Case cleanUnit
                Case "kg/m3"
                    ' 1 kg/m³ = 0.00980665 kN/m³
                    Return value * 0.00980665
                ' For example, 120 pcf × 0.157084511467 ≈ 18.85 kN/m³.
                Case "lb/ft3", "pcf"
                    ' Convert pcf to kN/m³
                    Return value * 0.157084511467
                ' This factor is 1000 times the pcf factor, so 0.12 kip/ft³ gives the same 18.85
                ' kN/m³ as 120 pcf.
                Case "kips/ft3"
                    ' 1 kip/ft³ = 157.084511467 kN/m³
                    Return value * 157.084511467
                ' For example, 2.0 g/cm³ gives 19.61 kN/m³.
                Case "g/cm3"
                    ' Convert g/cm³ to kN/m³ for DeepFND compatibility
                    ' 1 g/cm³ = 9.80665 kN/m³
                    Return value * 9.80665
                ' The ConversionToSI factor is taken to bring the value to kg/m³ before the weight
                ' factor is applied.
                Case Else
                    ' Try to convert using general mass unit conversions then to kN/m³
                    ' For other mass units, convert to kg/m³ then to kN/m³: 1 kg/m3 = 0.00980665 kN/m3
                    If ConversionToSI.ContainsKey(fromUnit) Then
                        ' Convert to kg/m3 first then to kN/m3
                        Return value * ConversionToSI(fromUnit) * 0.00980665
                    End If
                    ' Units known to neither branch are returned as they came in, with no warning.
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Get target unit for a quantity type
        ''' </summary>
        Private Shared Function GetTargetUnit(ByVal quantityType As String) As String
            If TargetUnits.ContainsKey(quantityType) Then
                Return TargetUnits(quantityType)
            End If

            Return "unknown"
        End Function

        ''' <summary>
        ''' Clean unit string for consistent lookup
        ''' </summary>
        Private Shared Function CleanUnitString(ByVal unit As String) As String
            If String.IsNullOrEmpty(unit) Then Return ""

            ' Remove common variations
            Dim cleaned As String = unit.Trim().ToLower()

            ' Handle common unit variations
            Select Case cleaned
                ' Every Case label must be lowercase because cleaned was lowered above. lbf/ft3 is
                ' folded to lb/ft3 so the density helper only needs that spelling plus pcf.
                Case "pounds/foot^3", "lbf/ft3", "lb/ft^3"
                    ' Keep pcf as is for ConvertDensityToKNPerM3
                    Return "lb/ft3"
                Case "pounds/inch^2", "lbf/in^2", "lb/in^2"
                    Return "lbf/in2"
                Case "kilo pounds", "kip(f)", "kilopound", "kilopounds"
                    Return "kips"
                Case "feet", "foot"
                    Return "ft"
                Case "inches", "inch"
                    Return "in"
                Case "meters", "metre", "metres"
                    Return "m"
                Case "millimeters", "millimetre", "millimetres"
                    Return "mm"
                Case "centimeters", "centimetre", "centimetres"
                    Return "cm"
                ' The canonical outputs kN, kPa and MPa are mixed-case, while unmatched input such
                ' as kn or kpa comes back lowercase. ConversionToSI is looked up with exactly
                ' these strings.
                Case "kilonewtons", "kilonewton"
                    Return "kN"
                Case "kilopascals", "kilopascal"
                    Return "kPa"
                Case "megapascals", "megapascal"
                    Return "MPa"
                Case "pounds per square inch"
                    Return "psi"
                Case "pounds per square foot"
                    Return "psf"
                Case "kips per square foot"
                    Return "ksf"
                Case "kips per square inch"
                    Return "ksi"
                Case Else
                    ' Unknown spellings pass through lowercased rather than rejected. The caller
                    ' decides whether they are known.
                    Return cleaned
            End Select
        End Function

        ''' <summary>
        ''' Length conversion: English to metric
        ''' </summary>
        Public Shared Function ConvertLengthToMeters(ByVal value As Double?, ByVal fromUnit As String) As Double?
            Return ConvertToDeepFNDMetric(value, fromUnit, "Length")
        End Function

        ''' <summary>
        ''' Displacement conversion: English to metric  
        ''' </summary>
        Public Shared Function ConvertDisplacementToCm(ByVal value As Double?, ByVal fromUnit As String) As Double?
            Return ConvertToDeepFNDMetric(value, fromUnit, "SmallLength")
        End Function

        ''' <summary>
        ''' Force conversion: English to metric
        ''' </summary>
        Public Shared Function ConvertForceToKN(ByVal value As Double?, ByVal fromUnit As String) As Double?
            Return ConvertToDeepFNDMetric(value, fromUnit, "Force")
        End Function

        ''' <summary>
        ''' Stress conversion: English to metric (for soil properties) - converts to kPa
        ''' </summary>
        Public Shared Function ConvertStressToKPa(ByVal value As Double?, ByVal fromUnit As String) As Double?
            Return ConvertToDeepFNDMetric(value, fromUnit, "Stress")
        End Function

        ''' <summary>
        ''' Material stress conversion: English to metric (for pile stiffness and capacities) - converts to MPa
        ''' </summary>
        Public Shared Function ConvertStressToMPa(ByVal value As Double?, ByVal fromUnit As String) As Double?
            Return ConvertToDeepFNDMetric(value, fromUnit, "MaterialStress")
        End Function

        ''' <summary>
        ''' Density conversion: English to metric
        ''' </summary>
        Public Shared Function ConvertDensityToKNPerM3(ByVal value As Double?, ByVal fromUnit As String) As Double?
            ' This Double? overload goes through ConvertToDeepFNDMetric. Calls inside this class
            ' with a plain Double bind to the private overload instead and skip the null, zero and
            ' unit-cleaning steps.
            Return ConvertToDeepFNDMetric(value, fromUnit, "Density")
        End Function

        ''' <summary>
        ''' Area conversion: English to metric
        ''' </summary>
        Public Shared Function ConvertAreaToM2(ByVal value As Double?, ByVal fromUnit As String) As Double?
            Return ConvertToDeepFNDMetric(value, fromUnit, "Area")
        End Function


        ''' <summary>
        ''' Convert length between unit systems (feet / meters)
        ''' </summary>
        ''' <param name="value">Length value</param>
        ''' <param name="fromSystem">Source unit system</param>
        ''' <param name="toSystem">Target unit system</param>
        ''' <returns>Length in the target unit system</returns>
        Public Shared Function ConvertLength(ByVal value As Double?, ByVal fromSystem As Integer, ByVal toSystem As Integer) As Double?
            If Not value.HasValue Then Return Nothing
            Select Case fromSystem
                ' System code 1 is feet and 2 is meters. Any other code, or an unmatched target,
                ' returns the value unchanged.
                Case 1 ' English (feet)
                    Select Case toSystem
                        Case 1 ' No conversion needed if toSystem is also English
                            Return value
                        Case 2 ' Metric (meters)
                            ' English to metric uses ConversionToSI, but the reverse divides by a
                            ' fixed 0.3048, so a round trip only matches if the "ft" and "m"
                            ' factors agree with it.
                            Return ConvertLengthToMeters(value, "ft")
                    End Select

                Case 2 'Metric (meters)
                    Select Case toSystem
                        Case 1
                            ' For example, 3.048 m ÷ 0.3048 = 10 ft.
                            Return value / 0.3048
                        Case 2
                            Return value

                    End Select
            End Select
            Return value ' Unknown unit system
        End Function

        ''' <summary>
        ''' Convert force between unit systems (kips / kN)
        ''' </summary>
        Public Shared Function ConvertForce(ByVal value As Double?, ByVal fromSystem As Integer, ByVal toSystem As Integer) As Double?
            If Not value.HasValue Then Return Nothing
            Select Case fromSystem
                Case 1 ' English (kips)
                    Select Case toSystem
                        Case 1 ' No conversion needed if toSystem is also English
                            Return value
                        Case 2
                            Return ConvertForceToKN(value, "kips")
                    End Select


                Case 2 'Metric (kN)
                    Select Case toSystem
                        Case 1 ' Convert kN to kips
                            ' 1 kip = 4.44822 kN, so 444.822 kN gives 100 kips.
                            Return value / 4.44822
                        Case 2 ' No conversion needed if toSystem is also Metric
                            Return value
                    End Select

            End Select
            Return value ' Unknown unit system
        End Function

        ''' <summary>
        ''' Converts displacement between system 1 (inches) and system 2 (centimeters). Any other
        ''' code returns the value unchanged.
        ''' </summary>
        Public Shared Function ConvertDisplacement(ByVal value As Double?, ByVal fromSystem As Integer, ByVal toSystem As Integer) As Double?

            If Not value.HasValue Then Return Nothing

            Select Case fromSystem
                Case 1 ' English (inch)
                    Select Case toSystem
                        Case 1 ' No conversion needed if toSystem is also English
                            Return value
                        Case 2
                            Return ConvertDisplacementToCm(value, "in")

                    End Select
                Case 2 ' Metric (cm)
                    Select Case toSystem
                        Case 1
                            ' For example, 5.08 cm ÷ 2.54 = 2 in.
                            Return value / 2.54
                        Case 2
                            ' No conversion needed if toSystem is also Metric
                            Return value
                    End Select

            End Select


            Return value ' Unknown unit system
        End Function



        ''' <summary>
        ''' Converts stress between system 1 (psf) and system 2 (kPa). Any other code returns the
        ''' value unchanged.
        ''' </summary>
        Public Shared Function ConvertStress(ByVal value As Double?, ByVal fromSystem As Integer, ByVal toSystem As Integer) As Double?

            If Not value.HasValue Then Return Nothing

            Select Case fromSystem
                Case 1 ' English (psf)
                    Select Case toSystem
                        Case 1
                            Return value
                        Case 2
                            Return ConvertStressToKPa(value, "psf")

                    End Select

                Case 2 'METRIC (KPA)
                    Select Case toSystem
                        Case 1
                            ' 1 psf = 0.047880259 kPa, so 4.7880259 kPa gives 100 psf.
                            Return value / 0.047880259
                        Case 2
                            ' No conversion needed if toSystem is also Metric
                            Return value
                    End Select

            End Select

            Return value ' Unknown unit system

        End Function

    End Class


End Module
