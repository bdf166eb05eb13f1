Partial Friend Module SectionPropertyQueries
    Partial Public Class FieldConverter

        ''' <summary>
        ''' Convert a FHWA data field to its proper DeepFND unit category based on the field name.
        ''' This function asserts what unit each FHWA field should be in based on naming conventions.
        ''' </summary>
        ''' <param name="value">The numerical value to convert</param>
        ''' <param name="fieldName">The FHWA field name</param>
        ''' <param name="inputUnit">Optional: The unit of the input value. If provided, overrides default assertion.</param>
        ''' <returns>The converted value in proper DeepFND metric units</returns>
        Public Shared Function AutoConvertFHWAField(value As Double?, fieldName As String, Optional inputUnit As String = "") As Double?
            If Not value.HasValue Then Return Nothing

            ' Get the base field type (lowercase for matching)
            Dim fieldLower = fieldName.ToLower()

            Dim defaultUnit As String = ""
            Dim deepFNDCategory As String = inputUnit ' Use provided inputUnit if available

            ' Density/Unit weight fields
            If fieldLower.Contains(TextDecoder.Decode("", 59232)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 59628)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 61221)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 60876)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 61790)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 60209)) Then
                defaultUnit = "pcf"
                If String.IsNullOrEmpty(deepFNDCategory) Then deepFNDCategory = "unitweight"

                ' Spring stiffness
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 60314)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 59883)) Then
                defaultUnit = "kN/m"
                If String.IsNullOrEmpty(deepFNDCategory) Then deepFNDCategory = "springstiffness"

                ' Geometric dimensions
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 58424)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 62335)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 58282)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 57548)) Then
                defaultUnit = "ft"
                If String.IsNullOrEmpty(deepFNDCategory) Then deepFNDCategory = "distancelarge"

            ElseIf fieldLower.Contains(TextDecoder.Decode("", 58309)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 63203)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 62707)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 58121)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 62976)) Then
                If fieldLower.Contains(TextDecoder.Decode("", 62706)) OrElse
                   fieldLower.Contains(TextDecoder.Decode("", 62656)) OrElse
                   fieldLower.Contains(TextDecoder.Decode("", 59991)) OrElse
                   fieldLower.Contains(TextDecoder.Decode("", 58076)) Then
                    defaultUnit = TextDecoder.Decode("", 62635)
                    deepFNDCategory = If(String.IsNullOrEmpty(deepFNDCategory), TextDecoder.Decode("", 60213), deepFNDCategory)
                Else
                    defaultUnit = TextDecoder.Decode("", 60220)
                    deepFNDCategory = If(String.IsNullOrEmpty(deepFNDCategory), TextDecoder.Decode("", 58087), deepFNDCategory)
                End If

                ' Pressure/Stress fields
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 61893)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 58768)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 60957)) Then
                defaultUnit = "tsf"
                If String.IsNullOrEmpty(deepFNDCategory) Then deepFNDCategory = "pressure"

                ' Angles
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 57717)) Then
                defaultUnit = "degrees"
                If String.IsNullOrEmpty(deepFNDCategory) Then deepFNDCategory = "angle"

            Else
                ' Unknown field - return as is
                Return value
            End If


            ' Convert from FHWA units to DeepFND metric
            Return ConvertToDeepFNDMetric(value, deepFNDCategory, defaultUnit)
        End Function

        ''' <summary>
        ''' Convert a FHWA data field to proper DeepFND metric units by specifying both input and output units
        ''' This function ensures proper unit conversion between FHWA and DeepFND systems.
        ''' </summary>
        ''' <param name="value">The numerical value to convert</param>
        ''' <param name="fieldName">The FHWA field name</param>
        ''' <returns>The converted value in proper DeepFND metric units</returns>
        Private Shared Function AutoConvertFHWAFieldWithProperUnits(value As Double?, fieldName As String) As Double?
            If Not value.HasValue Then Return Nothing

            ' Get the base field type (lowercase for matching)
            Dim fieldLower = fieldName.ToLower()

            ' Define proper FHWA input units and DeepFND output units based on field type
            Dim fhwaInputUnit As String = ""
            Dim deepFndOutputUnit As String = ""

            ' Density/Unit weight fields: pcf (pounds per cubic foot)
            If fieldLower.Contains(TextDecoder.Decode("", 59539)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 62451)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 58787)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 58950)) OrElse
               (fieldLower.Contains(TextDecoder.Decode("", 61646)) AndAlso fieldLower.Contains(TextDecoder.Decode("", 60069))) Then
                fhwaInputUnit = "pcf"
                deepFndOutputUnit = TextDecoder.Decode("", 61032)

                ' Cohesion/Stress: tsf (tons per square foot)
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 62618)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 63280)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 57606)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 61646)) Then
                fhwaInputUnit = "tsf"
                deepFndOutputUnit = TextDecoder.Decode("", 61032)

                ' Angles: degrees
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 60087)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 61692)) Then
                fhwaInputUnit = "degrees"
                deepFndOutputUnit = TextDecoder.Decode("", 59090)

                ' Geometric dimensions: feet → meters
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 63259)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 63463)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 58154)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 59077)) Then
                fhwaInputUnit = "ft"
                deepFndOutputUnit = "m"

            ElseIf fieldLower.Contains(TextDecoder.Decode("", 59625)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 60398)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 63247)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 57907)) Then
                fhwaInputUnit = TextDecoder.Decode("", 58161)
                deepFndOutputUnit = TextDecoder.Decode("", 59065)

            ElseIf fieldLower.Contains(TextDecoder.Decode("", 59372)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 62659)) Then
                fhwaInputUnit = TextDecoder.Decode("", 58017)
                deepFndOutputUnit = TextDecoder.Decode("", 62831)

            ElseIf fieldLower.Contains(TextDecoder.Decode("", 57585)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 58941)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 61917)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 61973)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 63076)) Then
                If fieldLower.Contains(TextDecoder.Decode("", 60932)) OrElse
                   fieldLower.Contains(TextDecoder.Decode("", 58242)) OrElse
                   fieldLower.Contains(TextDecoder.Decode("", 61307)) OrElse
                   fieldLower.Contains(TextDecoder.Decode("", 61813)) Then
                    fhwaInputUnit = "ft"
                    deepFndOutputUnit = TextDecoder.Decode("", 57846)
                Else
                    fhwaInputUnit = "ft"
                    deepFndOutputUnit = "m"
                End If

                ' Pile stiffness
            ElseIf fieldLower.Contains(TextDecoder.Decode("", 57546)) OrElse
               fieldLower.Contains(TextDecoder.Decode("", 63622)) Then
                fhwaInputUnit = "kN/m"
                deepFndOutputUnit = TextDecoder.Decode("", 59595)

                ' If we can't determine proper units, log warning and return as is
            Else
                Console.WriteLine($"WARNING: Could not determine proper FHWA input units for field '{fieldName}'. Returning value unchanged.")
                Return value
            End If

            Console.WriteLine(String.Format(TextDecoder.Decode("", 61172), value, fhwaInputUnit, deepFndOutputUnit, fieldName))

            ' Convert from FHWA units to DeepFND metric
            Return ConvertToDeepFNDMetric(value, fhwaInputUnit, deepFndOutputUnit)
        End Function

        ''' <summary>
        ''' Determine the DeepFND quantity type based on field name and inferred unit
        ''' </summary>
        Private Shared Function GetDeepFNDQuantityType(quantityName As String, unit As String) As String
            Select Case quantityName.ToLower()
                Case TextDecoder.Decode("", 61628), TextDecoder.Decode("", 61399)
                    If unit.ToLower().Contains(TextDecoder.Decode("", 59526)) OrElse unit.ToLower().Contains(TextDecoder.Decode("", 61488)) OrElse unit.ToLower().Contains(TextDecoder.Decode("", 59371)) OrElse unit.ToLower().Contains(TextDecoder.Decode("", 61597)) OrElse unit.ToLower().Contains(TextDecoder.Decode("", 61628)) Then
                        Return TextDecoder.Decode("", 62714)
                    Else
                        Return TextDecoder.Decode("", 58180)
                    End If

                Case TextDecoder.Decode("", 60577)
                    If unit.ToLower().Contains(TextDecoder.Decode("", 58049)) OrElse unit.ToLower().Contains(TextDecoder.Decode("", 62167)) Then
                        Return TextDecoder.Decode("", 62774)
                    Else
                        Return TextDecoder.Decode("", 59678)
                    End If

                Case TextDecoder.Decode("", 59041)
                    Return TextDecoder.Decode("", 63457)

                Case TextDecoder.Decode("", 62641)
                    Return TextDecoder.Decode("", 57538)

                Case TextDecoder.Decode("", 59975), TextDecoder.Decode("", 60989)
                    Return TextDecoder.Decode("", 58457)

                Case TextDecoder.Decode("", 61022)
                    Return TextDecoder.Decode("", 58183)

                Case Else
                    Return TextDecoder.Decode("", 63679) ' Default
            End Select
        End Function

        ''' <summary>
        ''' Convert a value to DeepFND standard units using the conversion factor dictionary
        ''' </summary>
        ''' <param name="value">Value to convert</param>
        ''' <param name="ov">Original units</param>
        ''' <param name="ptiu">Preferred target units</param>
        ''' <returns>Converted value, or the original value if conversion fails</returns>
        Public Shared Function ConvertToDeepFNDMetric(value As Double?, ov As String, ptiu As String) As Double?
            If Not value.HasValue OrElse value.Value = BinaryResources.GetDouble(8) Then
                Return value
            End If

            If String.IsNullOrEmpty(ov) Then
                Return value
            End If

            Try
                ' Clean the unit string to handle any formatting issues
                Dim cleanOV As String = CleanUnitString(ov)

                Dim gov As String = ""
                Dim valueInGov As Double

                Select Case ptiu
                    Case "Pressure"
                        gov = "MPa"
                    Case "Stress"
                        gov = TextDecoder.Decode("", 58213)
                    Case TextDecoder.Decode("", 63443)
                        gov = "g/cm3"
                    Case TextDecoder.Decode("", 62121)
                        gov = "kN/m3"
                    Case "Specific_Weight"
                        gov = TextDecoder.Decode("", 61602)
                    Case TextDecoder.Decode("", 57954)
                        gov = "m"
                    Case TextDecoder.Decode("", 62203)
                        ' Special handling for density conversions delegated to helper functions
                        Return ConvertDensityToKNPerM3(value.Value, cleanOV)
                    Case TextDecoder.Decode("", 61148)
                        Return ConvertMassPerLength(value.Value, cleanOV)
                    Case Else
                        gov = GetTargetUnit(ptiu)
                End Select
                If Not _conversionFactors.ContainsKey(cleanOV) Then
                    Console.WriteLine($"ConvertToDeepFNDMetric: Unit '{cleanOV}' not found in Conversions dictionary for preferred unit type '{ptiu}'. Returning original value.")
                    Return value
                End If
                valueInGov = value.Value * _conversionFactors(cleanOV)

                If Not _conversionFactors.ContainsKey(gov) Then
                    Console.WriteLine($"ConvertToDeepFNDMetric: Government unit '{gov}' not found in G2PConversionRates dictionary for preferred unit type '{ptiu}'. Returning converted value in standard units.")
                    Return valueInGov
                End If

                Return valueInGov / _conversionFactors(gov)

            Catch ex As Exception
                Console.WriteLine($"ConvertToDeepFNDMetric failed for value {value} {ov} ({ptiu}): {ex.Message}. Returning original value.")
                Return value
            End Try
        End Function

        Private Shared Function ConvertMassPerLength(value As Double, unit As String) As Double
            Dim cleanOV As String = unit.ToLower()
            Select Case cleanOV
                Case TextDecoder.Decode("", 59835)
                    Return value
                Case TextDecoder.Decode("", 63343), TextDecoder.Decode("", 61997)
                    Return value * 703.0718
                Case Else
                    ' Unknown unit - return original
                    Return value
            End Select
        End Function

        Public Shared Function GetFHWAFieldUnit(FieldName As String, DataType As String) As FieldUnit?
            Dim key As String = $"{FieldName}_{DataType}"
            If _fieldUnits.ContainsKey(key) Then
                Return _fieldUnits(key)
            End If
            Return Nothing
        End Function

        ''' <summary>
        ''' Check if a FHWA field should be converted (based on UNIT column)
        ''' </summary>
        ''' <param name="FieldName">The FHWA field name</param>
        ''' <param name="DataType">The data type</param>
        ''' <returns>True if the field should be converted to DeepFND units, False otherwise</returns>
        Public Shared Function ShouldConvertField(FieldName As String, DataType As String) As Boolean
            Dim unitInfo = GetFHWAFieldUnit(FieldName, DataType)
            Return If(unitInfo?.IsMetric, False)
        End Function

    End Class

End Module
