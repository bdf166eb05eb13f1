Imports System.Math

Partial Friend Module SummaryTableBuilder

    ' WallData.Type of the segmental block retaining wall (25: the type whose weight
    ' Calc_RT_Wall_SelfW takes from its Blocks).
    Private Enum RTwall
        ''' <summary>
        ''' PassRTwallTypeFromSections compares a wall's WallDataItems Type with this value, and
        ''' copies the per-block ShearKeyCap and PHI only when they are equal.
        ''' </summary>
        PointLoad = 25
    End Enum

    ' Support.StrutSectionType codes: 0 the steel sections (Corners), 1 the Hangers, 2 the timber
    ' sections (Stiffeners, the TimberSection list that DrawStrut and DrawRaker take).
    Private Enum GeneralTypes
        ''' <summary>
        ''' UsesTimberMaterials compares Support.StrutSectionType with this value, and only for
        ''' Rangerlok and Pans supports.
        ''' </summary>
        Timber = 2
    End Enum
    ' Wall.WallType of the timber sheet pile wall (10, as the wall design module numbers it).
    Private Enum SheetPileWallType
        ''' <summary>
        ''' UsesTimberMaterials compares the WallType of each non-RT wall's base wall with this
        ''' value.
        ''' </summary>
        GU_Wall = 10
    End Enum

    Partial Public Class DesignSection




        ''' <summary>
        ''' ToRadians converts it before the projection and rotation methods below use it, and those
        ''' methods turn about wall 0's X,Y point. FootingIsApplicableToDS passes it to IsWithinZone
        ''' without converting it.
        ''' </summary>
        Public AngleFromY As Double ' The angle that this project deviates from the default positive Y axis.






        ''' <summary>
        ''' Each of the three CPT side-friction methods that no stage uses gets one new stage
        ''' appended, in the order XML, All-Soil-Types, ASInBorough. When every stage already uses
        ''' the same method, two stages are added. A second call adds nothing, because each method
        ''' is then present in some stage.
        ''' </summary>
        Public Sub AddStagesForCPTmethods()
            Dim NumOfStages As Int32 = GetNumberOfStages()
            Dim XmlInProject As Boolean
            XmlInProject = False
            Dim UniversalInProject As Boolean
            UniversalInProject = False
            Dim ASInBoroughProject As Boolean
            ASInBoroughProject = False
            ' GetNumberOfStages gives the highest stage index, not a count, so the loop bound is
            ' inclusive.
            For i As Int32 = 0 To NumOfStages
                Dim testStage As StageListHelpers.StageSettings

                testStage = Stages(i)

                If testStage.GeneralInfo.CPT_fsSideMethod = StagePlanning.CPT_sidefriction_method.XML_CoDe_Approved_method Then
                    XmlInProject = True
                End If

                If testStage.GeneralInfo.CPT_fsSideMethod = StagePlanning.CPT_sidefriction_method.Universal_All_Soil_Types Then
                    UniversalInProject = True
                End If

                If testStage.GeneralInfo.CPT_fsSideMethod = StagePlanning.CPT_sidefriction_method.ASInBoroughApproved Then
                    ASInBoroughProject = True
                End If
            Next i

            ' The flag is False only when no stage from 0 to the old upper index uses the method.
            If XmlInProject = False Then
                ' The new stage goes at the next index, and NumOfStages is raised at once so that
                ' later appends land after it and the Stages(NumOfStages) lines below address it.
                AddStage(Stages, NumOfStages + 1)
                NumOfStages = NumOfStages + 1
                ' The prefix is put in front of whatever Name the stage received from AddStage.
                Stages(NumOfStages).Name = "XML_Proposed-" + Stages(NumOfStages).Name
                Stages(NumOfStages).GeneralInfo.CPT_fsSideMethod = StagePlanning.CPT_sidefriction_method.XML_CoDe_Approved_method
                Stages(NumOfStages).GeneralInfo.CPT_TipMethod = StagePlanning.CPT_sidefriction_method.XML_CoDe_Approved_method
                ' Every added stage gets the same tip settings: the nMinus10 search over all
                ' stresses and a geometric average.
                Stages(NumOfStages).GeneralInfo.CPT_TipSearchMethod = StagePlanning.CPT_search_method.nMinus10_Times_All_Stresses
                Stages(NumOfStages).GeneralInfo.CPT_TipUseGeometricAverage = True
            End If

            If UniversalInProject = False Then
                AddStage(Stages, NumOfStages + 1)
                NumOfStages = NumOfStages + 1
                Stages(NumOfStages).Name = "All-Soil-Types-" + Stages(NumOfStages).Name
                Stages(NumOfStages).GeneralInfo.CPT_fsSideMethod = StagePlanning.CPT_sidefriction_method.Universal_All_Soil_Types
                Stages(NumOfStages).GeneralInfo.CPT_TipMethod = StagePlanning.CPT_sidefriction_method.Universal_All_Soil_Types
                Stages(NumOfStages).GeneralInfo.CPT_TipSearchMethod = StagePlanning.CPT_search_method.nMinus10_Times_All_Stresses
                Stages(NumOfStages).GeneralInfo.CPT_TipUseGeometricAverage = True
            End If

            If ASInBoroughProject = False Then
                AddStage(Stages, NumOfStages + 1)
                NumOfStages = NumOfStages + 1
                Stages(NumOfStages).Name = "ASInBorough-Proposed-" + Stages(NumOfStages).Name
                Stages(NumOfStages).GeneralInfo.CPT_fsSideMethod = StagePlanning.CPT_sidefriction_method.ASInBoroughApproved
                Stages(NumOfStages).GeneralInfo.CPT_TipMethod = StagePlanning.CPT_sidefriction_method.ASInBoroughApproved
                Stages(NumOfStages).GeneralInfo.CPT_TipSearchMethod = StagePlanning.CPT_search_method.nMinus10_Times_All_Stresses
                Stages(NumOfStages).GeneralInfo.CPT_TipUseGeometricAverage = True
            End If

        End Sub


        ''' <summary>
        ''' The load is appended at the end of LineLoads and its Name is its list index. For
        ''' example, with 3 loads already present it is index 3 with Name 3. x is stored as
        ''' XPosition and y as the vertical position for every stage.
        ''' </summary>
        Public Sub AddNewWallLineLoad(ByVal x As Double, ByVal y As Double, ByVal Pz As Double, ByVal Px As Double, ByVal WallInd As Int32)
            Dim NumOfStages As Int32 = GetNumberOfStages()
            Dim i As Int32
            Dim ind As Int32
            LineLoads.Add(New Global.HelixPile.LineLoads.LineLoad)
            ind = LineLoads.Count - 1
            ' The element just added is replaced by another new LineLoad, so the fields below
            ' start from a fresh object.
            LineLoads(ind) = New Global.HelixPile.LineLoads.LineLoad
            LineLoads(ind).Name = ind
            LineLoads(ind).XPosition = x
            LineLoads(ind).IsSurface = False
            LineLoads(ind).IsElastic = True
            LineLoads(ind).IsOnWall = True
            LineLoads(ind).KeepBehindWall = False
            ' Each per-stage array gets NumOfStages + 1 entries, one for each stage index from 0
            ' to NumOfStages.
            ReDim LineLoads(ind).IsActive(NumOfStages)
            ReDim Preserve LineLoads(ind).ZPositions(NumOfStages)
            ReDim Preserve LineLoads(ind).PxLoads(NumOfStages)
            ReDim Preserve LineLoads(ind).PzLoads(NumOfStages)
            For i = 0 To NumOfStages
                LineLoads(ind).PxLoads(i) = Px
                LineLoads(ind).PzLoads(i) = Pz
                ' Every stage starts inactive. ActivateLineLoad below then decides which stages
                ' are active for wall WallInd.
                LineLoads(ind).IsActive(i) = False
                LineLoads(ind).ZPositions(i) = y
            Next i
            SummaryTableBuilder.ActivateLineLoad(LineLoads(ind), True, WallInd, NumOfStages)

        End Sub

        ''' <summary>
        ''' Returns the wall indexes ordered from the highest effective top to the lowest. Each wall
        ''' is judged at the first stage in which it is active.
        ''' </summary>
        Public Function WallListFromTopToLowEL() As List(Of Int32)
            WallListFromTopToLowEL = New List(Of Int32)
            Dim NumOfWalls As Int32 = GetNumberOfWalls()
            Dim WallStageInd() As Integer
            ReDim WallStageInd(NumOfWalls)
            Dim WallEL() As Double
            ReDim WallEL(NumOfWalls)
            Dim WallTop() As Double
            ReDim WallTop(NumOfWalls)
            Dim WallInd As Integer
            For WallInd = 0 To NumOfWalls
                WallListFromTopToLowEL.Add(WallInd)
                WallStageInd(WallInd) = FirstStageWallActive(WallInd)
                WallEL(WallInd) = Me.GetGroundLevel(WallInd, WallStageInd(WallInd))
                WallTop(WallInd) = ReturnActiveWallTop(Walls(WallInd).MyWall, WallStageInd(WallInd), WallInd, False)
                ' The effective top is the lower of the ground level and the active wall top, so
                ' wall standing above ground does not raise a wall's rank.
                WallTop(WallInd) = Math.Min(WallEL(WallInd), WallTop(WallInd))
            Next

            ' Now sort the list
            If NumOfWalls > 0 Then
                ' This exchange sort swaps WallTop and the index list together, so they stay
                ' paired. For example, tops {2, 5, 3} end as {5, 3, 2} with indexes {1, 2, 0}.
                ' Equal tops are not swapped.
                For i As Integer = 0 To NumOfWalls - 1
                    For w As Integer = i + 1 To NumOfWalls
                        If WallTop(i) < WallTop(w) Then
                            SwapValues(WallTop(i), WallTop(w))
                            SwapValues(WallListFromTopToLowEL.Item(i), WallListFromTopToLowEL.Item(w))
                        End If
                    Next
                Next
            End If

        End Function

        ''' <summary>
        ''' For every wall, geometry and section spacing are copied into its Settings solver first,
        ''' and then the per-stage active flags.
        ''' </summary>
        Public Sub PassWallInstanceToResultsAllWalls(ByRef MyResults As CountryLookup.ProjectModel)
            Dim NumOfWalls As Integer = GetNumberOfWalls()
            For i As Integer = 0 To NumOfWalls
                PassWallInstanceDataToWallResults(Walls(i).MyWall, GetWallSection(i, MyResults), Walls(i).Settings)
                PassBaseWallActiveToWallResults(Walls(i).Stages, Walls(i).Settings)
            Next
        End Sub

        ''' <summary>
        ''' Results is ByRef, so when it is Nothing the solver created on the next line replaces the
        ''' caller's reference. Only Top, L, X, Y and the four spacing values are copied.
        ''' </summary>
        Public Sub PassWallInstanceDataToWallResults(ByRef Wall As WallAnalysis.RetainingWall, ByRef Section As WallDesign.Wall, ByRef Results As WallAnalysis.WallSolver)
            If Results Is Nothing Then Results = New WallAnalysis.WallSolver
            Results.RES.Top = Wall.Top
            Results.RES.L = Wall.L
            Results.RES.x = Wall.X
            Results.RES.y = Wall.Y
            Results.Spacing = Section.S
            Results.Spass = Section.Spass
            Results.Sact = Section.Sact
            Results.Swater = Section.Swater
        End Sub


        ''' <summary>
        ''' ActiveFlags is resized to one entry per stage in StageList, keeping its old values. An
        ''' empty list gives an upper bound of -1, which leaves an empty array and skips the loop.
        ''' </summary>
        Public Sub PassBaseWallActiveToWallResults(ByRef StageList As List(Of StageListHelpers.StageSettings), ByRef Results As WallAnalysis.WallSolver)
            Dim NumOfStages As Integer = StageList.Count - 1
            ReDim Preserve Results.ActiveFlags(NumOfStages)
            For i As Integer = 0 To NumOfStages
                Results.ActiveFlags(i) = StageList(i).fa
            Next
        End Sub

        ''' <summary>
        ''' With a single wall (upper index 0) the result is always {0}. Points left of the project
        ''' go to the first wall and points right of it to the last.
        ''' </summary>
        Public Function ListOfWallsAtX(ByRef x As Double, ByRef StageInd As Int32) As List(Of Int32)
            ListOfWallsAtX = New List(Of Int32)
            Dim NumOfWalls As Int32 = GetNumberOfWalls()
            If NumOfWalls = 0 Then
                ListOfWallsAtX.Add(0)
            Else
                If x < ProjectInfo.Left Then
                    ListOfWallsAtX.Add(0)
                    Exit Function
                End If
                If x > ProjectInfo.Right Then
                    ListOfWallsAtX.Add(NumOfWalls)
                    Exit Function
                End If

                For i As Integer = 0 To NumOfWalls
                    ' The bounds are inclusive, so an x on a shared edge or in an overlap returns
                    ' several walls. An x in a gap returns an empty list.
                    If (x >= Walls(i).Stages(StageInd).LeftSurface(0).X = True And x <= Walls(i).Stages(StageInd).GetRightXLimit = True) Then
                        ListOfWallsAtX.Add(i)
                    End If
                Next
            End If
        End Function

        ''' <summary>
        ''' Returns -1 at or left of the last point of the left surface, 1 at or right of the first
        ''' point of the right surface, and 0 between them. For example, with a left end at 10 and a
        ''' right start at 10.5: x = 10 gives -1, x = 10.2 gives 0 and x = 11 gives 1.
        ''' </summary>
        Public Function GetWallSideForX(ByRef WallInd As Integer, ByRef StageInd As Integer, ByRef x As Double) As Integer
            If x <= Walls(WallInd).Stages(StageInd).LeftSurface(Walls(WallInd).Stages(StageInd).LeftSurface.GetUpperBound(0)).X Then
                GetWallSideForX = -1
            ElseIf x >= Walls(WallInd).Stages(StageInd).RightSurface(0).X Then
                GetWallSideForX = 1
            Else
                GetWallSideForX = 0
            End If
        End Function


        Public Function GetProjectedXCoordinateToDSlocalXaxis(ByRef x As Double, ByRef y As Double) As Double
            Dim RadTheta As Double = ToRadians(AngleFromY)
            ' When the cosine rounds to zero at 11 decimals, as at 90 degrees, the projection is
            ' skipped and x is returned unchanged.
            If Round(Cos(RadTheta), 11) = 0.0# Then
                GetProjectedXCoordinateToDSlocalXaxis = x
                Exit Function
            End If
            Dim Xp, yp As Double
            If FindProjectionPointToLine(Walls(0).MyWall.Y, Walls(0).MyWall.X, RadTheta, x, y, Xp, yp) = True Then
                ' The result is wall 0's X plus the straight distance from wall 0's point to the
                ' projected point.
                GetProjectedXCoordinateToDSlocalXaxis = Walls(0).MyWall.X + Sqrt((Xp - Walls(0).MyWall.X) ^ 2 + (yp - Walls(0).MyWall.Y) ^ 2)
            Else
                GetProjectedXCoordinateToDSlocalXaxis = x
            End If
        End Function

        ''' <summary>
        ''' x and y are first copied into a new DataPoint, so the rotation works on that point and
        ''' not on the caller's arguments. An angle of 0 returns the point as given.
        ''' </summary>
        Public Function TransformGlobalToLocalCoordinates(ByRef x As Double, ByRef y As Double) As GraphDrawing2.DataPoint
            Dim Position As New GraphDrawing2.DataPoint
            Position.X = x
            Position.Y = y
            If AngleFromY <> 0.0# Then
                Dim RadTheta As Double = ToRadians(AngleFromY)
                ' The rotation is by the negative angle about wall 0's point, which takes global
                ' coordinates back into the section's local frame.
                Rotate_Coordinates(Position.X, Position.Y, Walls(0).MyWall.X, Walls(0).MyWall.Y, -RadTheta)
            End If
            Return Position
        End Function


        ''' <summary>
        ''' Applies the two-argument overload for every stage index from 0 to GetNumberOfStages.
        ''' </summary>
        Public Sub PassStageSurfaceToNextWall(ByRef WallIndex As Int32)
            Dim NumOfStages As Int32 = GetNumberOfStages()
            For StageInd As Int32 = 0 To NumOfStages
                PassStageSurfaceToNextWall(WallIndex, StageInd)
            Next
        End Sub

        Public Sub PassStageSurfaceToNextWall(ByRef WallIndex As Int32, ByRef StageIndex As Int32)
            Dim NumOfWalls As Int32 = GetNumberOfWalls()
            ' The last wall has no neighbour, so nothing is copied for it. For any other wall, its
            ' right ground surface becomes the left surface of the next wall.
            If WallIndex <> NumOfWalls Then
                Copy_Surface(Walls(WallIndex).Stages(StageIndex).RightSurface, Walls(WallIndex + 1).Stages(StageIndex).LeftSurface)
            End If
        End Sub

        ''' <summary>
        ''' Each group of items tied to wall WallInd is removed in turn: supports, line loads,
        ''' surcharges, prescribed loads, moment loads and anchors. In each Do loop the scan runs
        ''' from the end of the list and calls the delete routine for the first match. The GoTo then
        ''' restarts the scan against the list as it stands after that call. A pass with no match,
        ''' or an exception, leaves that group's loop.
        ''' </summary>
        Public Sub RemoveWallItems(ByRef WallInd As Int32, ByVal sh As Int32, ByRef MyResults As CountryLookup.ProjectModel)
            Dim Item As Int32
            Do
                Try
                    Item = Supports2.Count - 1
                    While Item >= 0
                        ' A support is removed when either its start or its end wall is WallInd.
                        If Supports2(Item).WallIndexEnd = WallInd Or Supports2(Item).WallIndex = WallInd Then
                            SummaryTableBuilder.Erase_Support(Item, Supports2, Me, True, MyResults)
                            GoTo DoOver
                        End If
                        Item = Item - 1
                    End While
                Catch ex As Exception
                    Exit Do

                End Try
                Exit Do
DoOver:
            Loop

            Try
                ' The loop runs over a ToList copy, so removing from LineLoads does not disturb
                ' the enumeration. Only loads marked IsOnWall are removed.
                For Each k In LineLoads.ToList()
                    If k.WallIndex = WallInd And k.IsOnWall = True Then
                        LineLoads.Remove(k)
                    End If
                Next
            Catch ex As Exception
            End Try

            Do
                Try
                    Item = Surcharges.Count - 1
                    While Item >= 0
                        If Surcharges(Item).IsOnWall = True And Surcharges(Item).WallIndex = WallInd Then
                            SummaryTableBuilder.Erase_Surcharge(Item, Surcharges)
                            GoTo donext
                        End If
                        Item = Item - 1
                    End While
                Catch ex As Exception
                    Exit Do
                End Try
                Exit Do
donext:
            Loop

            Do
                Try
                    If Anchors2.Count = 0 Then Exit Do
                    Item = Anchors2.Count - 1
                    While Item >= 0
                        If Anchors2(Item).WallIndex = WallInd Then
                            PrescribedLoads.PrescribedLoad.Delete_PrescribedLoad(Anchors2, Item)
                            GoTo nextBC
                        End If
                        Item = Item - 1
                    End While
                Catch ex As Exception
                    Exit Do
                End Try
                Exit Do
nextBC:
            Loop

            Do
                Try
                    If MomentLoads.Count = 0 Then Exit Do
                    Item = MomentLoads.Count - 1
                    While Item >= 0
                        If MomentLoads(Item).WallIndex = WallInd Then
                            MomentLoads2.MomentLoad.DeleteMomentLoad(MomentLoads, Item)
                            GoTo nextMom
                        End If
                        Item = Item - 1
                    End While
                Catch ex As Exception
                    Exit Do
                End Try
                Exit Do
nextMom:
            Loop

            Do
                Try
                    Item = Anchors.Count - 1
                    While Item >= 0
                        If Anchors(Item).WallIndex = WallInd Then
                            ' Anchors are deleted through BeamDrawing.DeleteWallElement, which
                            ' also receives MyResults, this section and sh.
                            BeamDrawing.DeleteWallElement(MyResults, Anchors, Item, Me, sh)
                            GoTo nextElement
                        End If
                        Item = Item - 1
                    End While
                Catch ex As Exception
                    Exit Do
                End Try
                Exit Do
nextElement:
            Loop

        End Sub

        ''' <summary>
        ''' Clears both the footings and the footing stages, so footing results must be rebuilt
        ''' before they are read again.
        ''' </summary>
        Public Sub ResetOtherResults()
            FootingResults.ClearFootings()
            FootingResults.Stages.Clear()
        End Sub

        ''' <summary>
        ''' Returns True as soon as the footing lies within the zone of any wall. Each zone is
        ''' centred on that wall's X,Y point and turned by AngleFromY.
        ''' </summary>
        Public Function FootingIsApplicableToDS(ByRef MyFooting As FootingModule.Footing) As Boolean
            Dim WallInd As Int32
            Dim WallL As Double
            For WallInd = 0 To GetNumberOfWalls()
                WallL = GetMaxWallL(WallInd)
                ' Both extents of the zone are 50 times the wall's largest length. For example, a
                ' 6 m wall gives 300 by 300.
                If MyFooting.IsWithinZone(Walls(WallInd).MyWall.X, Walls(WallInd).MyWall.Y, AngleFromY, WallL * 50.0#, WallL * 50.0#) = True Then
                    FootingIsApplicableToDS = True
                    Exit Function
                End If
            Next
            FootingIsApplicableToDS = False
        End Function

        ''' <summary>
        ''' Takes the largest active top-to-bottom length over all stages. For example, lengths {4,
        ''' 7.5, 0} give 7.5.
        ''' </summary>
        Public Function GetMaxWallL(ByRef WallInd As Int32) As Double
            Dim max As Double = 0.0#
            Dim NumOfStages As Int32 = GetNumberOfStages()
            Dim bottom, top As Double
            Dim ActiveWall As Boolean
            For s As Integer = 0 To NumOfStages
                top = ReturnActiveWallTop(Walls(WallInd).MyWall, s, WallInd, ActiveWall)
                bottom = ReturnActiveWallBottom(Walls(WallInd).MyWall, s, WallInd, ActiveWall)
                max = Math.Max(top - bottom, max)
            Next
            ' When no stage gives a positive length, MyWall.L is used instead.
            If max = 0.0# Then
                max = Walls(WallInd).MyWall.L
            End If
            GetMaxWallL = max
        End Function

        ''' <summary>
        ''' Returns the footing index that matches the given wall index.
        ''' </summary>
        Public Function GetResultIndexForMatchingFooting(ByRef WallInd As Int32) As Int32
            ' -1 is returned when there are no footings, when WallInd is negative, or when no
            ' footing's StageNumber equals WallInd. Otherwise the first match is returned.
            Dim TagId As Int32 = -1
            Dim NuofFooting As Int32 = FootingResults.Footings.Count
            If NuofFooting = 0 Then Return TagId
            If WallInd < 0 Then Return TagId
            For FootingInd As Integer = 0 To FootingResults.Footings.Count - 1
                If FootingResults.Footings(FootingInd).StageNumber = WallInd Then Return FootingInd
            Next
            Return TagId
        End Function


        ''' <summary>
        ''' For each RT wall, GeneralType is copied from the WallDataItems entry at MyRT_WallIndex.
        ''' The outer Try means a failure on one wall only skips that wall.
        ''' </summary>
        Public Sub PassRTwallTypeFromSections(ByRef MyResults As CountryLookup.ProjectModel)
            Dim NumOfWalls As Int32 = GetNumberOfWalls()
            For WallInd As Integer = 0 To NumOfWalls
                Try
                    If UseRT_Wall(WallInd) = True Then
                        Walls(WallInd).TieRods.GeneralType = MyResults.WallDataItems(Walls(WallInd).MyWall.MyRT_WallIndex).GeneralType
                        If MyResults.WallDataItems(Walls(WallInd).MyWall.MyRT_WallIndex).Type = RTwall.PointLoad Then
                            Try
                                ' Blocks are matched by position, so TieRods.Blocks needs at least
                                ' as many entries as the source. Otherwise the inner catch stops
                                ' the copy at the first missing block.
                                For BlockInd As Integer = 0 To MyResults.WallDataItems(Walls(WallInd).MyWall.MyRT_WallIndex).Blocks.Count - 1
                                    Walls(WallInd).TieRods.Blocks(BlockInd).ShearKeyCap = MyResults.WallDataItems(Walls(WallInd).MyWall.MyRT_WallIndex).Blocks(BlockInd).ShearKeyCap
                                    Walls(WallInd).TieRods.Blocks(BlockInd).PHI = MyResults.WallDataItems(Walls(WallInd).MyWall.MyRT_WallIndex).Blocks(BlockInd).PHI
                                Next
                            Catch exx As Exception

                            End Try
                        End If
                    End If
                Catch ex As Exception
                End Try
            Next
        End Sub

        ''' <summary>
        ''' s2 is ByRef and is overwritten with the Water_UatXYZ result, so the caller gets that
        ''' value whatever it passed in. s1 and s2 are then handed to SurfaceCalculations.SVE.
        ''' </summary>
        Public Function SVE_DS(ByVal WallInd As Integer, ByVal y1 As Double, ByVal y2 As Double, ByRef sod As BoringHelpers.Boring, ByVal UnitWeightOfWater As Boolean, ByRef Graph As List(Of EarthPressure.SoilLayer2), ByRef BU_DS As DesignSection, ByRef LayersOnly As Boolean, ByRef MySoilAtXYZ As SoilCodeDefaults.SoilCodeSet, ByRef Is2D As Boolean, ByRef USdsh() As SectionModule.ConcreteSection, ByRef MyResults As CountryLookup.ProjectModel, Optional ByRef s2 As Double = 0.0#) As Double
            Dim s1 As Double = FlowBoundaryHelpers.Water_EL(WallInd, y1, BU_DS, 0, BU_DS.Walls(0).Stages(WallInd))
            s2 = FlowBoundaryHelpers.Water_UatXYZ(WallInd, BU_DS, y1, y2, 0.0#, BU_DS.ProjectInfo)
            SVE_DS = SurfaceCalculations.SVE(USdsh, WallInd, y1, y2, s1, s2, sod, UnitWeightOfWater, BU_DS.ProjectInfo.UnitSystem, Graph, Me, LayersOnly, UseCustomLineMode, MySoilAtXYZ, Is2D, MyResults)
        End Function


        ''' <summary>
        ''' Sets the spacing of all wale supports to one.
        ''' </summary>
        Public Sub SetWaleSupportSpacingToOne()
            If Supports2.Count = 0 Then Exit Sub
            For i As Integer = 0 To Supports2.Count - 1
                If Supports2(i).Type = SoilReinforcement.FabricType.Wale Then
                    Supports2(i).Spacing = 1.0#
                End If
            Next
        End Sub

        ''' <summary>
        ''' s2 is not looked up here. It is worked out from the water elevation instead.
        ''' </summary>
        Public Function SVE_FEM(ByRef i As Int32, ByRef y1 As Double, ByRef y2 As Double, ByRef USdsh() As SectionModule.ConcreteSection, ByRef MyResults As CountryLookup.ProjectModel) As Double
            Dim s1 As Double = FlowBoundaryHelpers.Water_EL(i, y1, Me, 0, Walls(0).Stages(i))
            ' s2 = max(0, (s1 - y2) * Height * v). For example, s1 = 5, y2 = 2, Height = 1 and v =
            ' 10 give 30. Any y2 above s1 gives 0.
            Dim s2 As Double = Max(0.0#, (s1 - y2) * Walls(0).GroundWater.Height * ProjectInfo.v)
            ' This call always passes True for the water unit weight, the project's Slabs and
            ' Sleeves, the boring at BoringIndex and SoilCodeDefaults.Columns(0).
            Return SurfaceCalculations.SVE(MyResults.Slabs, i, y1, y2, s1, s2, MyResults.Borings(BoringIndex), True, ProjectInfo.UnitSystem, MyResults.Sleeves, Me, False, UseCustomLineMode, SoilCodeDefaults.Columns(0), False, MyResults)
        End Function

        Public Function Ko_AtXYZ(ByRef WallInd As Int32, ByRef y As Double, ByRef x As Double, ByRef Boringi As List(Of BoringHelpers.Boring), ByRef Graph As List(Of EarthPressure.SoilLayer2), ByRef MyResults As CountryLookup.ProjectModel) As Double
            ' The boring used is the one at this section's BoringIndex, taken from the passed
            ' list.
            Return UnitConversions.LayerKo_At_XYZ(WallInd, y, x, Boringi(BoringIndex), Me, UseCustomLineMode, Graph, MyResults)
        End Function

        ''' <summary>
        ''' Returns True when any non-RT wall's base wall is type 10 or of class Pages4 or PagesN.
        ''' It also returns True when any Rangerlok or Pans support has strut section type 2. RT
        ''' walls are not checked against BaseWall.
        ''' </summary>
        Public Function UsesTimberMaterials(ByRef BaseWall() As WallDesign.Wall) As Boolean
            Dim WallInd As Int32
            Dim NumOfWalls As Int32 = GetNumberOfWalls()
            For WallInd = 0 To NumOfWalls
                If Walls(WallInd).MyWall.UseRT_Wall = False Then
                    If BaseWall(Walls(WallInd).MyWall.MyWallIndex).WallType = SheetPileWallType.GU_Wall Then
                        Return True
                    End If
                    If BaseWall(Walls(WallInd).MyWall.MyWallIndex).WallTypeClassIndex = WallModel.Pages4 Or BaseWall(Walls(WallInd).MyWall.MyWallIndex).WallTypeClassIndex = WallModel.PagesN Then
                        Return True
                    End If
                End If
            Next
            If Supports2.Count > 0 Then
                For i As Integer = 0 To Supports2.Count - 1
                    If Supports2(i).Type = SoilReinforcement.FabricType.Rangerlok Or Supports2(i).Type = SoilReinforcement.FabricType.Pans Then
                        If Supports2(i).StrutSectionType = GeneralTypes.Timber Then
                            Return True
                        End If
                    End If
                Next
            End If
            Return False
        End Function

        Public Sub CheckEmptyTags()
            Dim Support As SoilReinforcement.Support
            For Each Support In Supports2
                ' Only empty tags are filled. The counter is advanced before it is read, so each
                ' empty item gets a tag of its own.
                If Support.Tag = "" Then
                    CalculationOptions.SetNextTagSupport()
                    Support.Tag = CalculationOptions.ReturnCurrentSupportTag()
                End If
            Next
            For Each Element As SupportElements.SupportElement In Surcharges2
                If Element.Tag = "" Then
                    CalculationOptions.SetNextTagSupportElement()
                    Element.Tag = CalculationOptions.ReturnCurrentSupportElementTag
                End If
            Next
            ' Footings take their tags from a separate counter of their own.
            If FootingList.Count <> 0 Then
                For i As Integer = 0 To FootingList.Count - 1
                    If FootingList(i).TAG = "" Then
                        CalculationOptions.SetNextTagHeelBlock()
                        FootingList(i).TAG = CalculationOptions.ReturnCurrentHeelBlockTag()
                    End If
                Next
            End If
        End Sub

        Public Sub CheckSupportElementCoordinates()
            For Each Element As SupportElements.SupportElement In Surcharges2
                Try
                    ' Errors are caught one element at a time, so a failing element does not stop
                    ' the checks on the rest.
                    Element.CheckCoordinates(Me, Nothing)
                Catch ex As Exception

                End Try
            Next
        End Sub

        ''' <summary>
        ''' An element is removed when its start or end connects at a nailing fabric whose tag no
        ''' longer resolves to a support. Removing during For Each would break the enumerator, so
        ''' each removal jumps to Skip and starts a new pass. The Do loop ends after a full pass
        ''' that removes nothing.
        ''' </summary>
        Public Sub RemoveSupportElementsNotReferenced()
            Dim Remove As Boolean
            Do
                For Each Element As SupportElements.SupportElement In Surcharges2
                    Remove = False
                    If Element.ConnectionTypeStart = SupportElements.ConnectionType.AtNailingFabric Then
                        If CalculationOptions.ReturnSupportFromTag(Me, Element.ConnectStartItemTag) Is Nothing = True Then
                            Remove = True
                        End If
                    End If
                    If Element.ConnectionTypeEnd = SupportElements.ConnectionType.AtNailingFabric Then
                        If CalculationOptions.ReturnSupportFromTag(Me, Element.ConnectEndItemTag) Is Nothing = True Then
                            Remove = True
                        End If
                    End If
                    If Remove = True Then
                        Surcharges2.Remove(Element)
                        GoTo Skip
                    End If
                Next
                Exit Do
Skip:
            Loop
        End Sub

        ''' <summary>
        ''' An index out of range is ignored, and the list is left as it is.
        ''' </summary>
        Public Sub DeleteSupportElement(ByRef ind As Int32)
            Try
                Surcharges2.RemoveAt(ind)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Samples the soil at x downward from SurfaceEL - Y2 to SurfaceEL - Y1, in steps of |Y2|,
        ''' and averages Ks_Nails over the samples.
        ''' </summary>
        Public Function ReturnAverageSubgradeModulus(ByRef WallInd As Integer, ByRef x As Double, ByRef Y1 As Double, ByRef Y2 As Double, ByRef Graph As List(Of EarthPressure.SoilLayer2), ByRef USdsh() As SectionModule.ConcreteSection, ByRef Boringi As List(Of BoringHelpers.Boring), ByRef MyResults As CountryLookup.ProjectModel) As Double
            Dim List_Of_Ks As New List(Of Double)
            Dim ReturnList_Of_Ks As Double = 0.0#
            Dim sp As EarthPressure.SoilLayer2
            Dim SurfaceEL As Double = SurfaceCalculations.Y_SurfaceGeneral(WallInd, x, Me, MyResults)
            Dim ReturnSoilClass As New SoilCodeDefaults.SoilCodeSet
            SoilCodeDefaults.Reset_SoilCode(ReturnSoilClass)
            Dim BottomOfExcZone As Double = SurfaceEL - Y2
            Dim TopOfExcZone As Double = SurfaceEL - Y1
            Dim y As Double
            Dim Div As Double = -Abs(Y2)
            ' The step is negative, so samples are taken only when Y1 >= Y2. For example,
            ' SurfaceEL 10, Y1 5 and Y2 2 give samples at y = 8 and 6. SurfaceEL 10, Y1 2 and Y2 5
            ' give none.
            For y = BottomOfExcZone To TopOfExcZone Step Div
                sp = SoilAt_XYZ_DS(WallInd, x, y, Graph, ReturnSoilClass, True, False, False, USdsh, Boringi, MyResults)

                List_Of_Ks.Add(sp.Ks_Nails)
                ReturnList_Of_Ks = ReturnList_Of_Ks + sp.Ks_Nails
            Next

            ' With no samples the function keeps its default result of 0.
            If List_Of_Ks.Count > 0 Then
                ReturnAverageSubgradeModulus = ReturnList_Of_Ks / List_Of_Ks.Count
            End If
        End Function

    End Class

End Module
