Partial Module SectionPropertyQueries
    Partial Public Class FieldConverter
        ''' <summary>
        ''' This builds a key such as "FHWA2Type_Pile_Diameter" and stores a FieldUnit under it. The
        ''' category goes into OverburdenUnit and fieldName into ForceUnit.
        ''' ConvertFHWAFieldToDeepFND later passes ForceUnit and LengthUnit to
        ''' GetDeepFNDQuantityType.
        ''' </summary>
        Private Shared Sub AddFHWAFieldUnit(ByVal category As String, ByVal fieldName As String, ByVal lengthText As String, ByVal metric As Boolean, ByVal displacement As String, ByVal stress As String, ByVal densityCode As Integer, ByVal area As String, ByVal digits As Integer)
            Dim key As String = String.Format("FHWA2Type_{0}_{1}", category, fieldName)
            Dim unit As New FieldUnit With {
                .OverburdenUnit = category,
                .ForceUnit = fieldName,
                .LengthUnit = lengthText,
                .IsMetric = metric,
                .DisplacementUnit = displacement,
                .StressUnit = stress,
                .DensityUnitCode = densityCode,
                .AreaUnit = area,
                .Precision = digits
            }
            ' Indexer assignment replaces an existing entry instead of throwing, so registering
            ' the same category and field twice keeps the last values.
            _fieldUnits(key) = unit
        End Sub
        Private Shared Sub AddLoadTestFieldUnits()
            ' Every call here passes metric as True. ConvertFHWAFieldToDeepFND therefore converts
            ' these fields, using the displacement argument ("MetricAndImperial", "Imperial" or
            ' "Metric") as the source unit.
            AddFHWAFieldUnit("Pile", "E_FHWA", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Pile", "E_ksi", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Pile", "E_psi", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Pile", "E_MPa", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Pile", "HP", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("Pile", "Diameter", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("Pile", "Width", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("Pile", "Thickness", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("Pile", "Length", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("Ground", "DiameterCylinder", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Ground", "Length", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("PileToe", "Area", "m2", True, "Metric", "Metric", 3, "Metric", 2)
            AddFHWAFieldUnit("PileToe", "Length", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("PileToe", "Pt", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Soil", "InterfaceShear", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Soil", "Length", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("FilledSoil", "Soil_Fy", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("FilledSoil", "Length", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("Correction", "plusFs", "psi", True, "MetricAndImperial", "Metric", 1, "Metric", 0)
            AddFHWAFieldUnit("Correction", "WallFriction", "in", True, "Imperial", "Metric", 3, "Metric", 1)
            AddFHWAFieldUnit("Correction", "FailureCriteria", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            AddFHWAFieldUnit("Correction", "JC_Correction", "psi", True, "MetricAndImperial", "Metric", 0, "Metric", 0)
            Console.WriteLine("FHWA LoadTest Field Units Initialized.")
        End Sub
        Private Shared Sub AddStepTaperFieldUnits()
            AddFHWAFieldUnit("StepProfile", "I", "mm4", True, "Imperial", "Imperial", 3, "Metric", 3)
            AddFHWAFieldUnit("StepProfile", "A", "mm4", True, "Imperial", "Imperial", 3, "Metric", 2)
            AddFHWAFieldUnit("PileAddOn", "Length1", "mm", True, "Metric", "Metric", 3, "Metric", 15)
            AddFHWAFieldUnit("PileAddOn", "Length2", "mm", True, "Metric", "Metric", 3, "Metric", 15)
            AddFHWAFieldUnit("Sleeve", "Length1", "m", True, "Metric", "Metric", 3, "Metric", 17)
            AddFHWAFieldUnit("Sleeve", "e", "mm", True, "Metric", "Metric", 1, "Metric", 1)
        End Sub
        Public Shared Function ConvertFHWAFieldToDeepFND(ByVal value As Double?, Optional ByVal category As String = "", Optional ByVal fieldName As String = "") As Double?
            ' Nothing, and any value equal to BinaryResources.GetDouble(8), are returned unchanged
            ' before any lookup.
            If value Is Nothing OrElse value = BinaryResources.GetDouble(8) Then
                Return value
            End If
            ' Omitted optional arguments produce the key "FHWA2Type__". Keys compare ordinally,
            ' case and spaces included, so the NGVD29 category with its trailing space and "NPA"
            ' matches no AddFHWAFieldUnit registration above and goes to
            ' AutoConvertFHWAFieldWithProperUnits.
            Dim key As String = String.Format("FHWA2Type_{0}_{1}", category, fieldName)
            If Not _fieldUnits.ContainsKey(key) Then
                Return AutoConvertFHWAFieldWithProperUnits(value, fieldName)
            End If
            Dim unit As FieldUnit = _fieldUnits(key)
            ' An entry registered with IsMetric False is returned as-is.
            If Not unit.IsMetric Then
                Return value
            End If
            ' Any exception is logged and the original value is returned, so a caller cannot tell
            ' a failure from a no-op.
            Try
                Dim sourceUnit As String = unit.DisplacementUnit
                Dim targetType As String = GetDeepFNDQuantityType(unit.LengthUnit, unit.ForceUnit)
                Console.WriteLine(String.Format("Converting {0} {1} to {2} {3}", value, sourceUnit, targetType, fieldName))
                Return ConvertToDeepFNDMetric(value, sourceUnit, targetType)
            Catch ex As Exception
                Console.WriteLine(String.Format("Failed to convert {0}: {1}", key, ex.Message))
                Return value
            End Try
        End Function
        Public Shared Function ConvertFHWALoadTestValue(ByVal value As Double?, ByVal fieldName As String, ByVal fromUnit As String, ByVal toUnit As String) As Double?
            If value Is Nothing OrElse value = BinaryResources.GetDouble(8) Then
                Return value
            End If
            Try
                ' Both units are compared in lower case, so "KipIn" matches "kipin". A Nothing
                ' toUnit throws inside the Try and comes back as the unchanged value.
                Select Case toUnit.ToLower()
                    Case "s", "sec"
                        If fromUnit.ToLower() = "kipin" Then
                            ' For example, 225.969658 from "kipin" to "sec" gives 2.0.
                            Return CType(value / 112.984829, Double?)
                        End If
                    Case "mm", "mm"
                        If fromUnit.ToLower() = "kn-m" Then
                            ' For example, 2500 from "kN-m" to "mm" gives 2.5.
                            Return CType(value / 1000.0, Double?)
                        End If
                End Select
                ' This handles every other pair, including a matching toUnit whose fromUnit did
                ' not match.
                Return ConvertToDeepFNDMetric(value, fromUnit, toUnit)
            Catch ex As Exception
                Console.WriteLine(String.Format("Failed to convert {0} {1}: {2}", value, fromUnit, ex.Message))
                Return value
            End Try
        End Function
    End Class
End Module
