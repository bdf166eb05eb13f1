Partial Module CalculationModule
    Partial Public Class CommandHandler

        ''' <summary>
        ''' Writes one water elevation into the section's Water table, which is indexed by wall and
        ''' then by Soil. Which fields are set depends on oldside. When fromTop is set, level is
        ''' first turned from a depth below a wall's top into an elevation. Because level is ByRef,
        ''' the caller gets back the converted value. If oldside is not 0, 1, 2 or -1, nothing is
        ''' written and level is left as it was.
        ''' </summary>
        Public Sub SetWaterLevel(ByRef section As SummaryTableBuilder.DesignSection, ByRef oldside As Integer, ByRef Soil As Integer, ByRef level As Double, ByRef fromTop As Boolean)


            ' The oldside cases differ only in which fields they touch. 0 sets PrimaryValue on
            ' wall BinaryResources.GetInt(1) and copies it to the Z of wall
            ' BinaryResources.GetInt(0). 1 sets PrimaryValue alone, on whichever wall UseRightWall
            ' selects. 2 sets both PrimaryValue and Z on both walls. -1 sets only Z on wall
            ' BinaryResources.GetInt(1).
            Select Case oldside

                Case 0
                    ' Depth conversion uses the top of the same wall whose entry is written. For
                    ' example, a wall top of 10 with fromTop and level 3 stores an elevation of 7.
                    If fromTop Then level = section.Walls(BinaryResources.GetInt(1)).MyWall.Top - level
                    section.Water(BinaryResources.GetInt(1), Soil).PrimaryValue = level
                    If section.UseRightWall Then
                        ' When the other wall is in use, the same elevation becomes that wall's Z.
                        ' This keeps the two walls' shared water surface at one value.
                        section.Water(BinaryResources.GetInt(0), Soil).Z = level
                    End If

                Case 1

                    If section.UseRightWall Then
                        ' With the right wall in use, the conversion uses that wall's top instead.
                        ' If the two tops differ, the same depth gives different stored elevations
                        ' in case 1 and case 0.
                        If fromTop Then level = section.Walls(BinaryResources.GetInt(0)).MyWall.Top - level
                        section.Water(BinaryResources.GetInt(0), Soil).PrimaryValue = level
                    Else
                        If fromTop Then level = section.Walls(BinaryResources.GetInt(1)).MyWall.Top - level
                        section.Water(BinaryResources.GetInt(1), Soil).PrimaryValue = level
                    End If

                Case 2
                    If fromTop Then level = section.Walls(BinaryResources.GetInt(1)).MyWall.Top - level
                    section.Water(BinaryResources.GetInt(1), Soil).PrimaryValue = level
                    ' Case 2 writes the level to both fields of the entry. For example, level 7
                    ' leaves PrimaryValue = Z = 7 on wall BinaryResources.GetInt(1), and on the
                    ' other wall too when it is used.
                    section.Water(BinaryResources.GetInt(1), Soil).Z = level

                    If section.UseRightWall Then
                        section.Water(BinaryResources.GetInt(0), Soil).Z = level
                        section.Water(BinaryResources.GetInt(0), Soil).PrimaryValue = level
                    End If

                Case -1
                    If fromTop Then level = section.Walls(BinaryResources.GetInt(1)).MyWall.Top - level
                    ' Case -1 changes only Z and leaves PrimaryValue as it was. The other wall's
                    ' entries are never touched in this case.
                    section.Water(BinaryResources.GetInt(1), Soil).Z = level

            End Select

            Return

        End Sub

        ''' <summary>
        ''' Same scheme as SetWaterLevel, but for a section with several walls. The wall written is
        ''' myWall, and its neighbour is reached by adding or subtracting BinaryResources.GetInt(0).
        ''' A forward neighbour is written only while myWall is below GetNumberOfWalls, so at that
        ''' bound only myWall's own entry changes. The depth-to-elevation conversion always uses
        ''' myWall's own top.
        ''' </summary>
        Public Sub SetWaterLevelMultWalls(ByRef section As SummaryTableBuilder.DesignSection, ByRef oldside As Integer, ByRef Soil As Integer, ByRef level As Double, ByRef fromTop As Boolean, ByRef myWall As Integer)
            Select Case oldside        'old side is examined here not'current since +1 for next increment.
                Case 0 'side changed from 3 to 0
                    If fromTop Then level = section.Walls(myWall).MyWall.Top - level
                    section.Water(myWall, Soil).PrimaryValue = level
                    ' In case 0 the neighbour's Z is written only when both hold: the right wall
                    ' is in use and myWall is below the wall count. In every case 0 call, myWall's
                    ' PrimaryValue is set regardless.
                    If section.UseRightWall And myWall < section.GetNumberOfWalls Then
                        section.Water(myWall + BinaryResources.GetInt(0), Soil).Z = level
                    End If
                Case 1
                    If section.UseRightWall Then
                        If fromTop Then level = section.Walls(myWall).MyWall.Top - level
                        section.Water(myWall, Soil).PrimaryValue = level
                        ' Case 1 repeats the neighbour copy of case 0, but only inside the
                        ' UseRightWall branch. Without the right wall, case 1 sets PrimaryValue
                        ' alone and so differs from case 0.
                        If myWall < section.GetNumberOfWalls Then
                            section.Water(myWall + BinaryResources.GetInt(0), Soil).Z = level
                        End If
                    Else
                        If fromTop Then level = section.Walls(myWall).MyWall.Top - level
                        section.Water(myWall, Soil).PrimaryValue = level
                    End If
                ' Case 2 sets both fields on myWall. With the right wall in use and a neighbour
                ' within range, it also sets both fields on the neighbour. For example, level 6 on
                ' myWall 2 of 4 gives both fields 6 on myWall and on the next wall.
                Case 2
                    If section.UseRightWall Then
                        If fromTop Then level = section.Walls(myWall).MyWall.Top - level
                        section.Water(myWall, Soil).PrimaryValue = level
                        section.Water(myWall, Soil).Z = level

                        If myWall < section.GetNumberOfWalls Then
                            section.Water(myWall + BinaryResources.GetInt(0), Soil).Z = level
                            section.Water(myWall + BinaryResources.GetInt(0), Soil).PrimaryValue = level
                        End If

                    Else
                        If fromTop Then level = section.Walls(myWall).MyWall.Top - level
                        section.Water(myWall, Soil).PrimaryValue = level
                        section.Water(myWall, Soil).Z = level
                    End If
                Case -1 ' side changed from 1 to 2 IF only 1 wall and UseRW=False, stays the same
                    If fromTop Then level = section.Walls(myWall).MyWall.Top - level
                    section.Water(myWall, Soil).Z = level

                    ' Case -1 passes the level backwards. The previous wall's PrimaryValue takes
                    ' the same value as this wall's Z, but only when myWall is past
                    ' BinaryResources.GetInt(1) and the section has more than
                    ' BinaryResources.GetInt(1) walls.
                    If myWall > BinaryResources.GetInt(1) And section.GetNumberOfWalls > BinaryResources.GetInt(1) Then
                        section.Water(myWall - BinaryResources.GetInt(0), Soil).PrimaryValue = level
                    End If
            End Select

        End Sub
        ''' <summary>
        ''' Caps water values so they do not rise above the lowest point of a stage's ground
        ''' surface. First it asks DredgeScenarioStageZero about the fixed reference entry; if that
        ''' reports True, nothing is changed. Soil picks the side and field. myWall serves both as
        ''' the second Water index and as the Stages index.
        ''' </summary>
        Public Sub SetWaterLevelsIfNotDredge(ByRef section As SummaryTableBuilder.DesignSection, ByRef myWall As Integer, ByRef Soil As Integer)
            If DredgeScenarioStageZero(section, Soil) Then Return

            Select Case Soil
                Case -1
                    ' Case -1 caps Z against the right surface of wall BinaryResources.GetInt(1).
                    ' For example, Z 12 with a lowest surface point of 9.5 becomes 9.5. A Z of 8
                    ' stays 8.
                    If section.Water(BinaryResources.GetInt(1), myWall).Z > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(myWall).RightSurface) Then section.Water(BinaryResources.GetInt(1), myWall).Z = FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(myWall).RightSurface)
                Case 0
                    If section.Water(BinaryResources.GetInt(1), myWall).PrimaryValue > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(myWall).LeftSurface) Then
                        section.Water(BinaryResources.GetInt(1), myWall).PrimaryValue = FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(myWall).LeftSurface)
                        If section.UseRightWall Then
                            ' After case 0 caps PrimaryValue, the capped value is copied to the
                            ' other wall's Z. This keeps the pairing that SetWaterLevel case 0
                            ' sets up. If no cap was needed, the copy is skipped too.
                            section.Water(BinaryResources.GetInt(0), myWall).Z = section.Water(BinaryResources.GetInt(1), myWall).PrimaryValue
                        End If
                    End If
                Case 1
                    ' Case 1 caps the right wall's PrimaryValue against that wall's own left
                    ' surface when UseRightWall is set. Otherwise it caps wall
                    ' BinaryResources.GetInt(1). Soil values other than -1, 0 and 1 change
                    ' nothing.
                    If section.UseRightWall Then
                        If section.Water(BinaryResources.GetInt(0), myWall).PrimaryValue > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(0)).Stages(myWall).LeftSurface) Then section.Water(BinaryResources.GetInt(0), myWall).PrimaryValue = FindMinElevForSurface(section.Walls(BinaryResources.GetInt(0)).Stages(myWall).LeftSurface)
                    Else
                        If section.Water(BinaryResources.GetInt(1), myWall).PrimaryValue > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(myWall).LeftSurface) Then section.Water(BinaryResources.GetInt(1), myWall).PrimaryValue = FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(myWall).LeftSurface)
                    End If
            End Select
        End Sub

        ''' <summary>
        ''' Runs the same comparisons as SetWaterLevelsIfNotDredge, but always on index
        ''' BinaryResources.GetInt(1) for both the water entry and the stage. When the water value
        ''' lies above that surface's lowest point, it returns BinaryResources.GetInt(0) converted
        ''' to Boolean (nonzero converts to True). When no Return is reached, the function ends with
        ''' the Boolean default, False.
        ''' </summary>
        Public Function DredgeScenarioStageZero(ByRef section As SummaryTableBuilder.DesignSection, ByRef Soil As Integer) As Boolean
            Select Case Soil
                Case -1
                    If section.Water(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).Z > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).RightSurface) Then
                        Return BinaryResources.GetInt(0)
                    End If
                Case 0
                    If section.Water(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).PrimaryValue > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).LeftSurface) Then
                        Return BinaryResources.GetInt(0)
                    End If

                ' Case Else takes every Soil value other than -1 and 0. That is a wider set than
                ' case 1 in SetWaterLevelsIfNotDredge, which ignores other values.
                Case Else
                    If section.UseRightWall Then
                        If section.Water(BinaryResources.GetInt(0), BinaryResources.GetInt(1)).PrimaryValue > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(0)).Stages(BinaryResources.GetInt(1)).LeftSurface) Then Return BinaryResources.GetInt(0)
                    Else
                        If section.Water(BinaryResources.GetInt(1), BinaryResources.GetInt(1)).PrimaryValue > FindMinElevForSurface(section.Walls(BinaryResources.GetInt(1)).Stages(BinaryResources.GetInt(1)).LeftSurface) Then Return BinaryResources.GetInt(0)
                    End If
            End Select
        End Function


        ''' <summary>
        ''' Returns the smallest Y among the surface points. The function name acts as the running
        ''' minimum: it is seeded with the point at BinaryResources.GetInt(1), then narrowed with
        ''' Math.Min over the loop range. For example, Y values 5, 3.2 and 4 give 3.2. An empty or
        ''' Nothing array fails at the seeding index.
        ''' </summary>
        Private Function FindMinElevForSurface(ByRef points() As GraphDrawing2.DataPoint) As Double
            FindMinElevForSurface = points(BinaryResources.GetInt(1)).Y
            For i = BinaryResources.GetInt(0) To points.GetUpperBound(BinaryResources.GetInt(1))
                FindMinElevForSurface = Math.Min(FindMinElevForSurface, points(i).Y)
            Next
        End Function
        ''' <summary>
        ''' Routes an edit request by its support codes. Code 861 opens the soil dialog and code
        ''' 2081 opens the layer dialog. Any other code takes the support path, which works out a
        ''' side and a list position and then builds FRM_ModSupport. Only a True HasChanged leads to
        ''' ResetCalculatedDesignSection at the end.
        ''' </summary>
        Public Sub HandleEditItem(ByRef SR As VoiceCommands.ReasonData, ByRef myh() As SummaryTableBuilder.DesignSection, ByRef myWall As Integer, ByRef myStage As Integer)
            ' Both flags start False. In the code shown, the only place that can set HasChanged is
            ' the FRM_ModSupport constructor, which receives it.
            Dim HasChanged As Boolean
            Dim layerChanged As Boolean
            If SR.HasEditableItem() Then
                If SR.SupportCodes.Contains(BinaryResources.GetInt(861)) Then
                    Dim mySoil As New HelixPile.SoilData(myWall, BinaryResources.GetInt(0), BinaryResources.GetInt(1))
                    mySoil.ShowDialog()
                ElseIf SR.SupportCodes.Contains(BinaryResources.GetInt(2081)) Then
                    Dim myproperty As New HelixPile.LayerData(myh(myWall).BoringIndex, myWall, layerChanged, BinaryResources.GetInt(0))
                    myproperty.ShowDialog()
                    If myproperty.GetVals Then
                        ' The 3D model is refreshed only when the layer dialog reports values
                        ' through GetVals. Closing it without values leaves the 3D model as it
                        ' was.
                        CountryLookup.Project3D.update3DFEM(BinaryResources.GetInt(22))
                    End If
                Else
                    ' edit support

                    Dim mySide As Integer = -1
                    ' Code 377 is tested after code 829, so if both are present mySide takes the
                    ' value set for 377. If neither is present, mySide stays -1 until it is
                    ' clamped below.
                    If SR.SupportCodes.Contains(BinaryResources.GetInt(829)) Then mySide = BinaryResources.GetInt(0)
                    If SR.SupportCodes.Contains(BinaryResources.GetInt(377)) Then mySide = BinaryResources.GetInt(1)

                    Dim supportType As Integer = -1
                    supportType = SR.ReturnSupportType
                    Dim coordList As New List(Of Integer)
                    Dim myPileList As List(Of Integer) = SR.ReturnEditableItemList
                    Dim storedIndex As Integer = -1


                    If supportType >= BinaryResources.GetInt(1) Then
                        ' A wall with no supports jumps straight to l0. That skips the HasChanged
                        ' check at the end of the Sub.
                        If myh(myWall).Supports2.Count = 0 Then GoTo l0
                        Dim correctIndex As Integer = -1
                        ' The requested position comes from the second flag slot, offset by
                        ' BinaryResources.GetInt(0). With too few flags, correctIndex stays -1,
                        ' and the range test below then leaves no support selected.
                        If SR.Flags.Count > BinaryResources.GetInt(1) Then correctIndex = SR.Flags(BinaryResources.GetInt(1)) - BinaryResources.GetInt(0)
                        Dim myList As New List(Of Integer)
                        If SR.HasSide Then
                            If SR.SupportCodes.Contains(BinaryResources.GetInt(1)) Then mySide = BinaryResources.GetInt(1)
                            If SR.SupportCodes.Contains(BinaryResources.GetInt(0)) Then mySide = BinaryResources.GetInt(0)
                        End If


                        ' Max runs first and Min second, so the side ends within the lower bound
                        ' and the support count. If the count bound is lower than the floor, the
                        ' count bound wins. For example, a mySide of -1 is raised to
                        ' BinaryResources.GetInt(1) before the count cap is applied.
                        mySide = Math.Max(BinaryResources.GetInt(1), mySide)
                        mySide = Math.Min(mySide, myh(myWall).Supports2.Count - BinaryResources.GetInt(0))
                        ' GenerateOrderedSupportList maps a display position to a support index
                        ' for the chosen side and support type. correctIndex is looked up in this
                        ' list rather than used directly.
                        myList = GenerateOrderedSupportList(myh(myWall), mySide, supportType)

                        Dim storedMapIndex = -1
                        ' The range test keeps the list lookup inside myList. An out-of-range
                        ' position leaves storedMapIndex at -1, so no form is built.
                        If correctIndex >= BinaryResources.GetInt(1) AndAlso correctIndex < myList.Count Then storedMapIndex = myList(correctIndex)
                        If storedMapIndex >= BinaryResources.GetInt(1) Then

                            ' The form is given the mapped support index, the stage, the wall and
                            ' the HasChanged flag.
                            Dim mySupport As New HelixPile.FRM_ModSupport(storedMapIndex, myStage, myWall, HasChanged)
                        End If

                    Else

                        ' For support types below BinaryResources.GetInt(1), the side is clamped
                        ' against the section's wall count instead of the support count used in
                        ' the other branch.
                        If storedIndex < BinaryResources.GetInt(1) Then
                            If mySide >= BinaryResources.GetInt(1) Then
                                If SR.HasSide Then
                                    If SR.SupportCodes.Contains(BinaryResources.GetInt(1)) Then mySide = BinaryResources.GetInt(1)
                                    If SR.SupportCodes.Contains(BinaryResources.GetInt(0)) Then mySide = BinaryResources.GetInt(0)
                                End If

                                mySide = Math.Max(BinaryResources.GetInt(1), mySide)
                                mySide = Math.Min(mySide, myh(myWall).GetNumberOfWalls)
                            End If
                        End If

                    End If
                End If

            End If

            ' Any reported support change clears the calculated results of every section in myh,
            ' not only the one being edited.
            If HasChanged Then
                SummaryTableBuilder.ResetCalculatedDesignSection(myh)
            End If
l0:
        End Sub

        ''' <summary>
        ''' Picks which kind of surcharge to add from the support codes. Code 831 adds a surface
        ''' strip and code 1552 adds a wall load; code 1091 adds nothing. With isAdding, the bitmaps
        ''' for section ih are redrawn and an edit form is built for the newest surcharge, even if
        ''' no branch added one.
        ''' </summary>
        Public Sub HandleAddSurchargeItems(ByRef doc As CountryLookup.ProjectModel, ByRef SR As VoiceCommands.ReasonData, ByRef myh() As SummaryTableBuilder.DesignSection, ByRef ih As Integer, ByRef myStage As Integer, Optional isAdding As Boolean = False)

            If SR.SupportCodes.Contains(BinaryResources.GetInt(831)) Then
                HandleAddSurcharge(SR, myh(ih), myStage, doc)
            ElseIf SR.SupportCodes.Contains(BinaryResources.GetInt(1091)) Then
                'Exit handle here: abandoned for embedded
            ElseIf SR.SupportCodes.Contains(BinaryResources.GetInt(1552)) Then 'wall surcharge
                HandleAddWallSurcharge(SR, myh(ih), myStage)
            End If
            If isAdding Then
                UpdateBitmapsNow(myh, BinaryResources.GetInt(1), ih)
                If isAdding Then
                    ' The index is taken from Surcharges.Count after the add, so it follows the
                    ' entry appended last.
                    Dim newIndex As Integer = myh(ih).Surcharges.Count - BinaryResources.GetInt(0)
                    Dim x As New HelixPile.FRM_EditSurfaceLoad(newIndex, myStage, ih)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Places a default surface strip load next to a wall. Its intensity and offset come from
        ''' unit-dependent defaults, and its placement from DrivingSideBasic. A side result of -1
        ''' puts the strip outward from the wall's X. BinaryResources.GetInt(0) starts it at the
        ''' stage's first left-surface point. The ground elevation at both ends is then read, and
        ''' the strip is stored through AddNewSurfaceSurcharge.
        ''' </summary>
        Public Sub HandleAddSurcharge(ByRef SR As VoiceCommands.ReasonData, ByRef section As SummaryTableBuilder.DesignSection, ByRef myStage As Integer, ByRef DocFile As CountryLookup.ProjectModel)
            Dim myX As Double
            Dim Radius As Double = BinaryResources.GetDouble(111)
            Dim Width As Double = BinaryResources.GetDouble(195)
            Dim Offset As Double = BinaryResources.GetDouble(11)
            If section.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                ' In the other unit system, the intensity scales with the wall's ReferenceValue
                ' and is rounded to BinaryResources.GetInt(1) decimals. Width and Offset switch to
                ' fixed values.
                Radius = System.Math.Round(section.Walls(BinaryResources.GetInt(1)).Parameters.ReferenceValue * BinaryResources.GetDouble(83), BinaryResources.GetInt(1))
                Width = BinaryResources.GetDouble(85)
                Offset = BinaryResources.GetDouble(17)
            End If

            Dim mySide As Integer = BinaryResources.GetInt(1)
            If SR.SupportCodes.Contains(BinaryResources.GetInt(829)) Then mySide = BinaryResources.GetInt(0)
            Dim DrivingSide As Integer = SoilSpringSetup.DrivingSideBasic(section, mySide, myStage)
            Dim X2 As Double
            If mySide = 0 Then
                If DrivingSide = -1 Then
                    ' The strip ends Offset short of the wall and extends Width further out. For
                    ' example, a wall at X 20 with Offset 2 and Width 10 gives myX 18 and X2 8.
                    myX = section.Walls(BinaryResources.GetInt(1)).MyWall.X - Offset
                    X2 = myX - Width
                ElseIf DrivingSide = BinaryResources.GetInt(0) Then
                    ' The strip starts Offset past the first left-surface point and spans Width.
                    ' For example, a point at X 30 with Offset 2 and Width 10 gives X2 32 and myX
                    ' 42. The end is then capped at the right wall's X when that wall is in use.
                    X2 = section.Walls(BinaryResources.GetInt(1)).Stages(myStage).LeftSurface(BinaryResources.GetInt(1)).X + Offset
                    myX = X2 + Width
                    If section.UseRightWall Then
                        myX = Math.Min(myX, section.Walls(BinaryResources.GetInt(0)).MyWall.X)
                    End If
                End If
            ElseIf mySide = BinaryResources.GetInt(0) Then
                If DrivingSide = -1 Then
                    myX = section.Walls(BinaryResources.GetInt(0)).MyWall.X - Offset
                    X2 = myX - Width
                ElseIf DrivingSide = BinaryResources.GetInt(0) Then
                    X2 = section.Walls(BinaryResources.GetInt(0)).Stages(myStage).LeftSurface(BinaryResources.GetInt(1)).X + Offset
                    myX = X2 + Width
                    ' For the right-hand side, the strip's far end is capped at the project's
                    ' Right limit instead of a wall.
                    myX = Math.Min(myX, section.ProjectInfo.Right)

                End If
            End If

            ' If mySide or DrivingSide matches none of the branches, both ends keep the Double
            ' default of 0. The elevations are then read at X 0.
            Dim y1 As Double = SurfaceCalculations.Y_SurfaceGeneral(myStage, X2, section, DocFile)
            Dim y2 As Double = SurfaceCalculations.Y_SurfaceGeneral(myStage, myX, section, DocFile)
            ' Radius goes in as rad and becomes the qZ intensities. BinaryResources.GetDouble(8)
            ' goes in as Width and becomes the qX intensities. The local Width only set the
            ' strip's horizontal extent.
            AddNewSurfaceSurcharge(section.Surcharges, X2, y1, myX, y2, Radius, BinaryResources.GetDouble(8), section, myStage)
        End Sub


        Public Sub AddNewSurfaceSurchargeWithForm(ByRef myh() As SummaryTableBuilder.DesignSection, ByVal it As Integer, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal rad As Double, ByVal Width As Double, ByRef myStage As Integer, Optional ByVal isAdding As Boolean = False)
            ' Adds the strip to section it. The bitmaps are redrawn before any edit form is built,
            ' and the form targets the entry just appended.
            AddNewSurfaceSurcharge(myh(it).Surcharges, x1, y1, x2, y2, rad, Width, myh(it), myStage)
            UpdateBitmapsNow(myh, BinaryResources.GetInt(1), it)
            If isAdding Then
                Dim newIndex As Integer = myh(it).Surcharges.Count - BinaryResources.GetInt(0)
                Dim x As New HelixPile.FRM_EditSurfaceLoad(newIndex, myStage, it)
            End If
        End Sub
        ''' <summary>
        ''' Appends one surface strip surcharge and names it with its list index. The ends are
        ''' sorted so X1 is never greater than X2. IsEnabled takes a value that depends on which
        ''' side of wall BinaryResources.GetInt(1) the strip starts. Each stage gets the same
        ''' intensities. AdjustSurfaceSurcharge runs per stage, and ActivateSurcharge runs last from
        ''' myStage.
        ''' </summary>
        Public Sub AddNewSurfaceSurcharge(ByRef surcharges As List(Of SurchargeCalculations.Surcharge), X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, rad As Double, Width As Double, ByRef it As SummaryTableBuilder.DesignSection, ByRef myStage As Integer)
            ' Nstages is refreshed from GetNumberOfStages before use. This keeps the stage array
            ' and the loop bound matched to the current stage count.
            it.Nstages = it.GetNumberOfStages

            Dim X As Integer
            Dim myCount As Integer = it.Nstages
            surcharges.Add(New SurchargeCalculations.Surcharge())
            Dim mysur As Integer = surcharges.Count - BinaryResources.GetInt(0)
            surcharges(mysur).Name = CStr(mysur)

            ' Swapping makes X1 the left end. For example, ends given as 40 and 30 are stored as
            ' X1 30 and X2 40.
            If X1 > X2 Then
                Dim tmpx As Double = X2
                X2 = X1
                X1 = tmpx
            End If

            surcharges(mysur).X1 = X1
            surcharges(mysur).X2 = X2

            If X1 <= it.Walls(BinaryResources.GetInt(1)).MyWall.X Then
                surcharges(mysur).IsEnabled = BinaryResources.GetInt(0)
            Else
                surcharges(mysur).IsEnabled = BinaryResources.GetInt(1)
            End If

            surcharges(mysur).IsSurface = BinaryResources.GetInt(0)
            surcharges(mysur).IsElastic = BinaryResources.GetInt(0)
            surcharges(mysur).IsOnWall = BinaryResources.GetInt(1)
            surcharges(mysur).KeepBehindWall = BinaryResources.GetInt(1)
            If surcharges(mysur).IsEnabled Then
                ' TopElevation holds a horizontal distance from wall BinaryResources.GetInt(1). X2
                ' is used when the flag converts to True, X1 otherwise. For example, a wall at 20
                ' with a strip from 25 to 35 gives 15 or 5.
                surcharges(mysur).TopElevation = Math.Abs(it.Walls(BinaryResources.GetInt(1)).MyWall.X - X2)
            Else
                surcharges(mysur).TopElevation = Math.Abs(it.Walls(BinaryResources.GetInt(1)).MyWall.X - X1)
            End If
            ' The stages are resized to myCount before the loop. The loop then writes from index
            ' BinaryResources.GetInt(1) up to myCount, so the array must reach index myCount.
            surcharges(mysur).RedimPreserveStages(myCount)
            For X = BinaryResources.GetInt(1) To myCount

                surcharges(mysur).Stages(X).qX1 = Width
                surcharges(mysur).Stages(X).qX2 = Width
                surcharges(mysur).Stages(X).qZ1 = rad
                surcharges(mysur).Stages(X).qZ2 = rad
                surcharges(mysur).SetActive(X, BinaryResources.GetInt(1))
                ' The adjustment runs inside the loop. It therefore runs once for each stage, on
                ' the whole surcharge, after that stage's values are set.
                SummaryTableBuilder.AdjustSurfaceSurcharge(surcharges(mysur), it)
            Next X

            ' Activation comes after every stage has its values. It starts from myStage across
            ' myCount stages.
            SummaryTableBuilder.ActivateSurcharge(surcharges(mysur), BinaryResources.GetInt(0), myStage, myCount)
        End Sub

        ''' <summary>
        ''' Adds a default load band on the face of the chosen wall. The band starts at the wall's
        ''' active top H1 for this stage and runs down by Offset to H2. A band from H2 to H3 is
        ''' added only when IsUniQuad is True. When DrivingSideBasic returns
        ''' BinaryResources.GetInt(0), X moves to the first surface point plus Length and both
        ''' intensities are scaled by BinaryResources.GetDouble(3).
        ''' </summary>
        Public Sub HandleAddWallSurcharge(ByRef SR As VoiceCommands.ReasonData, ByRef section As SummaryTableBuilder.DesignSection, ByRef myStage As Integer)
            Dim myX As Double
            Dim Radius As Double = BinaryResources.GetDouble(709)
            Dim Width As Double = BinaryResources.GetDouble(16)
            Dim Offset As Double = BinaryResources.GetDouble(85)
            Dim IsUniQuad As Boolean = BinaryResources.GetInt(0)
            Dim Length As Double = BinaryResources.GetDouble(11)
            If section.ProjectInfo.UnitSystem > BinaryResources.GetInt(0) Then
                ' In the other unit system, both intensities scale with the wall's ReferenceValue
                ' and are rounded to BinaryResources.GetInt(1) decimals. The band height Offset
                ' takes a fixed value.
                Radius = System.Math.Round(section.Walls(BinaryResources.GetInt(1)).Parameters.ReferenceValue * BinaryResources.GetDouble(102), BinaryResources.GetInt(1))
                Width = System.Math.Round(section.Walls(BinaryResources.GetInt(1)).Parameters.ReferenceValue * BinaryResources.GetDouble(17), BinaryResources.GetInt(1))
                Offset = BinaryResources.GetDouble(315)
            End If


            Dim mySide As Integer = BinaryResources.GetInt(1)
            If SR.SupportCodes.Contains(BinaryResources.GetInt(829)) Then mySide = BinaryResources.GetInt(0)
            Dim DrivingSide As Integer = SoilSpringSetup.DrivingSideBasic(section, mySide, myStage) 'Typically use the driving side basic to set surc.offset side,qx....

            Dim H1 As Double = section.ReturnActiveWallTop(section.MyWall(mySide), myStage, mySide, BinaryResources.GetInt(0))
            ' The bands are stacked downwards from the wall top. For example, H1 10 with Offset
            ' 1.5 gives H2 8.5 and H3 7.
            Dim H2 As Double = H1 - Offset

            Dim H3 As Double = H2 - Offset

            If mySide = 0 Then
                If DrivingSide = -1 Then
                    myX = section.Walls(BinaryResources.GetInt(1)).MyWall.X
                ElseIf DrivingSide = BinaryResources.GetInt(0) Then
                    myX = section.Walls(BinaryResources.GetInt(1)).Stages(myStage).LeftSurface(BinaryResources.GetInt(1)).X + Length
                    Radius *= BinaryResources.GetDouble(3)
                    Width *= BinaryResources.GetDouble(3)
                End If
            ElseIf mySide = BinaryResources.GetInt(0) Then
                If DrivingSide = -1 Then
                    myX = section.Walls(BinaryResources.GetInt(0)).MyWall.X
                ElseIf DrivingSide = BinaryResources.GetInt(0) Then
                    myX = section.Walls(BinaryResources.GetInt(0)).Stages(myStage).LeftSurface(BinaryResources.GetInt(1)).X + Length
                    Radius *= BinaryResources.GetDouble(3)
                    Width *= BinaryResources.GetDouble(3)
                End If
            End If

            ' In this call BinaryResources.GetDouble(8) goes in as rad, which feeds qZ, and Radius
            ' goes in as Width, which feeds qX. So Radius is the horizontal intensity of the band.
            AddNewWallSurcharge(section, myStage, myX, H1, myX, H2, BinaryResources.GetDouble(8), Radius, mySide)

            If IsUniQuad Then AddNewWallSurcharge(section, myStage, myX, H2, myX, H3, BinaryResources.GetDouble(8), Width, mySide)

        End Sub

        Public Sub AddNewWallSurchargeWithForm(ByRef myh() As SummaryTableBuilder.DesignSection, ByVal it As Integer, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal rad As Double, ByVal Width As Double, ByRef myStage As Integer, ByRef mySide As Integer, Optional ByVal isAdding As Boolean = False)
            ' Adds the wall band to section it. The bitmaps are redrawn before any edit form is
            ' built, and the form's index follows the last surcharge.
            AddNewWallSurcharge(myh(it), myStage, X1, Y1, X2, Y2, rad, Width, mySide)
            UpdateBitmapsNow(myh, BinaryResources.GetInt(1), it)
            If isAdding Then
                Dim newIndex As Integer = myh(it).Surcharges.Count - BinaryResources.GetInt(0)
                Dim x As New HelixPile.FRM_EditSurfaceLoad(newIndex, myStage, it)
            End If
        End Sub
        Public Sub AddNewWallSurcharge(ByRef it As SummaryTableBuilder.DesignSection, ByRef myStage As Integer, X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, rad As Double, Width As Double, ByVal mySide As Integer)
            ' Forwards to the list overload. mySide is passed in the position named myWall, so it
            ' ends up stored as the surcharge's WallIndex.
            AddNewWallSurcharge(it.Surcharges, X1, Y1, X2, Y2, rad, Width, it, myStage, mySide)

        End Sub

        ''' <summary>
        ''' Appends one wall surcharge named by its index. The elevations are sorted so Y1 is the
        ''' upper one. The surcharge stores the wall index and fixed flags, and every stage gets the
        ''' same Z range and intensities. Unlike the surface version, it does not call
        ''' AdjustSurfaceSurcharge before activating from myStage.
        ''' </summary>
        Public Sub AddNewWallSurcharge(ByRef surcharges As List(Of SurchargeCalculations.Surcharge), X1 As Double, Y1 As Double, X2 As Double, Y2 As Double, rad As Double, Width As Double, ByRef it As SummaryTableBuilder.DesignSection, ByRef myStage As Integer, ByRef myWall As Integer)

            it.Nstages = it.GetNumberOfStages

            Dim myCount As Integer = it.Nstages
            Dim X As Integer
            surcharges.Add(New SurchargeCalculations.Surcharge())
            Dim mysur As Integer = surcharges.Count - BinaryResources.GetInt(0)
            surcharges(mysur).Name = CStr(mysur)

            ' The swap makes Y1 the higher elevation. For example, 5 and 9 become Y1 9 and Y2 5.
            ' Equal values swap with no effect.
            If Y1 <= Y2 Then
                Dim tmpy As Double = Y2
                Y2 = Y1
                Y1 = tmpy
            End If

            surcharges(mysur).WallIndex = myWall
            surcharges(mysur).X1 = X1
            surcharges(mysur).X2 = X2
            surcharges(mysur).IsEnabled = BinaryResources.GetInt(0)
            surcharges(mysur).IsSurface = BinaryResources.GetInt(1)
            surcharges(mysur).IsElastic = BinaryResources.GetInt(0)
            surcharges(mysur).IsOnWall = BinaryResources.GetInt(0)
            surcharges(mysur).KeepBehindWall = BinaryResources.GetInt(1)
            If surcharges(mysur).IsEnabled Then
                surcharges(mysur).TopElevation = Math.Abs(it.Walls(BinaryResources.GetInt(1)).MyWall.X - X2)
            Else
                surcharges(mysur).TopElevation = Math.Abs(it.Walls(BinaryResources.GetInt(1)).MyWall.X - X1)

            End If
            surcharges(mysur).RedimPreserveStages(myCount)
            ' Every stage from BinaryResources.GetInt(1) to myCount gets the same Z1/Z2 band and
            ' the same qX/qZ values. Only the activation below varies by stage.
            For X = BinaryResources.GetInt(1) To myCount

                surcharges(mysur).Stages(X).Z1 = Y1
                surcharges(mysur).Stages(X).Z2 = Y2
                surcharges(mysur).Stages(X).qX1 = Width
                surcharges(mysur).Stages(X).qX2 = Width
                surcharges(mysur).Stages(X).qZ1 = rad
                surcharges(mysur).Stages(X).qZ2 = rad
                surcharges(mysur).SetActive(X, BinaryResources.GetInt(1))

            Next X

            SummaryTableBuilder.ActivateSurcharge(surcharges(mysur), BinaryResources.GetInt(0), myStage, myCount)

        End Sub

        Public Sub AddNewTrainSurchargeWithForm(ByRef doc As CountryLookup.ProjectModel, ByRef myh() As SummaryTableBuilder.DesignSection, ByVal ih As Integer, ByVal X1 As Double, ByRef myStage As Integer, Optional ByVal isAdding As Boolean = False)

            ' The train is added to the parent section found by GetMyDSparent, but the redraw uses
            ' the original index ih. The embankment points and link checks then run on the parent.
            Dim iRef As Integer = MOD_DesignSection.GetMyDSparent(myh, ih)
            AddNewTrainLoad(myh(iRef), myStage, X1, doc)
            UpdateBitmapsNow(myh, BinaryResources.GetInt(1), ih)
            If isAdding Then
                Dim newIndex As Integer = myh(iRef).Trains.Count - BinaryResources.GetInt(0)

            End If
            ' The index follows the train appended last by AddNewTrainLoad. Its embankment base
            ' points are then set for all stages before ExamineAllLinks runs.
            Dim newInd As Integer = myh(iRef).Trains.Count - BinaryResources.GetInt(0)
            myh(iRef).Trains(newInd).SetEmbankmentBasePTSallStages(myh(iRef), doc)
            SummaryTableBuilder.ExamineAllLinks(iRef, myh)
        End Sub
        ''' <summary>
        ''' Adds a default double-track train load centred at X1. The project first gets a default
        ''' TrainSection if it has none. The load's elevation is the ground surface at X1 plus a
        ''' unit-dependent offset. Stages are sized to the section, activation starts at myStage,
        ''' and every track takes the first train section's TAG.
        ''' </summary>
        Public Sub AddNewTrainLoad(ByRef it As SummaryTableBuilder.DesignSection, ByRef myStage As Integer, ByRef X1 As Double, ByRef doc As CountryLookup.ProjectModel)

            ' Creating a section when the list is empty means the TAG lookup at index
            ' BinaryResources.GetInt(1) below always finds an entry.
            If doc.TrainSections.Count = 0 Then
                Dim mysc As New RailwayModel.TrainSection(BinaryResources.GetInt(1))
                mysc.SetUSstandard(it.ProjectInfo.UnitSystem)
                mysc.TAG = ""
                doc.TrainSections.Add(mysc)
            End If
            Dim newTrain As New RailwayModel.TrackConfiguration
            newTrain.HasEmbankment = BinaryResources.GetInt(0)
            Dim acth As Double = BinaryResources.GetDouble(43)
            If doc.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then acth = BinaryResources.GetDouble(247)
            ' For example, a surface elevation of 12 at X1 with an offset of 0.5 gives a track
            ' Elevation of 12.5.
            Dim y As Double = SurfaceCalculations.Y_SurfaceGeneral(myStage, X1, it, doc) + acth

            newTrain.Elevation = y
            newTrain.HasEmbankment = BinaryResources.GetInt(0)
            newTrain.SetDefatultDoubleTrackWithEmbankment(it.ProjectInfo)
            Dim myCount As Integer = it.GetNumberOfStages
            ' Stages are sized to the section's stage count before ActivateFrom(myStage) sets
            ' which stages carry the load.
            newTrain.SetNumberOfStages(myCount, BinaryResources.GetInt(1))
            newTrain.ActivateFrom(myStage)
            newTrain.CenterX = X1
            For k = BinaryResources.GetInt(1) To newTrain.Trains.Count - BinaryResources.GetInt(0)
                newTrain.Trains(k).TagName = doc.TrainSections(BinaryResources.GetInt(1)).TAG
            Next
            it.Trains.Add(newTrain)

        End Sub
        ''' <summary>
        ''' Unlike the first overload, NT symmetrical tracks are laid out through
        ''' SetTracksForNumberTracksSymmetrical. The elevation offset comes from
        ''' BinaryResources.GetDouble(8) in both unit systems. The remaining steps are the same.
        ''' </summary>
        Public Sub AddNewTrainLoad(ByRef it As SummaryTableBuilder.DesignSection, ByRef myStage As Integer, ByRef X1 As Double, ByRef doc As CountryLookup.ProjectModel, ByRef d As Double, ByRef NT As Integer)

            If doc.TrainSections.Count = 0 Then
                Dim mysc As New RailwayModel.TrainSection(BinaryResources.GetInt(1))
                mysc.SetUSstandard(it.ProjectInfo.UnitSystem)
                mysc.TAG = ""
                doc.TrainSections.Add(mysc)
            End If
            Dim newTrain As New RailwayModel.TrackConfiguration
            newTrain.HasEmbankment = BinaryResources.GetInt(1)
            Dim acth As Double = BinaryResources.GetDouble(8)
            If doc.GeneralInfo.UnitSystem > BinaryResources.GetInt(0) Then acth = BinaryResources.GetDouble(8)
            Dim y As Double = SurfaceCalculations.Y_SurfaceGeneral(myStage, X1, it, doc) + acth

            newTrain.Elevation = y
            newTrain.HasEmbankment = BinaryResources.GetInt(0)
            newTrain.SetTracksForNumberTracksSymmetrical(it.ProjectInfo, NT)
            Dim myCount As Integer = it.GetNumberOfStages
            newTrain.SetNumberOfStages(myCount, BinaryResources.GetInt(1))

            newTrain.ActivateFrom(myStage)
            newTrain.CenterX = X1
            For k = BinaryResources.GetInt(1) To newTrain.Trains.Count - BinaryResources.GetInt(0)
                newTrain.Trains(k).TagName = doc.TrainSections(BinaryResources.GetInt(1)).TAG
            Next
            it.Trains.Add(newTrain)

        End Sub


        ''' <summary>
        ''' Appends one stone column with unit defaults. Its top is at acttop and its centre at X,
        ''' and its zone is active from stage SoilIndex across the section's stages. A single
        ''' StageProperty is added for that stage, with a default OCR and soil index.
        ''' </summary>
        Public Sub AddNewStoneColumn(ByRef mSoil As SummaryTableBuilder.DesignSection, ByRef X As Double, ByRef acttop As Double, ByRef LowerElev As Double, ByRef SoilIndex As Integer, ByVal generatedNew As Boolean)
            Dim nSC As New StoneColumnCalculator.StoneColumn
            nSC.SetDefault(mSoil.ProjectInfo.UnitSystem)
            nSC.CenterX = X
            nSC.CenterY = acttop
            ' Length is acttop minus LowerElev with no check. For example, 10 and 2 give 8, but a
            ' LowerElev above acttop gives a negative length.
            nSC.Length = acttop - LowerElev
            Dim myCount As Integer = mSoil.GetNumberOfStages
            nSC.Zone.ResetActive(myCount)
            nSC.Zone.SetActive(BinaryResources.GetInt(0), SoilIndex, myCount)
            nSC.ResetZonePoints()
            Dim newpy0 As New SoilModel.StageProperty
            ' SoilIndex is used here as a stage number. It matches the stage passed to
            ' Zone.SetActive above.
            newpy0.MyStage = SoilIndex
            newpy0.OCR = BinaryResources.GetDouble(9)
            newpy0.SoilIndex = BinaryResources.GetInt(0)
            nSC.Zone.StageProperties.Add(newpy0)
            mSoil.StoneColumns.Add(nSC)

        End Sub

        ''' <summary>
        ''' Builds a row of identical stone columns. The first sits at the smaller of X and Xend.
        ''' Clones follow every Xoff from one step past it up to the larger value, so the row runs
        ''' the same way whichever end is given first.
        ''' </summary>
        Public Sub AddNewStoneColumnGroup(ByRef mSoil As SummaryTableBuilder.DesignSection, ByRef X As Double, ByRef acttop As Double, ByRef LowerElev As Double, ByRef SoilIndex As Integer, ByVal generatedNew As Boolean, ByRef Xoff As Double, ByRef Xend As Double)
            Dim nSC As New StoneColumnCalculator.StoneColumn
            nSC.SetDefault(mSoil.ProjectInfo.UnitSystem)
            nSC.CenterX = Math.Min(X, Xend)
            nSC.CenterY = acttop
            nSC.Length = acttop - LowerElev
            Dim myCount As Integer = mSoil.GetNumberOfStages
            nSC.Zone.ResetActive(myCount)
            nSC.Zone.SetActive(BinaryResources.GetInt(0), SoilIndex, myCount)
            nSC.ResetZonePoints()
            Dim newpy0 As New SoilModel.StageProperty
            newpy0.MyStage = SoilIndex
            newpy0.OCR = BinaryResources.GetDouble(9)
            newpy0.SoilIndex = BinaryResources.GetInt(0)
            nSC.Zone.StageProperties.Add(newpy0)
            mSoil.StoneColumns.Add(nSC)

            'Now create a group
            Dim myMin As Double = Math.Min(X, Xend) + Xoff
            Dim myMax As Double = Math.Max(X, Xend)
            Dim i As Double = Xoff
            ' For example, X 0, Xend 10 and Xoff 2.5 give the first column at 0 and clones at 2.5,
            ' 5, 7.5 and 10, five columns in all. A spacing that overshoots the far end adds only
            ' the first column.
            For xPos = myMin To myMax Step i
                Dim nStConNew As New StoneColumnCalculator.StoneColumn
                ' Each copy starts as a clone of the first column. Only CenterX is changed, and
                ' ResetZonePoints is then called as it was for the first column.
                nStConNew = nSC.clone
                nStConNew.CenterX = xPos
                nStConNew.ResetZonePoints()
                mSoil.StoneColumns.Add(nStConNew)
            Next

        End Sub
        ''' <summary>
        ''' Continues a row from an earlier column. PreviousSC is cloned, and its position, top,
        ''' length and activity are then overwritten. The row runs from X towards Xend rather than
        ''' from the smaller end, and the first column sits exactly at X.
        ''' </summary>
        Public Sub AddNewStoneColumnGroup(ByRef mSoil As SummaryTableBuilder.DesignSection, ByRef X As Double, ByRef acttop As Double, ByRef LowerElev As Double, ByRef SoilIndex As Integer, ByVal generatedNew As Boolean, ByRef Xoff As Double, ByRef Xend As Double, ByRef PreviousSC As StoneColumnCalculator.StoneColumn)
            Dim nSC As New StoneColumnCalculator.StoneColumn
            nSC.SetDefault(mSoil.ProjectInfo.UnitSystem)
            nSC = PreviousSC.clone
            nSC.CenterX = X
            nSC.CenterY = acttop
            nSC.Length = acttop - LowerElev
            Dim myCount As Integer = mSoil.GetNumberOfStages
            nSC.Zone.ResetActive(myCount)
            nSC.Zone.SetActive(BinaryResources.GetInt(0), SoilIndex, myCount)
            nSC.ResetZonePoints()
            Dim newpy0 As New SoilModel.StageProperty
            newpy0.MyStage = SoilIndex
            newpy0.OCR = BinaryResources.GetDouble(9)
            newpy0.SoilIndex = BinaryResources.GetInt(0)
            ' The new StageProperty takes its soil index from PreviousSC's entry at
            ' BinaryResources.GetInt(1) when it has more than that many entries. Otherwise it
            ' keeps the default.
            If PreviousSC.Zone.StageProperties.Count > BinaryResources.GetInt(1) Then newpy0.SoilIndex = PreviousSC.Zone.StageProperties(BinaryResources.GetInt(1)).SoilIndex
            nSC.Zone.StageProperties.Add(newpy0)
            mSoil.StoneColumns.Add(nSC)

            'Now create a group
            Dim i As Double = Xoff
            ' When Xend lies left of X, the step is multiplied by BinaryResources.GetDouble(3)
            ' before the loop. The loop then runs from one step past X to Xend.
            If Xend < X Then i *= BinaryResources.GetDouble(3)
            Dim myMin As Double = X + i
            Dim myMax As Double = Xend
            For xPos = myMin To myMax Step i
                Dim nStConNew As New StoneColumnCalculator.StoneColumn
                ' Copies are cloned from the new column rather than from PreviousSC. They
                ' therefore carry the top, length and stage property set just above.
                nStConNew = nSC.clone
                nStConNew.CenterX = xPos
                nStConNew.ResetZonePoints()
                mSoil.StoneColumns.Add(nStConNew)
            Next
        End Sub

    End Class

End Module
