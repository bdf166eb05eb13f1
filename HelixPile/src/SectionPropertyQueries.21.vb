Partial Friend Module SectionPropertyQueries

    ''' <summary>
    ''' Data access layer helper for the deep foundation entity.
    ''' </summary>
    Partial Public Class ProjectRepository

        ''' <summary>
        ''' Constructor for the ProjectRepository class.
        ''' </summary>
        ''' <param name="databasePath">Path to the database</param>
        Public Sub New(databasePath As String)
            _database = New DatabaseAccess(databasePath)
        End Sub

        ''' <summary>
        ''' DeepFoundation DB context.
        ''' </summary>
        Public ReadOnly Property Database As DatabaseAccess
            Get
                Return _database
            End Get
        End Property

        ''' <summary>
        ''' Retrieves all project data from the foundation.
        ''' </summary>
        ''' <returns>Project data including deep foundations.</returns>
        Public Function RetrieveProjectData(foundationId As Integer) As FhwaProject
            Dim projectData As New FhwaProject
            Try
                ' Create connection and open it once for all database operations
                Using connection = _database.CreateConnection()
                    connection.Open()
                    ' Get project info
                    projectData.ProjectInfo = GetProjectInfo(connection, foundationId)
                    ' Retrieve all deep foundations for this project
                    projectData.Piles = GetDeepFoundations(connection, foundationId)

                    ' Get load tests for the foundation
                    projectData.Tests = GetLoadTests(connection, projectData.Piles)

                    ' Get CPT and SPT data for the foundation
                    projectData.SoilLayers = GetCPTData(connection, foundationId)
                    projectData.SoilTests = GetSPTData(connection, foundationId)

                    ' Get soil layers for the foundation
                    projectData.LabTests = GetSoilLayers(connection, projectData.Piles)

                    ' Get exploration soil layers
                    projectData.Inspections = GetExplorationSoilLayers(connection, foundationId)

                    ' Load borings associated with the project
                    projectData.Borings = GetBorings(connection, foundationId)

                End Using

            Catch ex As Exception
                Throw New Exception($"Error retrieving deep foundations: {ex.Message}", ex)
            End Try

            Return projectData
        End Function

    End Class

    ''' <summary>
    ''' Conversión de unidades de los datos de campo.
    ''' </summary>
    Partial Public Class FieldConverter

        ''' <summary>
        ''' Convierte la densidad a kN/m³ (sistema métrico).
        ''' </summary>
        Private Shared Function ConvertDensityToKNPerM3(value As Double, unit As String) As Double
            Select Case unit.ToLower()
                Case TextDecoder.Decode("", 57900)
                    Return value * BinaryResources.GetDouble(1635)
                Case TextDecoder.Decode("", 60606), TextDecoder.Decode("", 58440)
                    Return value * BinaryResources.GetDouble(3360)
                Case TextDecoder.Decode("", 63440)
                    Return value * BinaryResources.GetDouble(3361)
                Case TextDecoder.Decode("", 60418)
                    Return value * BinaryResources.GetDouble(885)
                Case Else
                    ' Buscar en el diccionario por unidades que no requieren cálculos especiales
                    If _conversionFactors.ContainsKey(unit) Then
                        Return value * _conversionFactors(unit) * BinaryResources.GetDouble(1635)
                    Else
                        Return value ' Si no se encuentra la unidad, devolver el valor original
                    End If
            End Select
        End Function

        ''' <summary>
        ''' Obtiene la unidad objetivo de un tipo de unidad.
        ''' </summary>
        ''' <returns>Unidad objetivo</returns>
        Private Shared Function GetTargetUnit(unitType As String) As String
            If _unitAliases.ContainsKey(unitType) Then
                Return _unitAliases(unitType)
            Else
                Return TextDecoder.Decode("", 63429)
            End If
        End Function

        ''' <summary>
        ''' Normaliza la cadena de la unidad.
        ''' </summary>
        ''' <returns>Unidad normalizada</returns>
        Private Shared Function CleanUnitString(unit As String) As String
            If String.IsNullOrEmpty(unit) Then
                Return ""
            End If

            ' Convertir a minúsculas para comparación insensible a mayúsculas
            Dim cleanUnit As String = unit.Trim().ToLower()

            Select Case cleanUnit
                Case TextDecoder.Decode("", 58351)
                    Return TextDecoder.Decode("", 62113)
                Case TextDecoder.Decode("", 58368)
                    Return TextDecoder.Decode("", 62113)
                Case TextDecoder.Decode("", 62896)
                    Return TextDecoder.Decode("", 62113)
                Case TextDecoder.Decode("", 59368), TextDecoder.Decode("", 60164), TextDecoder.Decode("", 58084)
                    Return TextDecoder.Decode("", 58068)
                Case TextDecoder.Decode("", 61852), TextDecoder.Decode("", 59241), TextDecoder.Decode("", 60483), TextDecoder.Decode("", 61781)
                    Return TextDecoder.Decode("", 59529)
                Case TextDecoder.Decode("", 59052), TextDecoder.Decode("", 57550)
                    Return TextDecoder.Decode("", 61540)
                Case TextDecoder.Decode("", 61062), TextDecoder.Decode("", 60283)
                    Return TextDecoder.Decode("", 61189)
                Case TextDecoder.Decode("", 57882), TextDecoder.Decode("", 60249), TextDecoder.Decode("", 63082)
                    Return TextDecoder.Decode("", 60577)
                Case TextDecoder.Decode("", 62174), TextDecoder.Decode("", 59795), TextDecoder.Decode("", 57356)
                    Return TextDecoder.Decode("", 62650)
                Case TextDecoder.Decode("", 60455), TextDecoder.Decode("", 60085), TextDecoder.Decode("", 59985)
                    Return TextDecoder.Decode("", 57518)
                Case TextDecoder.Decode("", 61847), TextDecoder.Decode("", 58939)
                    Return TextDecoder.Decode("", 57962)
                Case TextDecoder.Decode("", 60683), TextDecoder.Decode("", 61450)
                    Return TextDecoder.Decode("", 61776)
                Case TextDecoder.Decode("", 59185), TextDecoder.Decode("", 58851)
                    Return TextDecoder.Decode("", 60714)
                Case TextDecoder.Decode("", 60075)
                    Return TextDecoder.Decode("", 57591)
                Case TextDecoder.Decode("", 57772)
                    Return TextDecoder.Decode("", 59607)
                Case TextDecoder.Decode("", 57739)
                    Return TextDecoder.Decode("", 61195)
                Case TextDecoder.Decode("", 62933)
                    Return TextDecoder.Decode("", 60134)
                Case Else
                    Return cleanUnit
            End Select
        End Function

        ''' <summary>
        ''' Converts a length value to the DeepFND metric length unit.
        ''' </summary>
        ''' <param name="value">The value to be converted.</param>
        ''' <param name="unit">The unit of the value.</param>
        Public Shared Function ConvertLengthToMeters(value As Double?, unit As String) As Double?
            Return ConvertToDeepFNDMetric(value, unit, TextDecoder.Decode("", 58862))
        End Function

        ''' <summary>
        ''' Converts a displacement value to the DeepFND metric displacement unit.
        ''' </summary>
        ''' <param name="value">The value to be converted.</param>
        ''' <param name="unit">The unit of the value.</param>
        Public Shared Function ConvertDisplacementToCm(value As Double?, unit As String) As Double?
            Return ConvertToDeepFNDMetric(value, unit, TextDecoder.Decode("", 60735))
        End Function

        ''' <summary>
        ''' Converts a force value to the DeepFND metric force unit.
        ''' </summary>
        ''' <param name="value">The value to be converted.</param>
        ''' <param name="unit">The unit of the value.</param>
        Public Shared Function ConvertForceToKN(value As Double?, unit As String) As Double?
            Return ConvertToDeepFNDMetric(value, unit, TextDecoder.Decode("", 58863))
        End Function

        ''' <summary>
        ''' Converts a stress value to the DeepFND metric stress unit.
        ''' </summary>
        ''' <param name="value">The value to be converted.</param>
        ''' <param name="unit">The unit of the value.</param>
        Public Shared Function ConvertStressToKPa(value As Double?, unit As String) As Double?
            Return ConvertToDeepFNDMetric(value, unit, TextDecoder.Decode("", 59074))
        End Function

        ''' <summary>
        ''' Converts a stress value to the DeepFND metric stress unit.
        ''' </summary>
        ''' <param name="value">The value to be converted.</param>
        ''' <param name="unit">The unit of the value.</param>
        Public Shared Function ConvertStressToMPa(value As Double?, unit As String) As Double?
            Return ConvertToDeepFNDMetric(value, unit, TextDecoder.Decode("", 63068))
        End Function

        ''' <summary>
        ''' Converts a density value to the DeepFND metric density unit.
        ''' </summary>
        ''' <param name="value">The value to be converted.</param>
        ''' <param name="unit">The unit of the value.</param>
        Public Shared Function ConvertDensityToKNPerM3(value As Double?, unit As String) As Double?
            Return ConvertToDeepFNDMetric(value, unit, TextDecoder.Decode("", 57839))
        End Function

        ''' <summary>
        ''' Converts an area value to the DeepFND metric area unit.
        ''' </summary>
        ''' <param name="value">The value to be converted.</param>
        ''' <param name="unit">The unit of the value.</param>
        Public Shared Function ConvertAreaToM2(value As Double?, unit As String) As Double?
            Return ConvertToDeepFNDMetric(value, unit, TextDecoder.Decode("", 61916))
        End Function

        ''' <summary>
        ''' Convierte un valor de longitud entre los sistemas de medida
        ''' </summary>
        ''' <param name="value">Valor a convertir (en el sistema original)</param>
        ''' <param name="originalMeasurement">Tipo de medida de origen</param>
        ''' <param name="targetMeasurement">Tipo de medida de destino</param>
        ''' <returns>Valor convertido al sistema de destino, o el valor original si no se puede convertir</returns>
        ''' <remarks>
        ''' Retorna nulo si la entrada es nula.
        ''' </remarks>
        Public Shared Function ConvertLength(value As Double?, originalMeasurement As Integer, targetMeasurement As Integer) As Double?
            If Not value.HasValue Then
                Return Nothing
            End If

            Select Case originalMeasurement
                Case BinaryResources.GetInt(0)
                    Select Case targetMeasurement

                        Case BinaryResources.GetInt(0)
                            Return value

                        Case BinaryResources.GetInt(3)
                            Return ConvertLengthToMeters(value, TextDecoder.Decode("", 57990))

                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select

                Case BinaryResources.GetInt(3)
                    Select Case targetMeasurement
                        Case BinaryResources.GetInt(0)
                            Return value / BinaryResources.GetDouble(448)

                        Case BinaryResources.GetInt(3)
                            Return value

                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select


                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Convierte un valor de fuerza entre los sistemas de medida
        ''' </summary>
        ''' <param name="value">Valor a convertir (en el sistema original)</param>
        ''' <param name="originalMeasurement">Tipo de medida de origen</param>
        ''' <param name="targetMeasurement">Tipo de medida de destino</param>
        ''' <returns>Valor convertido al sistema de destino, o el valor original si no se puede convertir</returns>
        ''' <remarks>
        ''' Retorna nulo si la entrada es nula.
        ''' </remarks>
        Public Shared Function ConvertForce(value As Double?, originalMeasurement As Integer, targetMeasurement As Integer) As Double?
            If Not value.HasValue Then
                Return Nothing
            End If

            Select Case originalMeasurement
                Case BinaryResources.GetInt(0)
                    Select Case targetMeasurement

                        Case BinaryResources.GetInt(0)
                            Return value


                        Case BinaryResources.GetInt(3)
                            Return ConvertForceToKN(value, TextDecoder.Decode("", 58851))


                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select

                Case BinaryResources.GetInt(3)
                    Select Case targetMeasurement
                        Case BinaryResources.GetInt(0)
                            Return value / BinaryResources.GetDouble(3362)

                        Case BinaryResources.GetInt(3)
                            Return value


                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select


                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Convierte un valor de desplazamiento entre los sistemas de medida
        ''' </summary>
        ''' <param name="value">Valor a convertir (en el sistema original)</param>
        ''' <param name="originalMeasurement">Tipo de medida de origen</param>
        ''' <param name="targetMeasurement">Tipo de medida de destino</param>
        ''' <returns>Valor convertido al sistema de destino, o el valor original si no se puede convertir</returns>
        ''' <remarks>
        ''' Retorna nulo si la entrada es nula.
        ''' </remarks>
        Public Shared Function ConvertDisplacement(value As Double?, originalMeasurement As Integer, targetMeasurement As Integer) As Double?
            If Not value.HasValue Then
                Return Nothing
            End If

            Select Case originalMeasurement
                Case BinaryResources.GetInt(0)
                    Select Case targetMeasurement

                        Case BinaryResources.GetInt(0)
                            Return value


                        Case BinaryResources.GetInt(3)
                            Return ConvertDisplacementToCm(value, TextDecoder.Decode("", 60324))


                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select

                Case BinaryResources.GetInt(3)
                    Select Case targetMeasurement
                        Case BinaryResources.GetInt(0)
                            Return value / BinaryResources.GetDouble(627)

                        Case BinaryResources.GetInt(3)
                            Return value


                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select


                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Convierte un valor de esfuerzo entre los sistemas de medida
        ''' </summary>
        ''' <param name="value">Valor a convertir (en el sistema original)</param>
        ''' <param name="originalMeasurement">Tipo de medida de origen</param>
        ''' <param name="targetMeasurement">Tipo de medida de destino</param>
        ''' <returns>Valor convertido al sistema de destino, o el valor original si no se puede convertir</returns>
        ''' <remarks>
        ''' Retorna nulo si la entrada es nula.
        ''' </remarks>
        Public Shared Function ConvertStress(value As Double?, originalMeasurement As Integer, targetMeasurement As Integer) As Double?
            If Not value.HasValue Then
                Return Nothing
            End If

            Select Case originalMeasurement
                Case BinaryResources.GetInt(0)
                    Select Case targetMeasurement

                        Case BinaryResources.GetInt(0)
                            Return value


                        Case BinaryResources.GetInt(3)
                            Return ConvertStressToKPa(value, TextDecoder.Decode("", 61144))


                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select

                Case BinaryResources.GetInt(3)
                    Select Case targetMeasurement
                        Case BinaryResources.GetInt(0)
                            Return value / BinaryResources.GetDouble(3363)

                        Case BinaryResources.GetInt(3)
                            Return value


                        Case Else
                            ' No se puede convertir a otras unidades.
                            Return value

                    End Select


                Case Else
                    Return value
            End Select
        End Function

        Public Structure FieldUnit
            Public OverburdenUnit As String
            Public ForceUnit As String
            Public LengthUnit As String
            Public IsMetric As Boolean
            Public DisplacementUnit As String
            Public StressUnit As String
            Public DensityUnitCode As Integer
            Public AreaUnit As String
            Public Precision As Integer
        End Structure

    End Class

End Module
