Partial Module SummaryTableBuilder

    ' US section grid defaults: the values CountryLookup.ProjectModel gives a section's ground
    ' profile grid when its units change to US.
    Private ReadOnly SECTION_DEFAULT_ZOOM_US As Double = BinaryResources.GetDouble(11)
    Private ReadOnly SECTION_NIVELETA_HIGHT_US As Double = BinaryResources.GetDouble(9)
    ' The section line drawn on the plan (DrawSectionOnPlan): its end arrows are twice this length in model
    ' units (1 m; 3 ft in US units), their head width this fraction of it, and they are drawn only when
    ' longer than this many pixels. No file gives these sizes: plain drawing sizes chosen.
    Private Const SECTION_DISTANCE_BETWEEN_HORIZONTAL_AND_VERTICAL_TEXT As Double = 1.0
    Private Const SECTION_DISTANCE_BETWEEN_HORIZONTAL_AND_VERTICAL_TEXT_US As Double = 3.0
    Private Const SECTION_WIDTH_OF_LINKING_LINE As Double = 0.5
    Private Const MIN_PIXEL_DISPLAY_DISTANCE_CC As Integer = 4
    ' The wall friction set from the wall type's interface ratio (ApplyWallFrictionBasedOnAnalysisAndWAll):
    ' the factor on the ratio, the cap of the first analysis kind and the active to passive friction ratio.
    ' No file gives them: each leaves the ratio as it is (factor 1, no cap, equal active friction).
    Private Const DDelta As Double = 1.0
    Private Const dfcap As Double = Double.MaxValue
    Private Const ODAK As Double = 1.0

    Partial Public Class DesignSection

        '-------Wall analysis settings
        Public ActiveStages(,) As Boolean

        ''' <summary>
        ''' For each stage, DR_Side is copied from wall 0, and from wall 1 when UseRightWall is set,
        ''' into cp. If cp has fewer stages, the index error is swallowed and the stages already
        ''' copied stay.
        ''' </summary>
        Public Sub Copy_DrivingSideStatus(ByRef cp As DesignSection)
            Try
                For i = 0 To GetNumberOfStages()
                    cp.Walls(0).Stages(i).DR_Side = Walls(0).Stages(i).DR_Side
                Next
                If UseRightWall = True Then
                    For i = 0 To GetNumberOfStages()
                        cp.Walls(1).Stages(i).DR_Side = Walls(1).Stages(i).DR_Side
                    Next
                End If
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Stages are rechecked once for the whole section, then stages and items once per wall
        ''' index 0 To GetNumberOfWalls().
        ''' </summary>
        Public Sub RecheckSurfacesAndItems(ByRef ModTopo As CountryLookup.ProjectModel)
            StageArrayUtils.Recheck_Stages(ProjectInfo, Me, ModTopo)
            For j = 0 To GetNumberOfWalls()
                StageArrayUtils.Recheck_StagesAndItems(Me, j, ModTopo)
            Next

        End Sub
        ''' <summary>
        ''' Re-places the items that stand on wall wallIndex after its X was set (oldX is the X it
        ''' had): the surcharges on the wall follow its face, the surface surcharges of its stages move
        ''' with it by the shift, the supports' and wall elements' lengths are rechecked
        ''' (checkWallTypes as ExamineSupportAndWallElementLengths takes it) and, when recheckStages,
        ''' the stage surfaces and items; the section's links last (sectionIndex of the project).
        ''' </summary>
        Public Sub ExamineWallItems(ByRef wall As WallAnalysis.RetainingWall, ByVal wallIndex As Integer, ByVal oldX As Double, ByVal checkWallTypes As Boolean, ByVal recheckStages As Boolean, ByRef project As CountryLookup.ProjectModel, ByVal sectionIndex As Integer)
            ' shift is how far the wall moved. Example: oldX 2.0 and a new X of 5.5 give shift
            ' 3.5, so a surface surcharge with X1 4 and X2 6 moves to 7.5 and 9.5.
            Dim shift As Double = wall.X - oldX
            For Each sur As SurchargeCalculations.Surcharge In Surcharges
                If sur.WallIndex <> wallIndex Then Continue For
                ' Surcharges of other walls are skipped. A zero shift leaves surface surcharges
                ' where they are.
                If sur.IsOnWall Then
                    ExamineWallSurchargeLocations(sur, project)
                ElseIf shift <> 0 Then
                    sur.X1 += shift
                    sur.X2 += shift
                End If
            Next
            ExamineSupportAndWallElementLengths(checkWallTypes, project)
            If recheckStages Then RecheckSurfacesAndItems(project)
            ' A negative sectionIndex skips the link check.
            If sectionIndex >= 0 Then
                SummaryTableBuilder.ExamineAllLinks(sectionIndex, project.DesignSections)
            End If
        End Sub
        ''' <summary>
        ''' The list holds distinct section indexes: first the walls' MyWallIndex values in
        ''' first-seen order, then any anchor WallProperty entries not yet present. Example: walls
        ''' with 3 and 3, plus an anchor listing 3 and 5, give {3, 5}.
        ''' </summary>
        Public Function ListOfWallSections() As List(Of Integer)
            Dim wsections As New List(Of Integer)
            For j = 0 To GetNumberOfWalls()
                If wsections.Contains(Walls(j).MyWall.MyWallIndex) = False Then
                    wsections.Add(Walls(j).MyWall.MyWallIndex)
                End If

            Next


            ' Anchors whose WallProperty is Nothing add nothing.
            For Each element In Anchors
                If element.WallProperty Is Nothing = False Then
                    For Each k In element.WallProperty
                        If wsections.Contains(k) = False Then
                            wsections.Add(k)
                        End If
                    Next
                End If
            Next

            Return wsections
        End Function
        Public Sub RecheckSurfaceCoordinatesForTwoWalls(ByRef ProjInfo As ProjectInfoHelper.ProjectInfo2)
            ' A wall upper bound of 0 means only wall 0 exists, so there is no second wall to fit.
            If GetNumberOfWalls() = 0 Then Exit Sub

            Dim k As Integer
            Dim nps As Integer
            ' When the project's right edge lies beyond wall 1's right face, each stage's last
            ' right-surface point is moved to that edge.
            If ProjInfo.Right > Walls(1).MyWall.X + Walls(1).MyWall.WallWidth() Then
                For j = 0 To GetNumberOfStages()
                    nps = Walls(1).Stages(j).RightSurface.GetUpperBound(0)
                    Walls(1).Stages(j).RightSurface(nps).X = ProjInfo.Right
                Next

                Try
' Points 1 to k-1 at or past the last point are erased, and point 0 is never erased here. After
' each erase the scan restarts at the first stage, because the array has shrunk. Example: X 10,
' 12, 30, 40 with Right 25 becomes 10, 12, 30, 25, and then 30 is erased.
Begin0:
                    For j = 0 To GetNumberOfStages()
                        k = Walls(1).Stages(j).RightSurface.GetUpperBound(0)
                        If k > 1 Then
                            For no = 1 To k - 1
                                If Walls(1).Stages(j).RightSurface(no).X >= Walls(1).Stages(j).RightSurface(k).X Then
                                    Erase_SurfacePoint(Walls(1).Stages(j), no, False)
                                    GoTo Begin0
                                End If
                            Next

                        End If
                    Next
                Catch ex As Exception

                End Try
            End If

        End Sub

        ''' <summary>
        ''' The ground profile view is set to the project's left, right, top and bottom edges.
        ''' </summary>
        Public Sub ResetGlobalXY()

            GroundProfile.Xmax = ProjectInfo.Right
            GroundProfile.Xmin = ProjectInfo.Left


            GroundProfile.Ymax = ProjectInfo.Top
            GroundProfile.Ymin = ProjectInfo.Bottom

        End Sub

        ''' <summary>
        ''' Returns 0, or 1 when UseSprings is set, or 2 when IsLocked is set. IsLocked wins when
        ''' both are set, because it is tested last.
        ''' </summary>
        Public Function GeneneralAnalysisTypeIndex() As Integer
            Dim i As Double = 0

            If UseSprings = True Then i = 1
            If IsLocked = True Then i = 2

            Return i
        End Function
        ''' <summary>
        ''' Sets to True the flag that matches ord, using the same numbering as
        ''' GeneneralAnalysisTypeIndex. Other flags are not cleared, and any other ord changes
        ''' nothing.
        ''' </summary>
        Public Sub ApplyGeneralHigherOrderAnalysis(ByRef ord As Integer)
            Dim presovano As Boolean = True

            Select Case ord
                Case 0
                    UseConventional = presovano
                Case 1
                    UseSprings = presovano
                Case 2
                    IsLocked = presovano


            End Select
        End Sub
        ''' <summary>
        ''' For each wall, the interface value of its wall type class is taken at the scaled width
        ''' and beam depth. Only analysis kinds 1 and 3 write it to the wall; any other kind changes
        ''' nothing.
        ''' </summary>
        Public Sub ApplyWallFrictionBasedOnAnalysisAndWAll(ByRef i_Analysis As Integer, ByRef ModTopo As CountryLookup.ProjectModel)

            For j = 0 To GetNumberOfWalls()
                Dim awall As WallDesign.Wall = GetWallSection(j, ModTopo)
                Dim h As Double = awall.Beam.D
                Dim wg = awall.Width * ProjectInfo.Scale
                Dim dfrelative As Double = WallTypeCatalog.WallTypeClasses(awall.WallTypeClassIndex).ReturnInterfaceR(wg, h, ProjectInfo.Alignment)
                ' Math.Round with zero digits uses banker's rounding. Example: 66.5 becomes 66 and
                ' 67.5 becomes 68.
                dfrelative = dfrelative * DDelta
                dfrelative = Math.Round(dfrelative, 0)
                ' Kind 1 caps the value and sets a separate active friction of ODAK times it. Kind
                ' 3 turns off the separate active friction and sets only DFRP.
                Select Case i_Analysis
                    Case 1

                        dfrelative = Math.Min(dfrelative, dfcap) 'Prekid
                        Walls(j).MyWall.DFrictionType = 1
                        Walls(j).MyWall.OptUseDifferentActiveDelta = True
                        Walls(j).MyWall.DFRP = dfrelative
                        Walls(j).MyWall.DFR_AP = Math.Round(ODAK * dfrelative, 0)
                    Case 3
                        'nulti lateralni
                        Walls(j).MyWall.DFrictionType = 1
                        Walls(j).MyWall.OptUseDifferentActiveDelta = False
                        Walls(j).MyWall.DFRP = dfrelative
                End Select

            Next

        End Sub
        ''' <summary>
        ''' Scans from the last stage down to stage 1, skipping stage 0. Returns True at the first
        ''' stage where wall 0's DR_Side is -1 and wall 1's is 1; this needs a second wall.
        ''' </summary>
        Public Function SecondWallCanOptEmbed() As Boolean
            For j = GetNumberOfStages() To 1 Step -1
                If Walls(0).Stages(j).DR_Side = -1 And Walls(1).Stages(j).DR_Side = 1 Then

                    Return True 'Klasificiraj je kao hibridnu...

                End If

            Next
            Return False
        End Function
        ''' <summary>
        ''' Counts walls using RT wall iRT across all sections except iSection's parent and any
        ''' section with LinkToDesignSection set. Example: two such sections with one wall each on
        ''' RT wall 2 give 2.
        ''' </summary>
        Public Shared Function NumberOfParentDSusingSameRTwall(ByRef s() As DesignSection, ByRef iSection As Integer, ByRef iRT As Integer) As Integer
            Dim ireturn As Integer = 0
            Dim iParent As Integer = MOD_DesignSection.GetMyDSparent(s, iSection)
            For j = 0 To s.GetUpperBound(0)
                If j <> iParent AndAlso s(j).LinkToDesignSection = False Then 'ovo je onaj koji se moze linkat, ali nije ishodiste
                    For iW = 0 To s(j).GetNumberOfWalls()
                        If s(j).MyWall(iW).UseRT_Wall = True AndAlso s(j).MyWall(iW).MyRT_WallIndex = iRT Then
                            ireturn += 1
                        End If
                    Next
                End If
            Next

            Return ireturn
        End Function

        ''' <summary>
        ''' Returns two nodes at the wall's top for its two faces, in plan coordinates.
        ''' </summary>
        Public Function GetGlobalWallCoordinates(ByRef iWall As Integer, ByRef ModTopo As CountryLookup.ProjectModel) As List(Of NodeTools.Node)
            Dim newcoordinates As New List(Of NodeTools.Node)
            Dim wallwidth As Double = GetWallSection(iWall, ModTopo).W

            ' With no angle, the wall's own X and Y are used. Otherwise the offset from wall 0's X
            ' is laid along AngleFromY from wall 0's plan point. Example: 90°, wall 0 at (0, 0),
            ' this wall at X 4 with width 1 gives about (0, 4) and (0, 5).
            If Me.AngleFromY = 0.0# Then

                newcoordinates.Add(New NodeTools.Node(False) With {.X = Walls(iWall).MyWall.X, .Y = Walls(iWall).MyWall.Y, .Z = Walls(iWall).MyWall.Top})
                newcoordinates.Add(New NodeTools.Node(False) With {.X = Walls(iWall).MyWall.X + wallwidth, .Y = Walls(iWall).MyWall.Y, .Z = Walls(iWall).MyWall.Top})
            Else
                Dim nG, mg As Double

                Dim rAngl = GeometryHelpers.ToRadians(AngleFromY)

                'leftSurfaceLine - x razmak, relativan od glavice zida, pretvoriti u globalne...
                mg = Walls(0).MyWall.X + (Walls(iWall).MyWall.X - Walls(0).MyWall.X) * Math.Cos(rAngl)
                nG = Walls(0).MyWall.Y + (Walls(iWall).MyWall.X - Walls(0).MyWall.X) * Math.Sin(rAngl)
                newcoordinates.Add(New NodeTools.Node(False) With {.X = mg, .Y = nG, .Z = Walls(iWall).MyWall.Top})
                mg += wallwidth * Math.Cos(rAngl)
                nG += wallwidth * Math.Sin(rAngl)
                newcoordinates.Add(New NodeTools.Node(False) With {.X = mg, .Y = nG, .Z = Walls(iWall).MyWall.Top})

                'prave koordinate na povrsini na lijevoj strani
            End If


            Return newcoordinates
        End Function
        ''' <summary>
        ''' Each wall's ForcePoints are replaced by its two global top nodes.
        ''' </summary>
        Public Sub SetGlobalXYcoordinatesForAllWalls(ByRef ModTopo As CountryLookup.ProjectModel)

            For j = 0 To GetNumberOfWalls()
                Walls(j).MyWall.ForcePoints = GetGlobalWallCoordinates(j, ModTopo)
            Next

        End Sub
        ''' <summary>
        ''' Draws the section line from the project's left edge to its right edge, then the end
        ''' arrows, the path stored in DesignInfo.Path, and a short tick across the line at each
        ''' wall.
        ''' </summary>
        Public Sub DrawSectionOnPlan(ByRef gr As Graphics, ByRef sNav As GraphDrawing2.GraphSettings, ByRef u As Pen, ByRef xView As Integer, ByRef Yview As Integer, ByRef txtIndex As Integer)
            Dim i As Integer
            Dim Xco(2), Yco(2) As Double

            Dim sLineRAD As Double
            'leftSurfaceLine - x razmak, relativan od glavice zida, pretvoriti u globalne...

            sLineRAD = GeometryHelpers.ToRadians(AngleFromY)
            ' The line's ends lie at Left and Right, measured along the section from wall 0's X
            ' and rotated by AngleFromY about wall 0's plan point.
            Xco(0) = Walls(0).MyWall.X + (ProjectInfo.Left - Walls(0).MyWall.X) * Math.Cos(sLineRAD)
            Yco(0) = Walls(0).MyWall.Y + (ProjectInfo.Left - Walls(0).MyWall.X) * Math.Sin(sLineRAD) 'Pregledna
            Xco(1) = Walls(0).MyWall.X + (ProjectInfo.Right - Walls(0).MyWall.X) * Math.Cos(sLineRAD)
            Yco(1) = Walls(0).MyWall.Y + (ProjectInfo.Right - Walls(0).MyWall.X) * Math.Sin(sLineRAD) 'Pregledna

            Dim axy(2) As Point

            For i = 0 To 1

                ' Model to pixel: x grows with X from sNav.Xmin, and y grows downward from
                ' sNav.Ymax, each multiplied by its scale.
                axy(i).X = xView + ((Xco(i) - sNav.Xmin) * sNav.XScale) 'zadrzi pomak iz prave pozicije
                axy(i).Y = xView + (sNav.Ymax - Yco(i)) * sNav.YScale 'zadrzi pomak iz prave pozicije

            Next
            gr.DrawLine(u, axy(0), axy(1))

            'center of arrow:
            Dim Xsize As Double
            Xsize = SECTION_DISTANCE_BETWEEN_HORIZONTAL_AND_VERTICAL_TEXT
            ' A UnitSystem above 0 switches to the larger US arrow size.
            If ProjectInfo.UnitSystem > 0 Then Xsize = SECTION_DISTANCE_BETWEEN_HORIZONTAL_AND_VERTICAL_TEXT_US
            'Ovo su metri
            Dim hUnit As Double = Xsize * 2.0# * sNav.XScale

            Dim WallWidth As Double = SECTION_WIDTH_OF_LINKING_LINE * Xsize * sNav.XScale
            ' Example: Xsize 1 and XScale 3 give hUnit 6 pixels, which is above the threshold of
            ' 4, so the arrows are drawn. At XScale 1.5, hUnit is 3 and they are omitted.
            If hUnit > MIN_PIXEL_DISPLAY_DISTANCE_CC Then
                GraphDrawing2.Draw_Arrow_From(gr, WallWidth, axy(0).X, axy(0).Y, hUnit, sLineRAD + Math.PI / 2, txtIndex, True, u, UnitConversions.ValueFont)
                GraphDrawing2.Draw_Arrow_From(gr, WallWidth, axy(1).X, axy(1).Y, hUnit, sLineRAD + Math.PI / 2, txtIndex, True, u, UnitConversions.ValueFont)
            End If


            ' The four points run from a point hUnit pixels off the first end, to that end, to the
            ' matching offset point at the other end, and on to that end. Y is subtracted because
            ' screen y grows downward. Widen gives the path the pen's thickness.
            Dim arwGPa(3) As Point

            arwGPa(0) = axy(0)
            arwGPa(1) = axy(0)
            arwGPa(2) = axy(1)
            arwGPa(3) = axy(1)
            arwGPa(0).X += hUnit * Math.Cos(sLineRAD + Math.PI / 2)
            arwGPa(0).Y += -hUnit * Math.Sin(sLineRAD + Math.PI / 2)

            'njajdesne tackice da bude s druge strane?
            arwGPa(2).X += hUnit * Math.Cos(sLineRAD + Math.PI / 2)
            arwGPa(2).Y += -hUnit * Math.Sin(sLineRAD + Math.PI / 2)

            Me.DesignInfo.Path = New Drawing2D.GraphicsPath
            Me.DesignInfo.Path.AddLines(arwGPa)
            Me.DesignInfo.Path.Widen(u)


            ' At each wall, a tick 2 × Xsize long in model units is drawn across the section line,
            ' centred on the wall's point along it.
            For mn = 0 To GetNumberOfWalls()
                Xco(0) = Walls(0).MyWall.X + (Walls(mn).MyWall.X - Walls(0).MyWall.X) * Math.Cos(sLineRAD)
                Yco(0) = Walls(0).MyWall.Y + (Walls(mn).MyWall.X - Walls(0).MyWall.X) * Math.Sin(sLineRAD)

                Xco(1) = Xco(0) + Xsize * Math.Cos(sLineRAD + Math.PI / 2)
                Yco(1) = Yco(0) + Xsize * Math.Sin(sLineRAD + Math.PI / 2)

                Xco(0) = Xco(0) - Xsize * Math.Cos(sLineRAD + Math.PI / 2)
                Yco(0) = Yco(0) - Xsize * Math.Sin(sLineRAD + Math.PI / 2)

                For i = 0 To 1

                    axy(i).X = xView + ((Xco(i) - sNav.Xmin) * sNav.XScale) 'zadrzi pomak iz prave pozicije
                    axy(i).Y = xView + (sNav.Ymax - Yco(i)) * sNav.YScale 'zadrzi pomak iz prave pozicije
                Next

                gr.DrawLine(u, axy(0), axy(1))
            Next
        End Sub
        ''' <summary>
        ''' Draws every section not linked to another, passing its array index as the text index for
        ''' its arrows.
        ''' </summary>
        Public Shared Sub DrawSectionsOnPlan(ByRef gr As Graphics, ByRef sNav As GraphDrawing2.GraphSettings, ByRef u As Pen, ByRef xView As Integer, ByRef yView As Integer, ByRef iSection() As DesignSection)
            For j = 0 To iSection.GetUpperBound(0)
                If iSection(j).LinkToDesignSection = False Then iSection(j).DrawSectionOnPlan(gr, sNav, u, xView, yView, j)

            Next
        End Sub

        ''' <summary>
        ''' Only when UnitConversions.IsDirty is set, conventional analysis becomes the only
        ''' analysis flag that is on.
        ''' </summary>
        Public Sub ApplyOnlyLEM()
            If UnitConversions.IsDirty = True Then
                UseConventional = True
                UseSprings = False
                IsLocked = False
            End If
        End Sub
        ''' <summary>
        ''' Sets FE_resetdisps on wall 0, stage 0 of every section in the array.
        ''' </summary>
        Public Shared Sub ResetFEdisplacements(ByRef xDL_StageSection() As DesignSection)
            For j = 0 To xDL_StageSection.GetUpperBound(0)
                xDL_StageSection(j).Walls(0).Stages(0).FE_resetdisps = True
            Next
        End Sub
        ''' <summary>
        ''' Unit system 0 gets the metric grid with day-first labels, and 3 and above get the US
        ''' values with month-first labels. Systems 1 and 2 keep their current grid fields.
        ''' </summary>
        Public Sub SetDefaultGraphSettingsEtc(ByRef ModTopo As CountryLookup.ProjectModel)

            UnitConversions.SetDefaultGlobal(GroundProfile, Geometry)

            With GroundProfile

                Select Case Geometry.UnitSystem
                    Case 0
                        .MinValue = UnitConversions.DEFAULT_ZOOM_IN_M
                        .MaxValue = UnitConversions.TD_VIEW_HEIGHT_IN_M
                        .Offset = UnitConversions.DEFAULT_ZOOM_IN_M
                        .Spacing = UnitConversions.TD_VIEW_HEIGHT_IN_M

                        .XLabel = "dd.MM.yy"
                        .YLabel = "dd.MM.yy"

                    Case Is >= 3
                        .MinValue = SECTION_DEFAULT_ZOOM_US
                        .MaxValue = SECTION_NIVELETA_HIGHT_US
                        .Offset = SECTION_DEFAULT_ZOOM_US
                        .Spacing = SECTION_NIVELETA_HIGHT_US

                        .XLabel = "MM/dd/yy"
                        .YLabel = "MM/dd/yy"

                End Select
            End With

            ' ProjectInfo is taken from Geometry before stages are rechecked, and the view extents
            ' follow Geometry. A failure stops here and keeps the extents set so far.
            Try

                ProjectInfo = Geometry
                StageArrayUtils.Recheck_Stages(Me.ProjectInfo, Me, ModTopo)
                GroundProfile.Xmin = Geometry.Left
                GroundProfile.Xmax = Geometry.Right
                GroundProfile.Ymax = Geometry.Top
                GroundProfile.Ymin = Geometry.Bottom


            Catch ex As Exception


            End Try
            UnitConversions.SetDefaultGlobal(GroundProfile, Geometry)

            With Me
                ' ReDim Preserve keeps element 0 and drops any others, so one default series style
                ' remains.
                ReDim Preserve .SoilLayers(0)
                .SoilLayers(0).ShowLine = True
                .SoilLayers(0).ShowSymbols = True
                .SoilLayers(0).UseBackColor = False
                .SoilLayers(0).Title = "Pregled"
                .SoilLayers(0).LineColor = Color.Black
                .SoilLayers(0).MarkerSize = 16
                .SoilLayers(0).ShowDataLabels = False
                .SoilLayers(0).ShowCaption = False
                .SoilLayers(0).LineWidth = 4
                .SoilLayers(0).LinePen = New Pen(Color.Black)
                .SoilLayers(0).LinePen.Width = 2 'px

            End With

        End Sub

        ''' <summary>
        ''' Returns True at the first OCR above 1. It checks the custom surface lines when
        ''' UseCustomLineMode is set, and otherwise the layers of the boring at BoringIndex. An
        ''' out-of-range index or a Nothing list is swallowed and gives False.
        ''' </summary>
        Public Function RecommendApplyFEMko(ByRef borings As List(Of BoringHelpers.Boring)) As Boolean
            Try
                If UseCustomLineMode = True Then
                    For Each sl In Me.SurfaceLines
                        If sl.OCR > 1.0# Then Return True
                    Next
                Else
                    For js As Integer = 0 To borings(BoringIndex).Layers.Count - 1
                        If borings(BoringIndex).Layers.Item(js).OCR > 1.0# Then Return True
                    Next

                End If


            Catch ex As Exception

            End Try
            Return False
        End Function

        '===================================================

    End Class

End Module
