Partial Module CalculationModule
    Partial Public Class CommandHandler


        ''' <summary>
        ''' Builds an excavation-perimeter area from local surface-line points only and returns it
        ''' when the dialog result converts to True; otherwise it returns Nothing and the built area
        ''' is dropped. The copy loop stops one short of the upper bound, so the last point is not
        ''' included: with 5 points (upper bound 4), indices 0 to 3 become LocalNodes.
        ''' </summary>
        Public Shared Function AddProjectAreaPerimeter(ByRef MySurfaceLine As SurfaceLineModule.SurfaceLine) As AreaDetector.ProjectArea

            Dim myProject As New AreaDetector.ProjectArea With {.Name = "Excavation Perimeter"}
            ' Type 1 marks this local-only area, while the overload below sets Type 0 and also
            ' fills LatitudeNodes from a map trace.
            myProject.Type = 1

            ' If Points is Nothing, the area keeps an empty LocalNodes list, and the dialog still
            ' decides whether it is returned.
            If MySurfaceLine.Points IsNot Nothing Then
                For i = 0 To MySurfaceLine.Points.GetUpperBound(0) - 1
                    Dim myNode As New HelixPile.sNodeCl With {.x = MySurfaceLine.Points(i).X, .y = MySurfaceLine.Points(i).Y}
                    myProject.Shape.LocalNodes.Add(myNode)
                Next
            End If

            Dim MyTest As New Object()

            If CBool(MyTest.ShowDialog()) Then
                Return myProject

            End If
            Return Nothing

        End Function

        ''' <summary>
        ''' Adds A project Area to GeoMapView from a sect;ion information including Mapping and surface line
        ''' </summary>
        ''' <param name="MySurfaceLine"></param>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Function AddProjectAreaPerimeter(ByRef MyMapping As List(Of GMap.NET.PointLatLng), ByRef MySurfaceLine As SurfaceLineModule.SurfaceLine) As AreaDetector.ProjectArea

            ' Fills both node lists, geographic and local, and returns the area only when the
            ' dialog result converts to True.
            Dim myProject As New AreaDetector.ProjectArea With {.Name = "Excavation Perimeter"}
            myProject.Type = 0


            ' maxsk becomes 1 when the mapping ring is closed, meaning its first and last points
            ' agree after rounding both to 15 decimals. That closing duplicate is then skipped in
            ' both copy loops below.
            Dim maxsk As Integer = 0
            Dim m = 0
            ' With an empty mapping, maxsk stays 0 and no LatitudeNodes are added, but the surface
            ' line is still copied.
            If MyMapping.Count > 0 Then
                m = MyMapping.Count - 1
                ' The longitude is tested only after the latitudes match, so both coordinates must
                ' agree for the ring to count as closed.
                If Math.Round(MyMapping(0).Lat, 15) = Math.Round(MyMapping(m).Lat, 15) Then
                    If Math.Round(MyMapping(0).Lng, 15) = Math.Round(MyMapping(m).Lng, 15) Then


                        maxsk = 1
                    End If


                End If


                ' Example: 5 mapping points with the last equal to the first give m = 4 and maxsk
                ' = 1. The loop then runs 0 to 3 and stores 4 distinct vertices.
                For i = 0 To m - maxsk

                    ' Longitude goes to x and latitude to y, so the nodes keep the
                    ' horizontal-then-vertical order of the local nodes.
                    Dim myNode As New HelixPile.sNodeCl With {.x = MyMapping(i).Lng, .y = MyMapping(i).Lat}
                    myProject.Shape.LatitudeNodes.Add(myNode)
                Next
            End If

            If MySurfaceLine.Points IsNot Nothing Then
                ' The mapping's closure count is subtracted here as well, on top of the usual
                ' minus one. For 6 surface points (upper bound 5) and a closed mapping, indices 0
                ' to 3 are copied. The surface line's own ends are never compared.
                For i = 0 To MySurfaceLine.Points.GetUpperBound(0) - 1 - maxsk
                    Dim myNode As New HelixPile.sNodeCl With {.x = MySurfaceLine.Points(i).X, .y = MySurfaceLine.Points(i).Y}
                    myProject.Shape.LocalNodes.Add(myNode)
                Next
            End If

            Dim MyTest As New Object()

            If CBool(MyTest.ShowDialog()) Then
                Return myProject

            End If
            Return Nothing

        End Function

        ''' <summary>
        '''     Adds A project Area to GeoMapView from a sect;ion information including Mapping and surface line
        ''' </summary>
        ''' <returns></returns>
        ''' <remarks></remarks>
        Public Shared Sub AddCrossSection(ByRef MySurface As SurfaceLineModule.SurfaceLine, ByRef ProjInfo As CountryLookup.ProjectModel, ByRef MyCrossSectionMapping As List(Of GMap.NET.PointLatLng), Optional type As Integer = -1)


            ' The label number is one more than the current count of Pipes, so 3 existing sections
            ' produce 4. Because the count cannot be negative, the number is at least 1 and the
            ' test below always appends it to the path name.
            Dim mydescription = ProjInfo.Pipes.Count
            mydescription += 1


            ' The section tag is taken from the project before the dialog runs.
            Dim myProject As New SectionGeometry2.CrossSectionLine(ProjInfo.GetNextGeoSectionTag()) With {.Name = mydescription}
            If mydescription > 0 Then myProject.Path.Name &= "  " & mydescription
            myProject.Path.Type = 0
            If type >= 0 Then myProject.Path.Type = type

            If MySurface.Points IsNot Nothing Then
                ' As in the perimeter overloads, the last surface point is not copied into
                ' LocalNodes.
                For i = 0 To MySurface.Points.GetUpperBound(0) - 1
                    Dim myNode As New HelixPile.sNodeCl With {.x = MySurface.Points(i).X, .y = MySurface.Points(i).Y}
                    myProject.Path.LocalNodes.Add(myNode)
                Next
            End If
            If MyCrossSectionMapping.Count > 0 Then

                For i = 0 To MyCrossSectionMapping.Count - 1
                    Dim myNode As New HelixPile.sNodeCl With {.x = MyCrossSectionMapping(i).Lng, .y = MyCrossSectionMapping(i).Lat}
                    myProject.Path.LatitudeNodes.Add(myNode)
                Next
            End If


            myProject.Path.IsOpen = True
            Dim MyTest As New Object()
            If CBool(MyTest.ShowDialog()) Then
                ' Only accepted sections enter Pipes, so a cancelled dialog leaves the count, and
                ' with it the next label number, unchanged.
                ProjInfo.Pipes.Add(myProject)
                myProject.Path.IsOpen = True
            End If
        End Sub
        ''' <summary>
        ''' Runs the 2D breakwater wizard. It makes sure wall 0 has an initial ground stage, derives
        ''' horizontal model extents from the template, generates a new design section from the
        ''' template, and optionally appends wave and seismic stages through yes/no prompts. The
        ''' result is copied into designSection, so the caller's section is overwritten whatever the
        ''' prompt answers.
        ''' </summary>
        Public Sub HandleWizardForBreakWaters2D(ByRef designSection As SummaryTableBuilder.DesignSection, ByRef MyProjectInfo As CountryLookup.ProjectModel,
                                                ByRef MyBwdata As EmbankmentTemplateModule.EmbankmentTemplate)


            ' This placeholder is replaced by the generated section further down.
            Dim MyIntialtProject As New SummaryTableBuilder.DesignSection




            ' The initial stage counts as missing when any of these is true: the stage list is
            ' Nothing, the stage list is empty, the first stage has no LeftSurface array, or that
            ' array is empty (upper bound -1).
            Dim isMissing As Boolean = False
            'check if there is initial stage Exist on Surface Line
            'else create one

            If designSection.Walls(0).Stages Is Nothing Then
                isMissing = True
            ElseIf designSection.Walls(0).Stages.Count = 0 Then
                isMissing = True
            ElseIf designSection.Walls(0).Stages(0).LeftSurface Is Nothing Then
                isMissing = True
            ElseIf designSection.Walls(0).Stages(0).LeftSurface.GetUpperBound(0) < 0 Then
                isMissing = True
            End If
            If isMissing Then
                Dim myNewSurfaceLine As New StageListHelpers.StageSettings
                ' Resolves the parent design section of the currently selected load case; its
                ' first stage is the preferred source for the new ground line.
                Dim SurfaceLineSectionIndex = MOD_DesignSection.GetMyDSparent(MyProjectInfo.DesignSections, UnitConversions.SelectedLoadCase)
                ' If the parent has stages, its first stage is copied into the new stage.
                If MyProjectInfo.DesignSections(SurfaceLineSectionIndex).Walls(0).Stages IsNot Nothing AndAlso MyProjectInfo.DesignSections(SurfaceLineSectionIndex).GetNumberOfStages >= 0 Then
                    MyProjectInfo.DesignSections(SurfaceLineSectionIndex).Walls(0).Stages(0).Copy(myNewSurfaceLine, True, True, True, True)
                Else
                    ' If the parent has no stages, a flat default ground is built instead. The
                    ' left surface runs from the parent's ProjectInfo.Left to x = 0 and the right
                    ' surface from x = 1 to ProjectInfo.Right, both levelled at the template's
                    ' subgrade elevation, with water at zero.
                    myNewSurfaceLine.SetDefaultStageMethods(designSection, 0, 0)
                    myNewSurfaceLine.Name = "Initial Ground Level" & 0
                    myNewSurfaceLine.IsCalculated = False
                    myNewSurfaceLine.IsConstructed = False
                    myNewSurfaceLine.STA = False
                    myNewSurfaceLine.Multi_Fixed = True
                    ' DataPoint(2) allocates three elements, indices 0 to 2; only the X of the
                    ' first two are set here.
                    myNewSurfaceLine.LeftSurface = New GraphDrawing2.DataPoint(2) {}
                    myNewSurfaceLine.RightSurface = New GraphDrawing2.DataPoint(2) {}
                    myNewSurfaceLine.LeftSurface(0).X = MyProjectInfo.DesignSections(SurfaceLineSectionIndex).ProjectInfo.Left
                    myNewSurfaceLine.LeftSurface(1).X = 0
                    myNewSurfaceLine.RightSurface(0).X = 1
                    myNewSurfaceLine.RightSurface(1).X = MyProjectInfo.DesignSections(SurfaceLineSectionIndex).ProjectInfo.Right

                    myNewSurfaceLine.SetLevel(MyBwdata.SubgradeElevation)
                    myNewSurfaceLine.WaterData.Z = 0
                    myNewSurfaceLine.WaterData.PrimaryValue = 0
                    isMissing = True

                End If
                ' The new stage is appended, so it becomes Stages(0) only when the list was empty.
                designSection.Walls(0).Stages.Add(myNewSurfaceLine)
            End If


            'setup
            Dim Initial_top_elevation = designSection.Walls(0).Stages(0).GetSurfaceELleft

            ' In subgrade mode 1, the template's subgrade elevation replaces the ground elevation
            ' read from the first stage's left surface.
            If MyBwdata.SubGradeElevationMode = 1 Then Initial_top_elevation = MyBwdata.SubgradeElevation
            ' The structure height is the higher of the crest and wall-top elevations minus the
            ' starting ground. Example: TOP_EL 5, WallTopEL 6 and ground -4 give 10. WallTopEL
            ' here is the value the template holds on entry, because it is reassigned only below.
            Dim mydimention = Math.Max(MyBwdata.TOP_EL, MyBwdata.WallTopEL) - Initial_top_elevation
            Dim MyToePosion As Double = 0
            ' Only template TYPE 2 adds the toe berm width to the seaward extent.
            If MyBwdata.TYPE = 2 Then MyToePosion = 1

            ' The negative-side extent adds up, from the crest outward: the crest width, the
            ' horizontal run of the left slope, the toe core extension, the optional berm, the toe
            ' core height, and a margin. The margin is the larger of the height and ten crest
            ' widths. Example: width 4, height 10, slope 2H:1V, extension 3, no berm, core height
            ' 2 give -4 - 20 - 3 - 0 - 2 - 40 = -69.
            Dim RightEnd = -MyBwdata.TOP_WIDTH - mydimention * MyBwdata.SLOPE_LEFT_H / MyBwdata.SLOPE_LEFT_V -
                           MyBwdata.TOE_CORE_EXTENSION - MyToePosion * MyBwdata.TOE_BERM_WIDTH - MyBwdata.TOE_CORE_HEIGHT _
                           - Math.Max(mydimention, 10 * MyBwdata.TOP_WIDTH)
            ' The positive side uses the right slope and the same margin. Example: width 4, height
            ' 10, slope 1.5H:1V give 4 + 15 + 40 = 59.
            Dim LeftEnd = MyBwdata.TOP_WIDTH + mydimention * MyBwdata.SLOPE_RIGHT_H / MyBwdata.SLOPE_RIGHT_V +
                          Math.Max(mydimention, 10 * MyBwdata.TOP_WIDTH)

            'round numbers
            RightEnd = Math.Round(RightEnd, 0)

            ' Both extents are rounded to whole units; for example, -69.4 becomes -69.
            LeftEnd = Math.Round(LeftEnd, 0)
            ' In mode 0 the extents are only ever widened, so they cover at least the design
            ' section's existing Left and Right bounds. With UseBreakWater, the positive-side
            ' extent is instead pinned exactly to ProjectInfo.Right, even when that is narrower.
            If MyBwdata.SubGradeElevationMode = 0 Then
                RightEnd = Math.Min(RightEnd, designSection.ProjectInfo.Left)
                LeftEnd = Math.Max(LeftEnd, designSection.ProjectInfo.Right)


                If MyBwdata.UseBreakWater Then LeftEnd = designSection.ProjectInfo.Right


            End If

            ' The wall top is recomputed before generation so that the generated section sees it.
            ' Without a return wall it equals the crest; with one it is crest + wall height - base
            ' thickness, for example 5 + 3 - 0.5 = 7.5.
            If Not MyBwdata.UseRTwall Then MyBwdata.WallTopEL = MyBwdata.TOP_EL
            If MyBwdata.UseRTwall Then MyBwdata.WallTopEL = MyBwdata.TOP_EL + MyBwdata.Wall_Height - MyBwdata.Wall_BaseThick
            MyIntialtProject = SummaryTableBuilder.DesignSection.GenerateBreakwaterFromEmbankmentTemplate(MyProjectInfo, RightEnd, LeftEnd, MyBwdata, True)
            ' is it for single stage

            If MsgBox("", MsgBoxStyle.DefaultButton1 + MsgBoxStyle.YesNo, UnitConversions.AppTitle & "") = MsgBoxResult.Yes Then

                ' The code uses GetNumberOfStages as the index of the stage just added. This
                ' matches how the file loops inclusively from 0 to the GetNumberOf... values.
                MyIntialtProject.AddStage(MyProjectInfo, "")
                Dim MyPreviousSeattlineIndex = MyIntialtProject.GetNumberOfStages
                MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.DesignMethod = 24 'hausser
                MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.Side = 0
                MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.WaveType = 0
                MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.FootingOption = 0
                MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.Hdesign_Option = 2 ' Irregular
                MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.WaveLengthMethod = 3 'set Tmax
                MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.ArmorOption = 0
                ' The armour type is taken from the first armour layer, and only when the template
                ' has at least one layer.
                If MyBwdata.ArmorLayers.Count > 0 Then
                    MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.ArmorType = MyBwdata.ArmorLayers(0).ArmorType
                End If
                Dim FRM_WaveOptions As New HelixPile.FRM_WaveOptions(MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings)

                ' If either wave height is still zero, the design method falls back to 0. That
                ' also skips the regular-wave stage offered below, which requires method 24.
                If (MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.H1_3 = 0 Or MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.H1_10 = 0) Then
                    MsgBox("", MsgBoxStyle.OkOnly, UnitConversions.AppTitle & "")
                    MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.DesignMethod = 0
                End If

                If (MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.DesignMethod = 24) Then

                    If MsgBox("", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, UnitConversions.AppTitle & "") =
                     MsgBoxResult.Yes Then
                        ' This adds a second wave stage with regular waves on both sides.
                        ' Anchorages is then reset to a new list holding one setting for this
                        ' stage, built from the first support.
                        MyIntialtProject.AddStage(MyProjectInfo, "")
                        MyPreviousSeattlineIndex = MyIntialtProject.GetNumberOfStages
                        MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.WaveType = 1 'regular

                        MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).WaveSettings.WaveTypeLeft = 1 ' regular
                        MyIntialtProject.Anchorages = New List(Of StageOperations.StageSetting)
                        StageOperations.StageSetting.AddOnlyIfDoesNotExistForStage(MyIntialtProject.Anchorages, MyPreviousSeattlineIndex, MyIntialtProject.Supports(0))
                        With MyIntialtProject.Anchorages(0)
                            .Search.DrivingSideMode = 0
                            ' The search distance is 2500 in unit system 0 and 500 otherwise.
                            ' Example: a negative-side extent of -69 with 2500 gives a left search
                            ' window from -2569 to -69 + 250 = 181.
                            Dim auto_dist As Double = 2500
                            If MyIntialtProject.ProjectInfo.UnitSystem > 0 Then auto_dist = 500

                            .Search.AUTO_XLmin = RightEnd - auto_dist
                            .Search.AUTO_XLmax = RightEnd + auto_dist / 10
                            .Search.AUTO_XRmax = MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).GetSurfaceELleftX
                            ' The right window's minimum is taken from the second-to-last
                            ' left-surface point, so that surface needs at least two points.
                            Dim registrationRightNumber = MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).LeftSurface.GetUpperBound(0)
                            .Search.AUTO_XRmin = MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).LeftSurface(registrationRightNumber - 1).X

                        End With

                    End If
                End If
                If MsgBox("", MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton1, UnitConversions.AppTitle & "") =
                    MsgBoxResult.Yes Then
                    ' The optional seismic stage is appended last; its horizontal coefficient
                    ' comes from a resource value and seismic use is switched on.
                    MyIntialtProject.AddStage(MyProjectInfo, "")
                    MyPreviousSeattlineIndex = MyIntialtProject.GetNumberOfStages
                    MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).EQ_ax = BinaryResources.GetDouble(2816)
                    MyIntialtProject.Walls(0).Stages(MyPreviousSeattlineIndex).EQ_Use = True
                    Dim FRM_Seismic As New HelixPile.FRM_SeismicNew(MyPreviousSeattlineIndex, False, True, MyIntialtProject)
                End If


            End If

            ' The generated section is rounded before it is copied, so designSection receives the
            ' rounded coordinates.
            MyIntialtProject.RoundCoordinates(16, MyProjectInfo)
            MyIntialtProject.Copy_DesignSection(designSection, True, True, True, True, True, True, False, True, True, False, False, False, False, MyProjectInfo)

        End Sub
        ''' <summary>
        ''' Resolves the parent of the given section, prepares a default single-breakwater template,
        ''' and switches the template to subgrade mode 1 when the initial ground is not uniform. If
        ''' the dialog is accepted, it runs the wizard above and re-examines the links.
        ''' </summary>
        Public Sub HandleWizardForBreakWaters2D(ByRef MyPartnerSurfaceLineSection As Integer,
            ByRef MyProjectInfo As CountryLookup.ProjectModel)


            Dim MyPartnerSurfaceLineSectionIndex = MOD_DesignSection.GetMyDSparent(MyProjectInfo.DesignSections, MyPartnerSurfaceLineSection)

            Dim MyProject = MyProjectInfo.DesignSections(MyPartnerSurfaceLineSectionIndex)

            Dim MyBwdata As New EmbankmentTemplateModule.EmbankmentTemplate

            MyBwdata.SetDefaultSingleBreakWater(MyProjectInfo.GeneralInfo)
            ' Ground uniformity is checked only for a section with no added stages and exactly one
            ' wall.
            If MyProject.Nstages = 0 AndAlso MyProject.Walls.Count = 1 Then

                Dim MySurraceLine = MyProject.Walls(0).Stages(0)
                Dim Initial_top_elevationLeft = 0.0#
                Dim Initial_top_elevationRight = 0.0#

                Dim isLeftUniform As Boolean = True
                Dim isRightUniform As Boolean = True


                'get Left
                If Not SoilSpringSetup.SingleStageSurfaceAlpha(Initial_top_elevationLeft, MySurraceLine, True) Then
                    isLeftUniform = False
                End If

                If Not SoilSpringSetup.SingleStageSurfaceAlpha(Initial_top_elevationRight, MySurraceLine, False) Then
                    isRightUniform = False
                End If


                ' A non-uniform ground on either side selects mode 1. The wizard then uses the
                ' template's subgrade elevation and skips widening the extents to the section
                ' bounds, which happens only in mode 0.
                If isLeftUniform = False Or isRightUniform = False Then
                    MyBwdata.SubGradeElevationMode = 1
                End If

            End If

            Dim MyTest As New Object()
            ' Any dialog result other than False continues into the wizard.
            If Not MyTest.ShowDialog() = False Then

                HandleWizardForBreakWaters2D(MyProject, MyProjectInfo, MyBwdata)
                ' Links are examined after the wizard has rewritten the parent, so linked sections
                ' are checked against the new geometry.
                SummaryTableBuilder.ExamineAllLinks(MyPartnerSurfaceLineSectionIndex, MyProjectInfo.DesignSections)
            End If
        End Sub
        ''' <summary>
        ''' Sets the calculation flag on stages MyStartWall through MyEndWall; despite their names,
        ''' these two are stage indices. A negative MystartSurface applies the range to every wall
        ''' from 0 to GetNumberOfWalls inclusive; otherwise it selects one wall. Example: stages 1
        ''' to 3 on a two-wall section set 6 stages. Every wall must contain the whole stage range.
        ''' </summary>
        Public Sub ApplyCantileverShearLimit(ByRef MyProj As SummaryTableBuilder.DesignSection, ByRef IsApplied As Boolean, ByRef MyStartWall As Integer, ByRef MyEndWall As Integer, ByRef MystartSurface As Integer)
            If MystartSurface < 0 Then
                For WallIndex = 0 To MyProj.GetNumberOfWalls

                    For i = MyStartWall To MyEndWall
                        ApplyCantileverShearLimit(MyProj.Walls(WallIndex).Stages(i), IsApplied)
                    Next
                Next
            Else
                For i = MyStartWall To MyEndWall
                    ApplyCantileverShearLimit(MyProj.Walls(MystartSurface).Stages(i), IsApplied)
                Next
            End If
        End Sub
        Public Sub ApplyCantileverShearLimit(ByRef MySurface As StageListHelpers.StageSettings, ByRef IsApplied As Boolean)
            MySurface.CalculationFlag = IsApplied
        End Sub


        ''' <summary>
        ''' Mirrors the routine above but writes ShearCheckValue instead of the flag, with the same
        ''' range rules.
        ''' </summary>
        Public Sub ApplyCantileverShearLimitValue(ByRef MyProj As SummaryTableBuilder.DesignSection, ByRef AppliedValue As Double, ByRef MyStartWall As Integer, ByRef MyEndWall As Integer, ByRef MystartSurface As Integer)
            If MystartSurface < 0 Then
                For WallIndex = 0 To MyProj.GetNumberOfWalls

                    For i = MyStartWall To MyEndWall
                        ApplyCantileverShearLimitValue(MyProj.Walls(WallIndex).Stages(i), AppliedValue)
                    Next
                Next
            Else
                For i = MyStartWall To MyEndWall
                    ApplyCantileverShearLimitValue(MyProj.Walls(MystartSurface).Stages(i), AppliedValue)
                Next
            End If
        End Sub
        Public Sub ApplyCantileverShearLimitValue(ByRef MySurface As StageListHelpers.StageSettings, ByRef AppliedValue As Double)
            MySurface.ShearCheckValue = AppliedValue
        End Sub


        ''' <summary>
        ''' Expands the command's support codes into a wall choice and a stage range, then applies
        ''' each code in list order through Apply_ChangeCommand.
        ''' </summary>
        Public Sub HandleChangeCommands(ByRef MyCommand As VoiceCommands.ReasonData, ByRef MyPR() As SummaryTableBuilder.DesignSection, ByRef WallIndex As Integer, ByRef SurfaceLineindex As Integer, ByRef MyProjectInfo As CountryLookup.ProjectModel)

            ' The count converts to Boolean, so an empty code list does nothing.
            If MyCommand.SupportCodes.Count Then
                Dim MyAddedStage As Integer = 0 'firts stage is always added
                ' A right wall sets -1 here, but the Math.Max below lifts it back to 0. Only an
                ' explicit wall choice can yield -1, which the handlers treat as all walls.
                If MyPR(WallIndex).UseRightWall Then MyAddedStage = -1

                Dim StartAddedStage As Integer = SurfaceLineindex
                Dim EndAddedStage As Integer = SurfaceLineindex

                ' Code 707 widens the stage range from the single surface-line index to every
                ' stage, 0 to GetNumberOfStages.
                If MyCommand.SupportCodes.Contains(707) Then
                    StartAddedStage = 0
                    EndAddedStage = MyPR(WallIndex).GetNumberOfStages
                End If

                Dim MyStartLevel As Integer = Math.Max(MyAddedStage, 0)

                If WallConstants.WallCodes.HasWallChoice(MyCommand.SupportCodes) Then 'restaints are added to all walls of a section
                    Dim MyChoice As Integer = WallConstants.WallCodes.ReturnWallNumberIndex(MyCommand.SupportCodes)

                    ' Only choices of -1 or above replace the default; lower values leave the
                    ' default start level.
                    If MyChoice >= -1 Then
                        MyStartLevel = MyChoice
                    End If
                End If

                For i = 0 To MyCommand.SupportCodes.Count - 1

                    ' MyStartLevel arrives in Apply_ChangeCommand as StartAddedStage, which the
                    ' handlers use as the wall index within the section. WallIndex is used there
                    ' as the design-section index.
                    Apply_ChangeCommand(MyCommand.SupportCodes(i), WallIndex, MyStartLevel, StartAddedStage, EndAddedStage, MyProjectInfo, MyCommand)

                Next
            End If


        End Sub
        ''' <summary>
        ''' Maps one command code to its handler. Wall_Number selects the design section and
        ''' StartAddedStage selects the wall, with a negative value meaning all walls. Codes with no
        ''' case do nothing.
        ''' </summary>
        Public Sub Apply_ChangeCommand(ByRef command As Integer, ByRef Wall_Number As Integer, ByRef StartAddedStage As Integer, ByRef StartSecondStage As Integer, ByRef EndSecondStage As Integer, ByRef MyProjectinfo As CountryLookup.ProjectModel,
                            ByRef MyCommand As VoiceCommands.ReasonData)
            Select Case command

                Case 41 '"Clear Reinforcement"
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 1)
                Case 464
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 0)
                Case 432 ' discreet Pile
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 18) 'anchored
                Case 433
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 19)
                Case 434
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 20)
                Case 439
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 25)
                Case 440
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 26)
                Case 1530 'diaphragm wall Cantilever
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 42)
                Case 1531 'diaphragm in Anchored
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 67)
                Case 802 'soldier pile propped
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 72)
                Case 319 ' Continues Pile
                    ChangeWallType(Wall_Number, StartAddedStage, MyProjectinfo, 74) ' continues concrete pile
                Case 3233 'wall Expavation width
                    ChangeExcavationWidth(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand)
                Case 69 ' initial spacing
                    ChangeInitialModelElevation(Wall_Number, MyProjectinfo, MyCommand)
                Case 3370 ' wall length
                    ChangeWallLength(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand)
                Case 2255 ' Wall Beam
                    ChangeWallBeam(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand)
                Case 2256 ' Wall reinforcement
                    ChangeWallReinforcement(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand)
                Case 2257
                    ChangeWallSpacing(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand)
                Case 1087
                    ' The final argument is a support-type selector (3, 1, 0 or -1). It overrides
                    ' the type taken from the support codes only when it exceeds a resource
                    ' threshold.
                    ChangeSupportSpacingHorizontal(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand, 3)
                Case 1088
                    ChangeSupportSpacingHorizontal(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand, 1)
                Case 1089
                    ChangeSupportSpacingHorizontal(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand, 0)
                Case 1090
                    ChangeSupportSpacingHorizontal(Wall_Number, StartAddedStage, MyProjectinfo, MyCommand, -1)
                ' Codes 43 to 46 map to indices 0 to 3; for example, 45 gives 2.
                Case 43 To 46
                    Dim MyDesignSection = Math.Max(command - 43, 0)
                    ChangeWaterDensityAllDS(MyDesignSection, MyProjectinfo)

            End Select


        End Sub

        ''' <summary>
        ''' Resets one wall, or every wall of a design section, to the defaults of a wall type
        ''' class. A negative wallLevelIndex covers walls 0 to GetNumberOfWalls inclusive; an index
        ''' past the last wall does nothing.
        ''' </summary>
        Public Sub ChangeWallType(ByRef WallFrameIndex As Integer, ByRef wallLevelIndex As Integer, ByRef MyProjectinfo As CountryLookup.ProjectModel, ByRef WalltypeClassindex As Integer)
            Dim MyStartlevel As Integer
            Dim MyEndlevel As Integer

            Dim MaxiWallLevel = MyProjectinfo.DesignSections(WallFrameIndex).GetNumberOfWalls


            If wallLevelIndex < 0 Then
                MyStartlevel = 0
                MyEndlevel = MaxiWallLevel

            Else
                MyStartlevel = wallLevelIndex
                MyEndlevel = wallLevelIndex ' add last wall
                If wallLevelIndex > MaxiWallLevel Then Exit Sub
            End If

            For i = MyStartlevel To MyEndlevel

                ' Design-section walls point into the project-wide Walls list, so the update below
                ' changes a wall object that other sections may share.
                Dim CurrentWallIndex As Integer = MyProjectinfo.DesignSections(WallFrameIndex).Walls(Math.Max(i, 0)).MyWall.MyWallIndex

                Dim WalltypeIndex As Integer = WallTypeCatalog.WallTypeClasses(WalltypeClassindex).WallType

                Dim MyWallTypeClass As WallTypeCatalog.WallTypeClass = WallTypeCatalog.WallTypeClasses(WalltypeClassindex)
                ' The default wall is sized for this section's largest excavation height on that
                ' wall.
                Dim MyDepth As Double = MyProjectinfo.DesignSections(WallFrameIndex).Walls(i).GetMaxExcavationHeight
                MyProjectinfo.Walls(CurrentWallIndex).SetDefaultWallByWallTypeClass(MyProjectinfo.GeneralInfo, WalltypeClassindex,
                                                                          WalltypeIndex, MyWallTypeClass, MyProjectinfo.DesignSections(0).SizeStandard, False, MyDepth)


                ' Every design section that lists the changed wall is rechecked, not just the one
                ' the command named.
                For Each SelectedDesignSection In MyProjectinfo.DesignSections

                    If SelectedDesignSection.ListOfWallSections.Contains(CurrentWallIndex) Then
                        SelectedDesignSection.RecheckSurfacesAndItems(MyProjectinfo)
                    End If
                Next
            Next

        End Sub

    End Class


End Module
