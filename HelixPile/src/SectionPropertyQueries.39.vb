' Loads the soil layers recorded for one exploration point and maps each result row onto an
' ElementRecord, putting the geotechnical columns into its generally named fields. The query text
' comes from the project resources and is run on the connection the caller passes in, which
' ExecuteReader needs to be open. The command and reader are disposed by their Using blocks, but
' the connection is left to the caller.
Partial Module SectionPropertyQueries

    Partial Public Class ProjectRepository

        ''' <summary>
        ''' 获取钻孔对应的所有土层
        ''' </summary>
        ''' <param name="conn">数据库连接</param>
        ''' <param name="explorationID">勘探孔ID</param>
        ''' <returns>土层列表</returns>
        Private Function GetExplorationSoilLayers(conn As IDbConnection, explorationID As Integer) As List(Of ElementRecord)
            Dim layers As New List(Of ElementRecord)()

            Dim sql As String = My.Resources.Queries.GetBoreholeSoilLayers
            Using cmd As IDbCommand = _database.CreateCommand(sql, conn)
                ' The parameter name must match the placeholder in the resource query. The ID is
                ' passed through without any range check.
                _database.CreateParameter("@explorationPointId", explorationID, cmd)

                Using reader As IDataReader = cmd.ExecuteReader()
                    ' Each row read produces exactly one record, so the list follows whatever row
                    ' order the query sets.
                    While reader.Read()
                        Dim layer As New ElementRecord()
                        layer.ElementIndex = SafeGetInt32(reader, "MechLayerNumber", 1)
                        layer.ElementCode = SafeGetString(reader, "StratumDescription", "")
                        ' Only this field takes .Value from SafeGetDouble, so ElementLength holds
                        ' a plain Double while the load and limit fields below keep the returned
                        ' value as it is.
                        layer.ElementLength = SafeGetDouble(reader, "BottomElevation", 8).Value
                        layer.ElementType = SafeGetString(reader, "Age", "")
                        layer.ElementMaterial = SafeGetString(reader, "Origin", "")
                        layer.ElementGrade = SafeGetString(reader, "Classification", "")
                        layer.ElementSection = SafeGetString(reader, "Consistency", "")
                        layer.ElementNote = SafeGetString(reader, "Relation", "")
                        layer.ElementStatus = SafeGetString(reader, "Geology", "")
                        layer.ElementUnit = SafeGetString(reader, "", "")
                        layer.ElementCount = SafeGetInt32Nullable(reader, "PrefabricatedCren")
                        ' Nothing is given as the third argument for every measured property from
                        ' here down, and each result is stored without unwrapping.
                        layer.AxialLoad = SafeGetDouble(reader, "Thickness", Nothing)
                        layer.ShearLoad = SafeGetDouble(reader, "DryDensity", Nothing)
                        layer.MomentLoad = SafeGetDouble(reader, "Porosity", Nothing)
                        layer.TorsionLoad = SafeGetDouble(reader, "VoidRatio", Nothing)
                        layer.DeflectionLimit = SafeGetDouble(reader, "LiquidInx", Nothing)
                        layer.StressLimit = SafeGetDouble(reader, "PlasticInx", Nothing)
                        layer.StrainLimit = SafeGetDouble(reader, "CompressionCoef", Nothing)
                        layer.Temperature = SafeGetDouble(reader, "CompressionModulus", Nothing)
                        layer.Humidity = SafeGetDouble(reader, "Cohesion", Nothing)
                        layer.Pressure = SafeGetDouble(reader, "InternalFrictionAngle", Nothing)
                        layer.Velocity = SafeGetDouble(reader, "Kv", Nothing)
                        layer.Acceleration = SafeGetDouble(reader, "Kh", Nothing)
                        layer.Rotation = SafeGetDouble(reader, "CaOBearing", Nothing)
                        layer.Span = SafeGetDouble(reader, "SoilGroundRate", Nothing)
                        layer.Width = SafeGetDouble(reader, "PermafrostRate", Nothing)
                        layer.Height = SafeGetDouble(reader, "HeatsinkRate", Nothing)
                        layers.Add(layer)
                    End While
                End Using
            End Using

            ' When the point has no layers, the result is an empty list rather than Nothing.
            Return layers
        End Function

    End Class
End Module
