Partial Friend Module WalerAnalysis

    Partial Public Class WalerFixity

        ''' <summary>
        ''' Returns the support reaction for this fixity at the given stage, chosen by Rank: 0 reads
        ''' a strut end, 1 reads an anchor's axial force, 2 reads a waler end result. With
        ''' horizontalOnly set, the reaction is first reduced to its horizontal part; with
        ''' projectToDirection set, it is then resolved onto the plan direction given in radians.
        ''' </summary>
        Public Function GetReaction(ByRef model As CountryLookup.ProjectModel, ByRef stage As Integer, ByVal horizontalOnly As Boolean, _
                                    ByVal projectToDirection As Boolean, ByVal direction As Double) As Object
            ' Starting value, returned unchanged if Rank matches none of the cases.
            Dim reaction As Double = BinaryResources.GetDouble(8)
            Dim strut As StrutHelpers.Strut
            Dim angle As Double
            Dim angleFlag As Boolean
            Select Case Me.Rank
                Case 0
                    strut = model.Struts(Me.MemberIndex)
                    If Me.EndSide = 0 Then
                        ' EndSide 0 picks the start-of-strut force; any other value picks the end
                        ' force.
                        reaction = strut.MySupport.FxST(stage)
                    Else
                        reaction = strut.MySupport.FxEND(stage)
                    End If
                    If horizontalOnly Then
                        angle = strut.MyAngleZ(model.Nodes, model.Walers, CBool(BinaryResources.GetInt(0)), model.WallPerimeters, model)
                        ' Abs keeps the sign of the reaction whatever the slope, e.g. 100 at a
                        ' vertical angle of 60 degrees gives 50.
                        reaction *= Math.Abs(Math.Cos(angle))
                    End If
                    If projectToDirection Then
                        angle = strut.MyAngle(model.Nodes, model.Walers, angleFlag, model.WallPerimeters, model)
                        Dim x As Double = reaction * Math.Cos(angle)
                        Dim y As Double = reaction * Math.Sin(angle)
                        ' Splitting into x and y and dotting with the unit vector of direction
                        ' equals reaction times cos(angle minus direction), e.g. 10 at angle 0
                        ' onto direction 60 degrees gives 5.
                        reaction = x * Math.Cos(direction) + y * Math.Sin(direction)
                    End If
                    Return reaction
                Case 1
                    reaction = model.Anchors(Me.MemberIndex).MySupport.AxialForces(stage)
                    If horizontalOnly Then
                        ' The anchor's angleZ is held in degrees, so it is converted before the
                        ' cosine, unlike the strut angle above.
                        reaction *= Math.Abs(Math.Cos(GeometryHelpers.ToRadians(model.Anchors(Me.MemberIndex).angleZ)))
                    End If
                    If projectToDirection Then
                        angle = model.Anchors(Me.MemberIndex).MyAngle(model.Nodes, model.Walers, angleFlag)
                        Dim x As Double = reaction * Math.Cos(angle)
                        Dim y As Double = reaction * Math.Sin(angle)
                        reaction = x * Math.Cos(direction) + y * Math.Sin(direction)
                    End If
                    Return reaction
                Case 2
                    ' Waler members below this index return the fallback value without reading
                    ' results.
                    If Me.MemberIndex >= BinaryResources.GetInt(1) Then
                        Try
                            Dim horizontalAngle As Double = BinaryResources.GetDouble(8)
                            If Me.EndSide = 0 Then
                                reaction = model.Walers(Me.MemberIndex).Results.RES(stage).PJ(BinaryResources.GetInt(1))
                                horizontalAngle = model.Walers(Me.MemberIndex).GetHorizontalAngleRAD(model.Nodes, model.Connectors, model.WallPerimeters, BinaryResources.GetInt(1))
                            Else
                                ' The end side reads the last element of PI, so the array length
                                ' need not be known in advance.
                                Dim lastIndex As Integer = model.Walers(Me.MemberIndex).Results.RES(stage).PI.GetUpperBound(BinaryResources.GetInt(1))
                                reaction = model.Walers(Me.MemberIndex).Results.RES(stage).PI(lastIndex)
                                horizontalAngle = model.Walers(Me.MemberIndex).GetHorizontalAngleRAD(model.Nodes, model.Connectors, model.WallPerimeters, BinaryResources.GetInt(0))
                            End If
                            Dim x As Double = reaction * Math.Cos(horizontalAngle)
                            Dim y As Double = reaction * Math.Sin(horizontalAngle)
                            reaction = x * Math.Cos(direction) + y * Math.Sin(direction)
                        Catch ex As Exception
                            ' Any failure while reading results or angles, such as a missing stage
                            ' entry, yields the same fallback value as a low index.
                            Return BinaryResources.GetInt(1)
                        End Try
                    Else
                        Return BinaryResources.GetInt(1)
                    End If
            End Select
            Return reaction
        End Function

    End Class

    ''' <summary>
    ''' Two switches and two numeric settings kept together as one value type, so an assigned copy
    ''' changes independently of the original.
    ''' </summary>
    Public Structure HydWaleInsertArgs
        Public ApplyAbsCos As Boolean
        Public ResolveAxes As Boolean
        Public Threshold As Double
        Public Factor As Double
    End Structure

End Module
