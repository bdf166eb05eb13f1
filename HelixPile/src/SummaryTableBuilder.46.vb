Imports System.Math

Partial Friend Module SummaryTableBuilder
    Partial Public Class DesignSection

        ''' <summary>
        ''' Read all DCP records from XML
        ''' </summary>
        Public Sub ReadAllDCPrecords(ByRef node As Xml.XmlNode)
            ' The project's DCP record list is emptied first, so reading replaces the list rather
            ' than adding to it. Only children named DCP_Record are read and other children are
            ' skipped. Records keep their XML order and are stored in the shared
            ' CountryLookup.Project3D, not in this section.
            CountryLookup.Project3D.DCP_Records.Clear()
            For Each recordNode As Xml.XmlNode In node.ChildNodes
                Select Case recordNode.LocalName
                    Case "DCP_Record"
                        Dim record As New MOD_DCP.DCP_Record
                        record.ReadFromXML(recordNode)
                        CountryLookup.Project3D.DCP_Records.Add(record)
                End Select
            Next
        End Sub
        ''' <summary>
        ''' Write all load test records to XML
        ''' </summary>
        Public Sub WriteAllLoadTestrecordsToXML(ByRef writer As Xml.XmlWriter,
                                                ByRef project As CountryLookup.ProjectModel)
            ' upper stays -1 when the project has no load test array, so an empty project writes
            ' -1 for NoOfRecords and no record elements. The value is the array's upper bound, not
            ' its length: three records give 2.
            Dim upper As Integer = -1
            writer.WriteStartElement("LoadTestRecords")
            If Not project.LoadTestRecords Is Nothing Then upper = project.LoadTestRecords.GetUpperBound(0)
            ' The same upper bound is written both as an attribute and as a child element.
            ' ReadAllLoadTestRecords reads only the child element.
            writer.WriteAttributeString("NoOfRecords", upper)
            writer.WriteElementString("NoOfRecords", upper)

            If upper >= 0 Then
                ' Each record writes its own element and is handed its array index i.
                For i As Integer = 0 To upper
                    project.LoadTestRecords(i).WriteToXML(writer, i)
                Next
            End If

            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Read all load test records from XML
        ''' </summary>
        Public Sub ReadAllLoadTestRecords(ByRef node As Xml.XmlNode, ByRef project As CountryLookup.ProjectModel)
            Dim upper, index As Integer
            ' The array is cleared before reading, so a node without a NoOfRecords element leaves
            ' the project with no load test records.
            project.LoadTestRecords = Nothing
            For Each recordNode As Xml.XmlNode In node.ChildNodes
                Select Case recordNode.LocalName
                    ' NoOfRecords holds an upper bound, so ReDim to it gives upper + 1 slots,
                    ' matching the writer, and -1 gives an empty array. This element must come
                    ' before any record element, or the array is still Nothing when a record is
                    ' stored. The writer emits it first.
                    Case "NoOfRecords"
                        upper = recordNode.InnerText
                        ReDim project.LoadTestRecords(upper)
                    Case "LoadTestRecord"
                        ' Each record goes to the slot named by its Round attribute, not by
                        ' document order. Records may therefore appear in any order, but a Round
                        ' above the declared upper bound raises an out-of-range error.
                        index = recordNode.Attributes("Round").InnerText
                        project.LoadTestRecords(index) = New LoadTestModule.LoadTestData
                        project.LoadTestRecords(index).ReadFromXML(recordNode)

                End Select
            Next
        End Sub
        ''' <summary>
        ''' Same scheme as the load test writer, but for project.SecondaryLoadTests under a
        ''' LateralLoadTestRecords element, with -1 marking no records.
        ''' </summary>
        Public Sub WriteAllLateralLoadTestrecordsToXML(ByRef writer As Xml.XmlWriter,
                                                ByRef project As CountryLookup.ProjectModel)
            Dim upper As Integer = -1
            writer.WriteStartElement("LateralLoadTestRecords")
            If Not project.SecondaryLoadTests Is Nothing Then upper = project.SecondaryLoadTests.GetUpperBound(0)
            writer.WriteAttributeString("NoOfRecords", upper)
            writer.WriteElementString("NoOfRecords", upper)

            If upper >= 0 Then
                For i As Integer = 0 To upper
                    project.SecondaryLoadTests(i).WriteToXML(writer, i)
                Next
            End If

            writer.WriteEndElement()
        End Sub
        ''' <summary>
        ''' Read all lateral load test records from XML
        ''' </summary>
        Public Sub ReadAllLateralLoadTestRecords(ByRef node As Xml.XmlNode, ByRef project As CountryLookup.ProjectModel)
            Dim upper, index As Integer
            ' Mirrors ReadAllLoadTestRecords for SecondaryLoadTests: the NoOfRecords upper bound
            ' sizes the array and each LateralLoadTestRecord is placed by its Round attribute.
            project.SecondaryLoadTests = Nothing
            For Each recordNode As Xml.XmlNode In node.ChildNodes
                Select Case recordNode.LocalName
                    Case "NoOfRecords"
                        upper = recordNode.InnerText
                        ReDim project.SecondaryLoadTests(upper)
                    Case "LateralLoadTestRecord"
                        index = recordNode.Attributes("Round").InnerText
                        project.SecondaryLoadTests(index) = New LoadTestModule.LoadTestData
                        project.SecondaryLoadTests(index).ReadFromXML(recordNode)

                End Select
            Next
        End Sub

        ''' <summary>
        ''' Get maximum excavation depth among all phases
        ''' </summary>
        Public Function GetExcavationMax(ByRef wallIndex As Integer) As Double
            ' Seeds with stage 0 and takes the minimum over stages 0 through GetNumberOfStages(),
            ' so the result is the lowest excavation level as a Y value. For example, levels -2,
            ' -5 and -3 give -5.
            Dim lowest As Double
            lowest = GetExcavationLevel(wallIndex, 0)
            Dim numberOfStages As Integer = GetNumberOfStages()
            For stageIndex As Integer = 0 To numberOfStages
                lowest = Min(lowest, GetExcavationLevel(wallIndex, stageIndex))
            Next
            Return lowest
        End Function

        ''' <summary>
        ''' Get bottom level for a given wall at a specific stage
        ''' </summary>
        Public Function GetExcavationLevel(ByRef wallIndex As Integer, ByRef stageIndex As Integer) As Double
            ' Delegates to the shared overload with this wall's settings for the stage.
            Return DesignSection.GetExcavationLevel(Me.Walls(wallIndex).Stages(stageIndex))
        End Function
        ''' <summary>
        ''' Get bottom level for a given stage
        ''' </summary>
        Public Shared Function GetExcavationLevel(ByRef stage As StageListHelpers.StageSettings) As Double
            ' The excavation level is the lower of two points: the last point of the left surface
            ' and the first point of the right surface. Left end Y 0 and right start Y -4.5 give
            ' -4.5. Both arrays must hold at least one point.
            Return Min(stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).Y, stage.RightSurface(0).Y)
        End Function
        Public Shared Function GetExcavationHeight(ByRef stage As StageListHelpers.StageSettings) As Double
            ' Ground minus excavation level; it is never negative because both values come from
            ' the same two points. With the values above the height is 4.5.
            Return GetGroundLevel(stage) - GetExcavationLevel(stage)
        End Function
        ''' <summary>
        ''' Get ground surface level for a given wall and a given stage
        ''' </summary>
        Public Function GetGroundLevel(ByRef wallIndex As Integer, ByRef stageIndex As Integer) As Double
            Return GetGroundLevel(Me.Walls(wallIndex).Stages(stageIndex))
        End Function
        ''' <summary>
        ''' Get ground surface level for a given stage
        ''' </summary>
        Public Shared Function GetGroundLevel(ByRef stage As StageListHelpers.StageSettings) As Double
            ' Takes the higher of the same two points used by GetExcavationLevel, so ground level
            ' is always at or above excavation level.
            Return Max(stage.LeftSurface(stage.LeftSurface.GetUpperBound(0)).Y, stage.RightSurface(0).Y)
        End Function
        Public Function ListOfSupportsAtWall(ByRef wallIndex As Integer, ByRef stageIndex As Integer,
                                          Optional ByVal sortByElevation As Boolean = False,
                                          Optional ByVal removeBelowExcavation As Boolean = False) As List(Of Integer)
            ' Returns indexes into Supports2, not the supports themselves, and an empty list when
            ' there are no supports.
            Dim supportList As New List(Of Integer)
            If Supports2.Count = 0 Then Return supportList
            For i As Integer = 0 To Supports2.Count - 1
                ' A support counts for the wall if either of its ends is attached to it, and only
                ' when it is active at the given stage.
                If Supports2(i).IsActive(stageIndex) = True AndAlso (Supports2(i).WallIndex = wallIndex Or
                   Supports2(i).WallIndexEnd = wallIndex) Then
                    supportList.Add(i)
                End If
            Next

            ' Exchange sort in place: for each position i, any later support that sits higher is
            ' swapped in. The list ends up ordered from highest to lowest elevation, so elevations
            ' 3, 7, 5 become 7, 5, 3.
            If sortByElevation = True And supportList.Count > 1 Then
                For i As Integer = 0 To supportList.Count - 2
                    For j As Integer = i + 1 To supportList.Count - 1
                        If Supports2(supportList(i)).Elevation < Supports2(supportList(j)).Elevation Then
                            GeometryHelpers.SwapValues(supportList(i), supportList(j))
                        End If
                    Next
                Next
            End If
            If removeBelowExcavation = True And supportList.Count > 0 Then
                ' The level comes from the same wall and stage. Supports exactly at that level are
                ' kept.
                Dim excavationLevel As Double = GetExcavationLevel(wallIndex, stageIndex)

                ' Walks backwards so RemoveAt does not shift items not yet visited. With 7, 5, 3
                ' and an excavation level of 4, only the 3 is removed.
                For i As Integer = supportList.Count - 1 To 0 Step -1

                    If Supports2(supportList(i)).Elevation < excavationLevel Then
                        supportList.RemoveAt(i)
                    End If
                Next
            End If


            Return supportList

        End Function

        ''' <summary>
        ''' Same as ListOfSupportsAtWall, but every support attached to the wall is listed whatever
        ''' its stage activity.
        ''' </summary>
        Public Function ListOfSupportsAtWallDoNotCheckActive(ByRef wallIndex As Integer,
                                                Optional ByVal sortByElevation As Boolean = False,
                                                Optional ByVal removeBelowExcavation As Boolean = False) As List(Of Integer)
            Dim supportList As New List(Of Integer)
            If Supports2.Count = 0 Then Return supportList

            For i As Integer = 0 To Supports2.Count - 1
                If Supports2(i).WallIndex = wallIndex Or
                   Supports2(i).WallIndexEnd = wallIndex Then
                    supportList.Add(i)
                End If
            Next

            If sortByElevation = True And supportList.Count > 1 Then
                For i As Integer = 0 To supportList.Count - 2
                    For j As Integer = i + 1 To supportList.Count - 1
                        If Supports2(supportList(i)).Elevation < Supports2(supportList(j)).Elevation Then
                            GeometryHelpers.SwapValues(supportList(i), supportList(j))
                        End If
                    Next
                Next
            End If
            If removeBelowExcavation = True And supportList.Count > 0 Then
                ' With no stage given, removal uses the excavation level of stage 0.
                Dim excavationLevel As Double = GetExcavationLevel(wallIndex, 0)

                For i As Integer = supportList.Count - 1 To 0 Step -1

                    If Supports2(supportList(i)).Elevation < excavationLevel Then
                        supportList.RemoveAt(i)
                    End If
                Next
            End If
            Return supportList
        End Function

        ''' <summary>
        ''' List all supports at a given wall location and return indexes of all supports within a single list of integers
        ''' </summary>
        Public Function ListOfSupportsAtWallAboveEL(ByRef wallIndex As Integer,
                                                    ByRef stageIndex As Integer,
                                                    ByVal elevation As Double,
                                                    Optional ByVal sortByElevation As Boolean = False) As List(Of Integer)
            Dim supportList As New List(Of Integer)
            If Supports2.Count = 0 Then Return supportList
            For i As Integer = 0 To Supports2.Count - 1
                If Supports2(i).IsActive(stageIndex) = True AndAlso (Supports2(i).WallIndex = wallIndex Or
                   Supports2(i).WallIndexEnd = wallIndex) Then
                    supportList.Add(i)
                End If
            Next

            If sortByElevation = True And supportList.Count > 1 Then
                For i As Integer = 0 To supportList.Count - 2
                    For j As Integer = i + 1 To supportList.Count - 1
                        If Supports2(supportList(i)).Elevation < Supports2(supportList(j)).Elevation Then
                            GeometryHelpers.SwapValues(supportList(i), supportList(j))
                        End If
                    Next
                Next
            End If
            ' Supports below the given elevation are always removed here, and ones exactly at it
            ' are kept. Sorting, when asked for, happens first, so the remaining list stays
            ' highest first.
            Dim minLevel As Double = elevation

            For i As Integer = supportList.Count - 1 To 0 Step -1

                If Supports2(supportList(i)).Elevation < minLevel Then
                    supportList.RemoveAt(i)
                End If
            Next

            Return supportList

        End Function
        ''' <summary>
        ''' List all supports at a given wall location and return indexes of all supports within a single list of integers
        ''' </summary>
        Public Function ListOfSupportsAtWallWithoutStages(ByRef wallIndex As Integer,
                                                 Optional ByVal sortByElevation As Boolean = False) As List(Of Integer)
            Dim supportList As New List(Of Integer)
            ' Like ListOfSupportsAtWallDoNotCheckActive but with no excavation filter. The test
            ' only skips the loop when Supports2 is empty.
            If Supports2.Count - 1 >= 0 Then
                For i As Integer = 0 To Supports2.Count - 1
                    If Supports2(i).WallIndex = wallIndex Or
                       Supports2(i).WallIndexEnd = wallIndex Then
                        supportList.Add(i)
                    End If
                Next
            End If
            If sortByElevation = True And supportList.Count > 1 Then
                For i As Integer = 0 To supportList.Count - 2
                    For j As Integer = i + 1 To supportList.Count - 1
                        If Supports2(supportList(i)).Elevation < Supports2(supportList(j)).Elevation Then
                            GeometryHelpers.SwapValues(supportList(i), supportList(j))
                        End If
                    Next
                Next
            End If
            Return supportList
        End Function
        Public Function ListOfSupportsGetLowestEL(ByRef supportList As List(Of Integer)) As Double
            ' When the list is empty, the value from BinaryResources.GetDouble(672) is returned
            ' unchanged. Otherwise the result is the minimum Supports2 elevation among the listed
            ' indexes.
            Dim lowest As Double = BinaryResources.GetDouble(672)
            If supportList.Count > 0 Then
                lowest = Supports2(supportList(0)).Elevation
                For i As Integer = 0 To supportList.Count - 1
                    lowest = Min(lowest, Supports2(supportList(i)).Elevation)
                Next
            End If
            Return lowest
        End Function
        ''' <summary>
        ''' Get the maximum vertical spacing between supports
        ''' </summary>
        Public Function GetMaxVerticalSupportSpacing(ByRef wallIndex As Integer) As Double
            Dim maxSpacing As Double = BinaryResources.GetDouble(8)
            ' Supports come back sorted highest first, so each gap is measured between neighbours.
            ' Elevations 10, 6, 1 give gaps 4 and 5 and a result of 5 when the starting value is
            ' lower. Stage activity is ignored, and fewer than two supports return the starting
            ' value.
            Dim supportList As List(Of Integer) = ListOfSupportsAtWallWithoutStages(wallIndex, True)

            If supportList Is Nothing Then
                Return BinaryResources.GetDouble(8)
            ElseIf Not supportList.Count > 1 Then
                Return BinaryResources.GetDouble(8)
            End If
            For i As Integer = 0 To supportList.Count - 2
                maxSpacing = Max(maxSpacing, Abs(Supports2(supportList(i)).Elevation - Supports2(supportList(i + 1)).Elevation))
            Next

            Return maxSpacing
        End Function

        ''' <summary>
        ''' Convert ground surface points to a pair of x and y point arrays
        ''' </summary>
        Public Sub SetGroundSurfaceArray(ByRef stageIndex As Integer, ByRef xValues() As Double, ByRef yValues() As Double, ByRef extend As Boolean)

            Dim i, lastIndex As Integer

            ' Reads the section's own Stages list, not a wall's stage, and only its left surface.
            Dim upper As Integer = Stages(stageIndex).LeftSurface.GetUpperBound(0)
            Dim offset As Integer
            ' offset shifts the copied points one slot right to make room for the leading
            ' extension point.
            If extend = True Then offset = 1
            ReDim xValues(upper + offset)
            ReDim yValues(upper + offset)
            If extend = True Then
                ' The extension point lies outside the project's left edge by the fraction
                ' BinaryResources.GetDouble(87) of the project width. It repeats the first point's
                ' Y, so the surface continues level.
                xValues(0) = ProjectInfo.Left - BinaryResources.GetDouble(87) * (ProjectInfo.Right - ProjectInfo.Left)
                yValues(0) = Stages(stageIndex).LeftSurface(0).Y
            End If
            ' Copies the left surface. With four surface points (upper 3) and extend set, indexes
            ' 1 to 4 receive them and the extension sits at 0.
            For i = offset To upper + offset
                xValues(i) = Stages(stageIndex).LeftSurface(i - offset).X
                yValues(i) = Stages(stageIndex).LeftSurface(i - offset).Y
            Next


            If extend = True Then
                ' One more slot is appended, taking the example to six points at indexes 0 to 5.
                ' The last point is placed the same fraction beyond the right edge, at the Y of
                ' the point before it.
                lastIndex = upper + offset
                lastIndex += 1
                ReDim Preserve xValues(lastIndex)
                ReDim Preserve yValues(lastIndex)
                i = lastIndex
                xValues(i) = ProjectInfo.Right + BinaryResources.GetDouble(87) * (ProjectInfo.Right - ProjectInfo.Left)
                yValues(i) = yValues(i - 1)

            End If
        End Sub

        Public Function GetGroundSurfacePoints(ByRef stageIndex As Integer, ByVal extend As Boolean) As List(Of PointF)
            Dim x() As Double
            Dim y() As Double
            ' x and y are created and filled ByRef by SetGroundSurfaceArray.
            SetGroundSurfaceArray(stageIndex, x, y, extend)
            Dim points As New List(Of PointF)
            If x Is Nothing Then Return Nothing
            ' Each Double is narrowed to Single for PointF, so precision beyond Single is lost.
            For i As Integer = 0 To x.GetUpperBound(0)
                Dim point As New PointF With {
                    .X = x(i),
                    .Y = y(i)
                }
                points.Add(point)
            Next
            Return points
        End Function


        Public Function CheckIsLevel(ByRef stage As StageListHelpers.StageSettings, ByVal index As Integer) As Boolean
            Dim isLevel As Boolean = False
            Dim level As Double
            Dim lastIndex As Integer

            lastIndex = stage.LeftSurface.GetUpperBound(0)
            level = stage.LeftSurface(lastIndex).Y
            Dim intersects As Boolean
            Dim farX, x1, x2 As Double
            Dim lastX As Double = stage.LeftSurface(lastIndex).X
            Dim intersectX, y1, y2 As Double
            Dim levelY As Double = level
            ' A horizontal line is cast from the last left-surface point, at its Y, out to x =
            ' BinaryResources.GetDouble(8), and tested against each left-surface segment.
            farX = BinaryResources.GetDouble(8)
            Dim intersectY As Double
            For i As Integer = 0 To lastIndex - 1

                x1 = stage.LeftSurface(i).X
                x2 = stage.LeftSurface(i + 1).X

                y1 = stage.LeftSurface(i).Y
                y2 = stage.LeftSurface(i + 1).Y

                intersects = GeometryHelpers.LinesIntersect(lastX, levelY,
                                              farX, x1,
                                              y1,
                                              x2,
                                              y2,
                                              intersectX, intersectY)

                ' A segment lying wholly at the level is ignored. Any other segment the line meets
                ' sets the result, and once set it stays set for the remaining segments.
                If (y1 = level) = False Or (y2 = level) = False Then
                    If intersects = True Then
                        isLevel = True
                    End If
                End If
            Next
            Return isLevel
        End Function
        Public Sub SetLevelSurface(ByRef level As Double,
                                   ByRef index As Integer,
                                   ByRef fromStage As Integer,
                                   ByRef toStage As Integer)
            ' Flattens the whole left surface of every stage from fromStage to toStage inclusive.
            ' Any exception, such as a stage index outside Stages, ends the loop silently and
            ' leaves the stages already changed as they are.
            Try
                For stageIndex As Integer = fromStage To toStage
                    For i As Integer = 0 To Stages(stageIndex).LeftSurface.GetUpperBound(0)
                        Stages(stageIndex).LeftSurface(i).Y = level
                    Next
                Next
            Catch ex As Exception

            End Try

        End Sub
    End Class
End Module
