Partial Module BeamDrawing
    ''' <summary>
    ''' Both flags are converted from resource integers, so any nonzero value gives True.
    ''' WallElementClassicalWarning prompts only while ClassicalWarningDisabled is True, and
    ''' reassigns it after one particular reply.
    ''' </summary>
    Public ClassicalWarningDisabled As Boolean = CBool(BinaryResources.GetInt(0))
    Public ShowWarnings As Boolean = CBool(BinaryResources.GetInt(1))
    ''' <summary>
    ''' Fills minValue and/or maxValue with one kind of critical result for a stage and side.
    ''' resultType is compared with resource integers, and Select Case takes the first case that
    ''' matches. Every branch calls a method on one element picked by a resource index and passes it
    ''' the whole list, so that element serves as the entry point for the list-wide search. An empty
    ''' list or any exception leaves both outputs as they came in.
    ''' </summary>
    Public Sub WallElement_ReturnCriticalValues(ByRef minValue As Double, ByRef maxValue As Double, ByVal resultType As Integer, ByRef stageIndex As Integer, ByRef elements As List(Of WallElement), ByRef sideIndex As Integer, ByRef flag1 As Boolean, ByRef flag2 As Boolean, ByRef flag3 As Boolean, ByRef flag4 As Boolean, ByRef flag5 As Boolean, ByRef project As CountryLookup.ProjectModel)
        If elements.Count <> 0 Then
            Dim criticalValue As Double = BinaryResources.GetDouble(3)
            Dim hoopMax As Double
            Dim hoopMin As Double
            Try
                Dim lastIndex As Integer = elements.Count - BinaryResources.GetInt(0)
                Select Case resultType
                    Case BinaryResources.GetInt(0)
                        ' Moment and shear are each read twice: once with −1 into minValue, and
                        ' once with a resource value into maxValue.
                        elements(BinaryResources.GetInt(1)).Return_CriticalMomentLine(minValue, elements, stageIndex, flag1, sideIndex, -1, flag2, flag3, flag4, flag5, project.Walls)
                        elements(BinaryResources.GetInt(1)).Return_CriticalMomentLine(maxValue, elements, stageIndex, flag1, sideIndex, BinaryResources.GetInt(0), flag2, flag3, flag4, flag5, project.Walls)
                    Case BinaryResources.GetInt(3)
                        elements(BinaryResources.GetInt(1)).Return_CriticalShearLine(minValue, elements, stageIndex, flag1, sideIndex, -1, flag2, flag3, flag4, flag5, project.Walls)
                        elements(BinaryResources.GetInt(1)).Return_CriticalShearLine(maxValue, elements, stageIndex, flag1, sideIndex, BinaryResources.GetInt(0), flag2, flag3, flag4, flag5, project.Walls)
                    Case BinaryResources.GetInt(76)
                        elements(BinaryResources.GetInt(1)).Return_CriticalStressRatio(maxValue, elements, stageIndex, flag1, sideIndex, flag2, flag3)
                    Case BinaryResources.GetInt(76) + 1
                        elements(BinaryResources.GetInt(1)).Return_CriticalStressRatioM(maxValue, elements, stageIndex, flag1, sideIndex, flag2, flag3)
                    Case BinaryResources.GetInt(76) + 2
                        elements(BinaryResources.GetInt(1)).Return_CriticalStressRatioV(maxValue, elements, stageIndex, flag1, sideIndex, flag2, flag3)
                    Case BinaryResources.GetInt(54)
                        ' Stress-ratio and hoop-maximum results pass through criticalValue, seeded
                        ' from a resource. They overwrite maxValue only when they reach the
                        ' resource threshold; otherwise the caller's maxValue stays.
                        elements(BinaryResources.GetInt(1)).Return_CriticalStressRatioFIC(criticalValue, elements, stageIndex, flag1, sideIndex, flag2)
                        If criticalValue >= BinaryResources.GetDouble(8) Then maxValue = criticalValue
                    Case BinaryResources.GetInt(263)
                        elements(BinaryResources.GetInt(1)).Return_CriticalStressRatioFIS(criticalValue, elements, stageIndex, flag1, sideIndex, flag2)
                        If criticalValue >= BinaryResources.GetDouble(8) Then maxValue = criticalValue
                    Case BinaryResources.GetInt(290)
                        elements(BinaryResources.GetInt(1)).Return_CriticalHoopMax(criticalValue, elements, stageIndex, flag1, sideIndex, flag2)
                        If criticalValue >= BinaryResources.GetDouble(8) Then maxValue = criticalValue
                    Case BinaryResources.GetInt(290) + 1
                        ' The test is reversed here: only a critical hoop value below the
                        ' threshold replaces minValue.
                        elements(BinaryResources.GetInt(1)).Return_CriticalHoopMin(criticalValue, elements, stageIndex, flag1, sideIndex, flag2)
                        If criticalValue < BinaryResources.GetDouble(8) Then minValue = criticalValue
                    Case BinaryResources.GetInt(290) + 2
                        elements(BinaryResources.GetInt(1)).Return_CriticalHoopMax(hoopMax, elements, stageIndex, flag1, sideIndex, flag2)
                        elements(BinaryResources.GetInt(1)).Return_CriticalHoopMin(hoopMin, elements, stageIndex, flag1, sideIndex, flag2)
                        ' The combined hoop case reports whichever extreme has the larger
                        ' magnitude, with ties going to the minimum. E.g. max 3 and min −5 give
                        ' maxValue −5.
                        If Math.Abs(hoopMax) > Math.Abs(hoopMin) Then
                            maxValue = hoopMax
                        Else
                            maxValue = hoopMin
                        End If
                End Select
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Reads elements in the layout WallElementsToString writes: a leading token, a count that is a
    ''' last index, each element's text, and a closing token. The same position variable is threaded
    ''' through every read, so the tokens are consumed in order.
    ''' </summary>
    Sub WallElementsFromString(ByRef text As String, ByRef elements As List(Of WallElement), ByRef separator As String, ByRef version As Double, ByRef position As Integer, ByRef section As SummaryTableBuilder.DesignSection)
        UnitConversions.GetTextToCharNew(text, position)
        ' The count was written as Count minus a resource offset, so it is compared with the
        ' loop's start index rather than with zero.
        Dim n As Integer = CInt(UnitConversions.GetTextToCharNew(text, position))
        If n >= BinaryResources.GetInt(1) Then
            For i As Integer = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                ' Each element is first built with a decoded name and resource indices and levels,
                ' then overwritten by FromString. It is reached again by index, so the list length
                ' before the loop must match the loop's start index for elements(i) to be the
                ' element just added.
                elements.Add(New WallElement(TextDecoder.Decode("", 62534), BinaryResources.GetInt(1), BinaryResources.GetInt(1), section, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), BinaryResources.GetDouble(192)))
                elements(i).FromString(text, separator, version, position)
            Next
        Else
            ' A count below the start index empties the list.
            elements.Clear()
        End If
        UnitConversions.GetTextToCharNew(text, position)
    End Sub
    ''' <summary>
    ''' The text builds up in the function name: opening marker, last index and separator marker,
    ''' each element's ToString text in list order, then a closing marker. A Nothing list makes the
    ''' count −1 through the Catch.
    ''' </summary>
    Function WallElementsToString(ByRef elements As List(Of WallElement), ByRef separator As String, ByRef version As Double) As String
        Dim n As Integer
        WallElementsToString += TextDecoder.Decode("", 60396)
        Try
            n = elements.Count - BinaryResources.GetInt(0)
        Catch
            n = -1
        End Try
        WallElementsToString += n & TextDecoder.Decode("", 60188)
        If n >= BinaryResources.GetInt(1) Then
            Dim elementText As String
            For i As Integer = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                elementText = elements(i).ToString(separator, version)
                WallElementsToString += elementText
            Next
        End If
        WallElementsToString += TextDecoder.Decode("", 63080)
    End Function
    ''' <summary>
    ''' Appends a new element to section.Anchors. n drops by a resource offset and is raised by the
    ''' same offset again, so it ends equal to the count before the Add. That is the index the new
    ''' element lands at and the number in its name.
    ''' </summary>
    Sub AddNewWallElement(ByRef section As SummaryTableBuilder.DesignSection, ByRef sideIndex As Integer, ByRef stageIndex As Integer, ByRef xCoordinate As Double, ByRef level1 As Double, ByRef level2 As Double)
        Dim n As Integer
        Try
            n = section.Anchors.Count - BinaryResources.GetInt(0)
        Catch
            n = -1
        End Try
        n += BinaryResources.GetInt(0)
        Dim elementName As String = TextDecoder.Decode("", 63230) & n
        ' The levels may come in either order; e.g. 2 and 5 give top 5 and bottom 2.
        Dim topLevel As Double = Math.Max(level1, level2)
        Dim bottomLevel As Double = Math.Min(level1, level2)
        section.Anchors.Add(New WallElement(elementName, sideIndex, stageIndex, section, xCoordinate, topLevel, bottomLevel))
        ' The position option is 0 when xCoordinate matches the side's wall X to 3 decimals, and 3
        ' otherwise.
        section.Anchors(n).PositionOption = section.Anchors(n).DeterminePositionIndex(xCoordinate, section, sideIndex)
    End Sub
    ''' <summary>
    ''' Rebuilds target from fresh WallElement instances, each filled by Copy from the matching
    ''' source element, so target ends with one entry per source entry. A Nothing source drops the
    ''' count to −1 and clears target. A failing Clear on that path is swallowed.
    ''' </summary>
    Sub CopyWallElements(ByVal source As List(Of WallElement), ByRef target As List(Of WallElement))
        Dim n As Integer
        Try
            n = source.Count - BinaryResources.GetInt(0)
        Catch
            n = -1
        End Try
        If n >= BinaryResources.GetInt(1) Then
            target.Clear()
            For i As Integer = BinaryResources.GetInt(1) To n Step BinaryResources.GetInt(0)
                target.Add(New WallElement())
                source(i).Copy(source(i), target(i))
            Next
        Else
            Try
                target.Clear()
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Removes the element at index by shifting data, not objects: each later element's contents
    ''' are copied down one slot, then surplus slots are removed from the end. E.g. four elements
    ''' and index 1: slots 1 and 2 take the data of slots 2 and 3, then the last slot is removed.
    ''' </summary>
    Sub DeleteWallElement(ByRef project As CountryLookup.ProjectModel, ByRef elements As List(Of WallElement), ByRef index As Integer, ByRef section As SummaryTableBuilder.DesignSection, Optional ByRef selectedIndex As Integer = -1)
        Dim n, sideIndex As Integer
        Try
            n = elements.Count - BinaryResources.GetInt(0)
            ' An index past the end returns at once, skipping the re-examination below.
            If index > n Then Exit Sub
            ' The side is read before the shift, so ExamineWallItems runs for the deleted
            ' element's wall.
            sideIndex = elements(index).WallIndex
            If index <> n AndAlso index < n Then
                For i As Integer = index To n - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    elements(i).Copy(elements(i + BinaryResources.GetInt(0)), elements(i))
                Next
            End If
            n += -1
            If n >= BinaryResources.GetInt(1) Then
                If elements.Count - BinaryResources.GetInt(0) > n Then
                    For i As Integer = elements.Count - BinaryResources.GetInt(0) To n + BinaryResources.GetInt(0) Step -1
                        elements.RemoveAt(i)
                    Next
                End If
            Else
                elements.Clear()
            End If
        Catch
        End Try
        Try
            ' Re-examines the wall's items on that side at the wall's own X, passing selectedIndex
            ' through. Failures are swallowed.
            section.ExamineWallItems(section.Walls(sideIndex).MyWall, sideIndex, section.Walls(sideIndex).MyWall.X, BinaryResources.GetInt(1) <> 0, CBool(BinaryResources.GetInt(0)), project, selectedIndex)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds each element's result arrays for the current stage count and spaces its elevation
    ''' points evenly. Segment length follows the first wall, L divided by Nd, and the segment count
    ''' never drops below a resource minimum. Any error stops the pass silently.
    ''' </summary>
    Sub ResetWallElements(ByRef section As SummaryTableBuilder.DesignSection)
        If section.Anchors.Count <> 0 Then
            Try
                Dim lastIndex As Integer = section.Anchors.Count - BinaryResources.GetInt(0)
                Dim stageCount As Integer = section.GetNumberOfStages()
                Dim segmentCount As Integer
                Dim wallStep As Double = section.Walls(BinaryResources.GetInt(1)).MyWall.L / section.Walls(BinaryResources.GetInt(1)).MyWall.Nd
                For i As Integer = BinaryResources.GetInt(1) To lastIndex Step BinaryResources.GetInt(0)
                    ' CInt rounds half to even; e.g. height 6 with step 0.5 gives 12 segments.
                    segmentCount = CInt((section.Anchors(i).Top - section.Anchors(i).Bottom) / wallStep)
                    segmentCount = Math.Max(segmentCount, BinaryResources.GetInt(3))
                    section.Anchors(i).ResetResultElements(segmentCount, stageCount)
                    Dim elementStep As Double
                    elementStep = section.Anchors(i).Top - section.Anchors(i).Bottom
                    elementStep /= segmentCount
                    For j As Integer = BinaryResources.GetInt(1) To segmentCount Step BinaryResources.GetInt(0)
                        ' Points step down from Top by the spacing; with Top 10 and spacing 0.5,
                        ' index 12 is 4.
                        section.Anchors(i).Elevations(j) = section.Anchors(i).Top - j * elementStep
                    Next
                    ' The last point is pinned to Bottom so that rounding error in j*elementStep
                    ' cannot leave it slightly off.
                    section.Anchors(i).Elevations(segmentCount) = section.Anchors(i).Bottom
                Next
            Catch
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Prompts only when the MSE calculator is off, the section has elements,
    ''' ClassicalWarningDisabled is True, and the first wall's last stage uses a drive method other
    ''' than the resource value. AndAlso keeps the message box from showing unless the
    ''' conventional-and-springs test passes, and the flag is reassigned only for one reply.
    ''' </summary>
    Sub WallElementClassicalWarning(ByVal section As SummaryTableBuilder.DesignSection)
        If Not SoilSpringSetup.MseCalculator.IsEnabled AndAlso section.Anchors.Count <> 0 AndAlso ClassicalWarningDisabled Then
            Dim stageCount As Integer = section.GetNumberOfStages()
            If section.Walls(BinaryResources.GetInt(1)).Stages(stageCount).DriveMethod <> BinaryResources.GetInt(28) Then
                Try
                    Dim lastIndex As Integer = section.Anchors.Count - BinaryResources.GetInt(0)
                    If section.UseConventional And If(section.UseSprings, 1, 0) = BinaryResources.GetInt(1) AndAlso MsgBox(TextDecoder.Decode("", 61794) & TextDecoder.Decode("", 58939) & TextDecoder.Decode("", 61479) & TextDecoder.Decode("", 62356), BinaryResources.GetInt(15), TextDecoder.Decode("", 60538)) = BinaryResources.GetInt(18) Then ClassicalWarningDisabled = CBool(BinaryResources.GetInt(1))
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub
    ''' <summary>
    ''' Normalizes the code list of the reference stage on the reference wall, then copies it to
    ''' every stage of every wall. Each target stage gets its own clone. On the reference wall the
    ''' stage loop starts from a different resource index than on the other walls. Any error ends
    ''' the pass silently.
    ''' </summary>
    Sub PassZeroStageMultipleCodeSettingsToAllStages(ByRef section As SummaryTableBuilder.DesignSection)
        Dim stageCount As Integer = section.GetNumberOfStages()
        Dim lastCodeIndex As Integer
        Dim hasEnabledCode As Boolean
        Try
            Dim lastEntryIndex As Integer = section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode.Count - BinaryResources.GetInt(0)
            lastCodeIndex = SoilCodeDefaults.ColumnList.Count - BinaryResources.GetInt(0)
            For Each codeEntry As StageListHelpers.SoilCodeEntry In section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode
                codeEntry.IsIncluded = CBool(BinaryResources.GetInt(1))
                If codeEntry.Enabled Then hasEnabledCode = CBool(BinaryResources.GetInt(0))
                ' Clamping keeps each CodeIndex within ColumnList; e.g. with lastCodeIndex 5, an
                ' index of 7 becomes 5.
                codeEntry.CodeIndex = Math.Min(codeEntry.CodeIndex, lastCodeIndex)
            Next
            If Not hasEnabledCode Then
                If section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode.Count > BinaryResources.GetInt(1) Then
                    section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode(BinaryResources.GetInt(1)).Enabled = CBool(BinaryResources.GetInt(0))
                Else
                    section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode.Add(New StageListHelpers.SoilCodeEntry() With {.Enabled = CBool(BinaryResources.GetInt(0)), .CodeIndex = BinaryResources.GetInt(1)})
                End If
            End If
            If stageCount >= BinaryResources.GetInt(0) Then
                For j As Integer = BinaryResources.GetInt(1) To section.GetNumberOfWalls() Step BinaryResources.GetInt(0)
                    For i As Integer = If(j = BinaryResources.GetInt(1), BinaryResources.GetInt(0), BinaryResources.GetInt(1)) To stageCount Step BinaryResources.GetInt(0)
                        section.Walls(j).Stages(i).MultCode.Clear()
                        section.Walls(j).Stages(i).MultCode = StageListHelpers.SoilCodeEntry.CloneList(section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).MultCode)
                    Next
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Snaps a slave, non-pile support to a face of the slave element spanning its elevation on the
    ''' support's wall, at the support's first active stage. Supports reaching another wall get
    ''' Lfree recomputed so their far end stays put.
    ''' </summary>
    Sub CheckSupportCoordinatesWithSlaveWallElements(ByRef support As SoilReinforcement.Support, ByRef elements As List(Of WallElement), ByRef walls() As WallDesign.Wall)
        If elements Is Nothing OrElse Not support.IsSlave OrElse support.IsPile Then Exit Sub
        Dim referenceX As Double
        ' cosAngle comes from support.Angle scaled by a ratio of two resource values. Its
        ' comparison with a resource threshold picks the face, and for two-wall supports its
        ' magnitude also recovers the far end.
        Dim cosAngle As Double = Math.Cos(support.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90))
        Dim activeStage As Integer = -1
        For i As Integer = BinaryResources.GetInt(1) To support.IsActive.GetUpperBound(BinaryResources.GetInt(1)) Step BinaryResources.GetInt(0)
            If support.IsActive(i) Then
                activeStage = i
                Exit For
            End If
        Next
        If activeStage >= BinaryResources.GetInt(1) Then
            Dim leftX As Double
            Dim rightX As Double
            For i As Integer = BinaryResources.GetInt(1) To elements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                ' An element qualifies when it is active at that stage, on the support's wall, a
                ' slave, and both its Top and Bottom flags against support.Elevation equal the
                ' resource value. Only the first match is used (Exit For).
                If elements(i).IsActive(activeStage) AndAlso (elements(i).WallIndex = support.WallIndex And elements(i).IsSlave) AndAlso (If(elements(i).Top >= support.Elevation, 0, 1) = BinaryResources.GetInt(1) And If(elements(i).Bottom <= support.Elevation, 0, 1) = BinaryResources.GetInt(1)) Then
                    leftX = elements(i).XPosition
                    ' The right face adds the width of the element's wall section at that stage.
                    rightX = elements(i).XPosition + walls(elements(i).WallProperty(activeStage)).Width
                    Select Case support.Type
                        Case 0
                            If support.WallIndexEnd < BinaryResources.GetInt(1) Then
                                If cosAngle > BinaryResources.GetDouble(8) Then
                                    support.BaseOffset = rightX
                                Else
                                    support.BaseOffset = leftX
                                End If
                            Else
                                ' referenceX recovers the far end before the base moves. E.g.
                                ' BaseOffset 5, cosAngle 1 and Lfree 3 give 2, and a new
                                ' BaseOffset of 5.4 then makes Lfree 3.4.
                                referenceX = support.BaseOffset - cosAngle * support.Lfree
                                If support.WallIndex = 0 Then
                                    support.BaseOffset = leftX
                                ElseIf support.WallIndex = BinaryResources.GetInt(0) Then
                                    support.BaseOffset = rightX
                                End If
                                support.Lfree = Math.Abs(referenceX - support.BaseOffset)
                            End If
                        Case 2, 5
                            If cosAngle < BinaryResources.GetDouble(8) Then
                                support.BaseOffset = leftX
                            Else
                                support.BaseOffset = rightX
                            End If
                        Case 4
                            ' Type 4 supports take a resource factor times the sum of the two
                            ' faces.
                            support.BaseOffset = BinaryResources.GetDouble(17) * (leftX + rightX)
                        Case 1, 3
                            If support.WallIndexEnd < BinaryResources.GetInt(1) Then
                                If cosAngle > BinaryResources.GetDouble(8) Then
                                    support.BaseOffset = leftX
                                Else
                                    support.BaseOffset = rightX
                                End If
                            Else
                                referenceX = support.BaseOffset - cosAngle * support.Lfree
                                If support.WallIndex = 0 Then
                                    support.BaseOffset = rightX
                                ElseIf support.WallIndex = BinaryResources.GetInt(0) Then
                                    support.BaseOffset = leftX
                                End If
                                support.Lfree = Math.Abs(referenceX - support.BaseOffset)
                            End If
                    End Select
                    Exit For
                End If
            Next
            ' When the end-wall tests pass and Type matches one of the resource values, the end is
            ' fixed on the matching slave element of WallIndexEnd. Lfree then becomes the distance
            ' from BaseOffset to that element's face.
            If (If(support.WallIndexEnd < BinaryResources.GetInt(1), 1, 0) = BinaryResources.GetInt(1) And If(support.WallIndex = support.WallIndexEnd, 1, 0) = BinaryResources.GetInt(1)) AndAlso (support.Type = BinaryResources.GetInt(1) Or support.Type = BinaryResources.GetInt(0) Or support.Type = BinaryResources.GetInt(2)) Then
                For i As Integer = BinaryResources.GetInt(1) To elements.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    If elements(i).IsActive(activeStage) And elements(i).WallIndex = support.WallIndexEnd AndAlso elements(i).IsSlave AndAlso (If(elements(i).Top >= support.Elevation, 0, 1) = BinaryResources.GetInt(1) And If(elements(i).Bottom <= support.Elevation, 0, 1) = BinaryResources.GetInt(1)) Then
                        leftX = elements(i).XPosition
                        rightX = elements(i).XPosition + walls(elements(i).WallProperty(activeStage)).Width
                        Select Case support.Type
                            Case 0
                                If support.WallIndexEnd = 0 Then
                                    referenceX = leftX
                                Else
                                    referenceX = rightX
                                End If
                            Case 1, 3
                                If support.WallIndexEnd = 0 Then
                                    referenceX = rightX
                                Else
                                    referenceX = leftX
                                End If
                        End Select
                        support.Lfree = Math.Abs(referenceX - support.BaseOffset)
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs IntegrityCheck on every element first, so stage arrays are sized to the stage count and
    ''' WallProperty indices are in range. Only then does it propagate stage 0's section index
    ''' across all stages.
    ''' </summary>
    Sub WallElementsIntegrityCheck(ByRef section As SummaryTableBuilder.DesignSection, ByRef messages As String, ByRef project As CountryLookup.ProjectModel)
        If section.Anchors.Count <> 0 Then
            For i As Integer = BinaryResources.GetInt(1) To section.Anchors.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                section.Anchors(i).IntegrityCheck(section, messages, i, project.Walls)
            Next
            For i As Integer = BinaryResources.GetInt(1) To section.Anchors.Count - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                If Not section.Anchors(i).UseDifferentWallSections Then section.Anchors(i).PassSameWallSectionIndex(project)
            Next
        End If
    End Sub
    Partial Public Class WallElement
        Public Name As String
        ''' <summary>
        ''' Slave elements are the ones CheckSupportCoordinatesWithSlaveWallElements snaps supports
        ''' to.
        ''' </summary>
        Public IsSlave As Boolean
        ''' <summary>
        ''' Xoff is XPosition minus the side wall's X, and Left is Top minus Bottom, as the
        ''' constructors set them. Move keeps Left valid but not Xoff.
        ''' </summary>
        Public Xoff, XPosition, Top, Bottom, Left As Double
        ''' <summary>
        ''' IsSecondaryElement reads values −1 to 3; AddNewWallElement sets 0 or 3.
        ''' </summary>
        Public PositionOption As Integer
        Public FIX_ROT_top As Boolean, FIX_ROT_bot As Boolean, FIX_TR_top As Boolean, FIX_TR_bot As Boolean
        ''' <summary>
        ''' When False, WallElementsIntegrityCheck copies stage 0's section index to every stage.
        ''' </summary>
        Public UseDifferentWallSections As Boolean
        Public Displacements(,) As Double
        Public StressCheck(,) As Double
        Public StressCheckM(,) As Double
        Public StressCheckV(,) As Double
        Public Depth As Double
        ''' <summary>
        ''' Indexed by stage in ComputeHoopStresses; entries are set only on the paths that reach
        ''' them.
        ''' </summary>
        Public CapacityFactors() As Double, CircumferentialStresses() As Double, BucklingStresses() As Double
        Public Buckled() As Boolean
        Public Depth2 As Double
        Public StageCount As Integer, MaxMomentIndex As Integer
        Public CriticalModulusTop As Double, CriticalModulusBottom As Double, Area As Double, Inertia As Double, CriticalShearAreaI As Double, CriticalShearAreaJ As Double
        Public CoefficientsA() As Double
        Public CoefficientsB() As Double
        Public Buckling() As Double
        Public ShearRatioNegative() As Double
        Public AxialEnvelope As Double, Angle As Double
        Public Friction As Double, GlobalMinShearLimit As Double, Allowance As Double, MaxStressCheckRatio As Double, Density As Double
        Public Masses() As Double, NodalCoefB() As Double, Frequencies() As Double
        Public StageIndex As Integer, MaxStressStageV As Integer, OpeningCount As Integer, ElementCount As Integer, LastIndex As Integer, ChannelCount As Integer, MinMomentStage As Integer, MaxMomentStage As Integer
        Public ResultMatrixH(,) As Double, ResultMatrixI(,) As Double
        Public ElementLoads() As Double
        Public GlobalSpringMomentI As Double
        Public NodalLimitsL() As Double, GlobalSpringMomentJ As Double
        Public AxialForceMax() As Double, AxialForceMin() As Double, Pmax As Double, MaxAxial As Double
        Public IsSelected() As Boolean
        Public Levels() As Double, Heights() As Double
        Public NodalRatesT() As Double
        Public Capacities() As Double
        Public NodalValuesW() As Double
        Public HasBraces() As Boolean, IsCracked() As Boolean
        Public EndStress() As Double, Clearances() As Double, EndCapacity() As Double, Anchors() As Double, NodalValuesCd() As Double, Connections() As Double, Joints() As Double, NodalValuesCg() As Double
        Public CheckRatios() As Double, Braces() As Double
        Public NodalValuesCj() As Double, NodalValuesCk() As Double, Bolts() As Double
        ''' <summary>
        ''' Builds an element for a section. Stage arrays are sized through ResetStages, and Xoff is
        ''' measured from the side wall's X. IsActive from StageOrderIndex through the last stage is
        ''' set to a resource-derived Boolean, while earlier stages keep what ResetStages gave them.
        ''' </summary>
        Sub New(ByVal ElementName As String, ByVal ElementSideIndex As Integer, ByRef StageOrderIndex As Integer, ByRef MyParentWallCollection As SummaryTableBuilder.DesignSection, ByRef ElementXCoordinate As Double, ByRef ElementTopLevel As Double, ByRef ElementBottomLevel As Double)
            Name = ElementName : WallIndex = ElementSideIndex
            Dim TotalNumberOfStages As Integer = MyParentWallCollection.GetNumberOfStages()
            XPosition = ElementXCoordinate : Xoff = XPosition - MyParentWallCollection.Walls(ElementSideIndex).MyWall.X
            Top = ElementTopLevel : Bottom = ElementBottomLevel
            Left = Top - Bottom
            ResetStages(TotalNumberOfStages)
            FIX_ROT_top = CBool(BinaryResources.GetInt(0)) : FIX_ROT_bot = CBool(BinaryResources.GetInt(0)) : FIX_TR_bot = CBool(BinaryResources.GetInt(0)) : FIX_TR_top = CBool(BinaryResources.GetInt(0))
            For Stg As Integer = StageOrderIndex To TotalNumberOfStages Step BinaryResources.GetInt(0)
                IsActive(Stg) = CBool(BinaryResources.GetInt(0))
            Next
            UseDifferentWallSections = CBool(BinaryResources.GetInt(1))
        End Sub
        ''' <summary>
        ''' Sets only the name and leaves the stage arrays unsized; ReadXMLlist and CopyWallElements
        ''' fill the element right after creating it.
        ''' </summary>
        Sub New()
            Name = TextDecoder.Decode("", 63578)
        End Sub
        ''' <summary>
        ''' Matches the stage-aware constructor but skips ResetStages and the IsActive setup, so no
        ''' per-stage arrays are sized here.
        ''' </summary>
        Sub New(ByVal ElementName As String, ByVal ElementSideIndex As Integer, ByRef MyParentWallCollection As SummaryTableBuilder.DesignSection, ByRef ElementXCoordinate As Double, ByRef ElementTopLevel As Double, ByRef ElementBottomLevel As Double)
            Name = ElementName : WallIndex = ElementSideIndex
            XPosition = ElementXCoordinate : Xoff = XPosition - MyParentWallCollection.Walls(ElementSideIndex).MyWall.X
            Top = ElementTopLevel : Bottom = ElementBottomLevel
            Left = Top - Bottom
            FIX_ROT_top = CBool(BinaryResources.GetInt(0)) : FIX_ROT_bot = CBool(BinaryResources.GetInt(0)) : FIX_TR_bot = CBool(BinaryResources.GetInt(0)) : FIX_TR_top = CBool(BinaryResources.GetInt(0))
            UseDifferentWallSections = CBool(BinaryResources.GetInt(1))
        End Sub
    End Class
End Module
