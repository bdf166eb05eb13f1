Partial Module WalerAnalysis
    Partial Public Class Waler






        ''' <summary>
        ''' Draws one dashed marker per entry of LocationList, where each entry is a distance along
        ''' the line from n1 towards n2. The base point is n1 advanced by that distance at angle
        ''' alpha. The tip is the base shifted by the scaled offset, with sin(alpha) added to X and
        ''' cos(alpha) added to Y. For example, with alpha = 0, n1 at (0,0), a location of 2 and an
        ''' offset times zoom of 0.5, the line runs from (2,0) to (2,0.5). That is square to a
        ''' horizontal waler.
        ''' </summary>
        Public Sub DrawMomentJoints(ByRef g As Graphics, ByRef n1 As NodeTools.Node, ByRef n2 As NodeTools.Node, ByRef MyProj As GraphDrawing2.GraphSettings, ByRef Ole As ProjectInfoHelper.ProjectInfo2, ByRef LocStart As Double, ByRef LocTop As Double, ByRef MyWallPerimeterOffset As Double, ByRef InvertPerimeterOffset As Boolean, ByRef Zoom_Factor As Double)
            ' With no locations there is nothing to draw, so the method returns before the pen is
            ' created.
            If Me.LocationList.Count = 0 Then Exit Sub
            ' The angle of the n1-to-n2 direction measured from the X axis. It is computed once
            ' because every marker lies on the same straight line.
            Dim alpha As Double = GeometryHelpers.FindAnglefromX(n1, n2)
            Dim myPen As New Pen(Brushes.Black)
            myPen.DashStyle = Drawing2D.DashStyle.Dash
            For i = 0 To Me.LocationList.Count - 1
                Dim x1 As Double = n1.X + Me.LocationList(i) * Math.Cos(alpha)
                Dim x2 As Double = n1.X + Me.LocationList(i) * Math.Cos(alpha) + MyWallPerimeterOffset * Zoom_Factor * Math.Sin(alpha)
                Dim y1 As Double = n1.Y + Me.LocationList(i) * Math.Sin(alpha)
                Dim y2 As Double = n1.Y + Me.LocationList(i) * Math.Sin(alpha) + MyWallPerimeterOffset * Zoom_Factor * Math.Cos(alpha)
                ' Model-to-pixel mapping shared by every drawing routine here. X is measured from
                ' Xmin and Y from Ymax, so screen Y grows downward while model Y grows upward.
                ' Assigning the Double result to Integer rounds it to the nearest pixel.
                Dim px1 As Integer = LocStart + (x1 - MyProj.Xmin) * MyProj.XScale
                Dim px2 As Integer = LocStart + (x2 - MyProj.Xmin) * MyProj.XScale
                Dim py1 As Integer = LocTop + (MyProj.Ymax - y1) * MyProj.YScale
                Dim py2 As Integer = LocTop + (MyProj.Ymax - y2) * MyProj.YScale
                g.DrawLine(myPen, px1, py1, px2, py2)
            Next

        End Sub

        ''' <summary>
        ''' Returns a plan width whose source depends on WalerSectionType. Type 0 is a wale section,
        ''' whose width is computed at the support angle and may be adjusted for a cap beam. Type 1
        ''' is the primary beam depth D of a jack beam. Type 2 is the depth of a timber section. Any
        ''' other type leaves the result at 0. The value is returned boxed as Object.
        ''' </summary>
        Public Function WaleSegment_PlanWidth(ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection), ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef AllWallPerimeters As List(Of WallModel.WallPerimeter), ByRef AllWaler_Sections As List(Of BeamJackModule.JackBeam), ByRef AllWaler_Generic_Sections As List(Of TimberSectionLibrary.TimberSection), ByRef MyProj As CountryLookup.ProjectModel) As Object
            'Finds the waler section plan width
            'If the waler is selected and is vertical to the wall, then the value returned is the waler head in the y-direction. 

            Dim DSindex As Integer, SPindex As Integer, WLindex As Integer
            Dim WalerIsVertical As Boolean
            ' Defaults to 90 degrees. This value is kept unless the support is type 0 and the wale
            ' level uses Auto_Angle.
            Dim WalerAngle As Double = 90 * DegreestoRadians
            ' If any lookup in this block throws, indices already assigned keep their values and
            ' later ones stay 0. The angle stays at 90 degrees and the waler is treated as not
            ' vertical. The code below still runs with those values.
            Try
                DSindex = AllWallPerimeters(Me.WP_Index).DS_Index
                SPindex = Me.SP_Index
                WLindex = Me.WL_Index
                If DesignSections(DSindex).Supports2(SPindex).Type = 0 AndAlso NewSoldierPile_Levels(WLindex).Auto_Angle Then
                    WalerAngle = DesignSections(DSindex).Supports2(SPindex).Angle
                    ' The support angle is turned into its complement. For example, a support at
                    ' 30 degrees gives a waler angle of 60 degrees, expressed in radians.
                    WalerAngle = 90 * DegreestoRadians - WalerAngle
                    WalerIsVertical = True
                End If
            Catch ex As Exception

            End Try
            Dim ThisWaler_Length As Double

            Select Case Me.WalerSectionType
                Case 0
                    ThisWaler_Length = WaleSectionModule.WaleSection_PlanWidth(NewSoldierPile_Levels(WLindex), WalerAngle, WalerIsVertical)
                    ' Only a cap beam whose wale level is Type 1 is reduced by the wall width.
                    ' Because `And` is used rather than `AndAlso`, the level's Type is read even
                    ' when IsCapBeam is False.
                    If Me.IsCapBeam And NewSoldierPile_Levels(WLindex).Type = 1 Then
                        Dim i As Integer
                        i = AllWallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).WallIndex
                        ' Wall width is divided by Span before it is combined with the section
                        ' width from WaleSection_PlanWidth.
                        Dim W As Double = MyProj.DesignSections(DSindex).MyWall(i).WallWidth() / MyProj.GeneralInfo.Span
                        ' Keeps half the section width minus half the wall width. For example, a
                        ' width of 1.0 and W = 0.6 give -0.3 + 0.5 = 0.2.
                        ThisWaler_Length = -W / 2 + ThisWaler_Length / 2
                    End If
                Case 1
                    ThisWaler_Length = AllWaler_Sections(WLindex).PrimaryBeam.D
                Case 2
                    ThisWaler_Length = AllWaler_Generic_Sections(WLindex).Depth
            End Select
            WaleSegment_PlanWidth = ThisWaler_Length
        End Function
        ''' <summary>
        ''' Works out the waler azimuth angle in radians. It starts at 90 degrees. When the support
        ''' is type 0, it becomes 90 degrees minus the support angle (Auto_Angle) or minus the
        ''' level's Beta (manual). A custom angle, when enabled, then replaces either result.
        ''' </summary>
        Public Function WaleSegment_AzAngle(ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection), ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef AllWallPerimeters As List(Of WallModel.WallPerimeter)) As Double
            Dim DSindex As Integer, SPindex As Integer, WLindex As Integer
            Dim Walerangle As Double = 90 * DegreestoRadians
            ' The custom-angle override sits inside this Try. So if an index lookup above it
            ' throws, the override is skipped and 90 degrees is returned.
            Try
                DSindex = AllWallPerimeters(Me.WP_Index).DS_Index
                SPindex = Me.SP_Index
                WLindex = Me.WL_Index
                If DesignSections(DSindex).Supports2(SPindex).Type = 0 Then
                    If NewSoldierPile_Levels(WLindex).Auto_Angle Then
                        Walerangle = DesignSections(DSindex).Supports2(SPindex).Angle
                        Walerangle = 90 * DegreestoRadians - Walerangle
                    Else
                        Walerangle = 90 * DegreestoRadians - NewSoldierPile_Levels(WLindex).Beta
                    End If
                End If
                ' Applied last, so UseCustomAngle wins over both the automatic and the Beta-based
                ' angle. For example, CustomAngle = 45 degrees gives 45 degrees.
                If Me.UseCustomAngle Then Walerangle = 90 * DegreestoRadians - Me.CustomAngle
            Catch ex As Exception
            End Try
            Return Walerangle
        End Function


        ''' <summary>
        ''' Returns the waler plan width and also writes the angle to use back through the ByRef
        ''' WalerAngle. The width comes from WaleSection_PlanWidth at the support-derived angle. It
        ''' is then scaled by the resource factor for single Type 0 beams, and in every non-vertical
        ''' case. WalerAngle is set to the support-derived angle only for a vertical waler whose
        ''' level is Type 0, or Type 1 with multiple beams. Otherwise it stays at 90 degrees.
        ''' </summary>
        Public Function WaleSegment_HeaderOffsetAndAngle(ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection), ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef AllWallPerimeters As List(Of WallModel.WallPerimeter), ByRef WalerAngle As Double) As Double
            'Find the waler section plan width
            'If the waler is selected and is vertical to the wall, then the value returned is the waler head in the y-direction. 
            Dim DSindex As Integer, SPindex As Integer, WLindex As Integer
            Dim WalerIsVertical As Boolean

            Dim MyWalerAngle As Double = 90 * DegreestoRadians
            ' The caller's angle is reset here so that every exit path leaves a defined value in
            ' it, even when the Try below fails.
            WalerAngle = 90 * DegreestoRadians
            Try
                DSindex = AllWallPerimeters(Me.WP_Index).DS_Index
                SPindex = Me.SP_Index
                WLindex = Me.WL_Index
                ' WalerIsVertical is set only for a type 0 support whose level uses Auto_Angle. A
                ' manual Beta does not count as vertical here.
                If DesignSections(DSindex).Supports2(SPindex).Type = 0 Then
                    If NewSoldierPile_Levels(WLindex).Auto_Angle Then
                        MyWalerAngle = DesignSections(DSindex).Supports2(SPindex).Angle
                        MyWalerAngle = 90 * DegreestoRadians - MyWalerAngle
                        WalerIsVertical = True
                    End If
                End If
            Catch ex As Exception

            End Try
            Dim ThisWaler_Length As Double
            ' Uses WLindex as left by the Try block, which is 0 if the perimeter lookup threw
            ' first.
            ThisWaler_Length = WaleSectionModule.WaleSection_PlanWidth(NewSoldierPile_Levels(WLindex), MyWalerAngle, WalerIsVertical)
            'Here we Must Also check if the waler plane is cutting the pile or is offset to the stick
            'If the waler plan width is less than the stick offset..then not only the waler plan width is to be changed
            'but also the waler should be positioned differently so 
            'It is determined here AND passed back to the calling procedure
            If WalerIsVertical Then
                Try
                    ' For a single beam, only level Type 0 scales the width and passes the angle
                    ' back. A single Type 1 level leaves both the width and the returned angle
                    ' unchanged.
                    If Not NewSoldierPile_Levels(WLindex).UseMultipleBeams Then
                        If NewSoldierPile_Levels(WLindex).Type = 0 Then
                            ThisWaler_Length = ThisWaler_Length * BinaryResources.GetDouble(1)
                            WalerAngle = MyWalerAngle
                        End If
                        If NewSoldierPile_Levels(WLindex).Type = 1 Then
                        End If
                    Else
                        ' With multiple beams the width is never scaled. Both level Type 0 and
                        ' Type 1 pass the computed angle back.
                        If NewSoldierPile_Levels(WLindex).Type = 0 Then
                            WalerAngle = MyWalerAngle
                        End If
                        If NewSoldierPile_Levels(WLindex).Type = 1 Then
                            WalerAngle = MyWalerAngle
                        End If
                    End If
                Catch ex As Exception

                End Try
            Else
                ' A non-vertical waler always gets the resource scale factor. WalerAngle remains
                ' at the 90 degrees set at the start.
                ThisWaler_Length = ThisWaler_Length * BinaryResources.GetDouble(1)
                MyWalerAngle = 90 * DegreestoRadians
            End If

            WaleSegment_HeaderOffsetAndAngle = ThisWaler_Length
        End Function
        ''' <summary>
        ''' Draws the spacing dimensions for the stick waler between the project's start and end
        ''' nodes. It skips the drawing when the waler's on-screen length, plan distance times
        ''' XScale, falls below a resource threshold.
        ''' </summary>
        Public Sub DrawMyDimensions(ByRef g As Graphics, ByRef MyProj As GraphDrawing2.GraphSettings, ByRef LocStart As Integer, ByRef LocTop As Integer, ByRef Y_Min As Integer, ByRef Y_Max As Integer, ByRef MyDeepExcavation As CountryLookup.ProjectModel)
            Dim AllN1N2 As List(Of NodeTools.Node) = GetStartEndNodes(MyDeepExcavation.Nodes, MyDeepExcavation.Connectors, MyDeepExcavation.WallPerimeters, MyDeepExcavation.Walers, True)
            If GeometryHelpers.Node_DistancePlan(AllN1N2(0), AllN1N2(1)) * MyProj.XScale < BinaryResources.GetDouble(195) Then Exit Sub
            Call DrawMyDimensions(g, MyProj, LocStart, LocTop, Y_Min, Y_Max, AllN1N2(0), AllN1N2(1), MyDeepExcavation, True)
        End Sub

        ''' <summary>
        ''' Draws a chain of red dimensions along N1 to N2, one per gap between consecutive
        ''' positions. Positions of struts, anchors and similar items come from
        ''' PositionAllAStrutAnchorWalerExtendedArrays. The full waler length is then appended, and
        ''' the list is sorted and de-duplicated. Each label is the distance between neighbouring
        ''' positions, rounded, followed by the project's Panel text.
        ''' </summary>
        Public Sub DrawMyDimensions(ByRef g As Graphics, ByRef MyProj As GraphDrawing2.GraphSettings, ByRef LocStart As Integer, ByRef LocTop As Integer, ByRef Y_Min As Integer, ByRef Y_Max As Integer, ByRef N1 As NodeTools.Node, ByRef N2 As NodeTools.Node, ByRef MyDeepExcavation As CountryLookup.ProjectModel, ByVal IsStickWaler As Boolean)
            ' The arrays start with one element each, index 0, and are passed ByRef so the
            ' positioning routine can resize and fill them.
            Dim myLocation(0) As Double
            Dim myDirection(0) As Integer
            Dim myTransperancy(0) As Integer
            Dim LocationByTag(0) As Integer
            myDirection(0) = BinaryResources.GetInt(3)      'This is the waler barce direction for the direction of dimension

            Dim X_start As New Double
            Dim X_end As New Double
            Dim Y_start As New Double
            Dim Y_end As New Double
            Dim i As Integer

            X_start = N1.X
            X_end = N2.X
            Y_start = N1.Y
            Y_end = N2.Y
            'This only draws the dimension along the length of the waler
            Dim Waler_Length As Double = Math.Sqrt((X_end - X_start) ^ 2 + (Y_end - Y_start) ^ 2)

            Call PositionAllAStrutAnchorWalerExtendedArrays(MyDeepExcavation, Y_Min, myLocation, myDirection, myTransperancy, Y_Max, LocationByTag, MyDeepExcavation.Nodes, MyDeepExcavation.Connectors, MyDeepExcavation.WallPerimeters, MyDeepExcavation.Walers, IsStickWaler, Waler_Length)

            ' Grows every parallel array by one slot, keeping existing entries, so the waler end
            ' can be added as the final position.
            Dim nlocPlus As Integer = myLocation.GetUpperBound(0) + 1
            ReDim Preserve myLocation(nlocPlus)
            ReDim Preserve myDirection(nlocPlus)
            ReDim Preserve myTransperancy(nlocPlus)
            ReDim Preserve LocationByTag(nlocPlus)
            myLocation(nlocPlus) = Waler_Length
            myDirection(nlocPlus) = BinaryResources.GetInt(3)
            ' Sorting and removing duplicates act on myLocation alone. The other parallel arrays
            ' are no longer aligned with it after this, and only myLocation is used below.
            Call GeometryHelpers.Array_Sort(myLocation, False)
            Call GeometryHelpers.Array_removeDuplicate(myLocation)
            ' The upper bound is re-read because removing duplicates can shorten the array.
            nlocPlus = myLocation.GetUpperBound(0)
            Dim New_X_start As New Double
            Dim New_X_end As New Double
            Dim New_Y_start As New Double
            Dim New_Y_end As New Double
            'This draws the red dimension along the waler for stick walers
            New_X_start = X_start
            New_Y_start = Y_start
            ' The chain starts at N1's pixel position. Each later segment begins where the
            ' previous one ended.
            Dim s1 As Double = LocStart + (New_X_start - MyProj.Xmin) * MyProj.XScale
            Dim s2 As Double = LocTop + (MyProj.Ymax - New_Y_start) * MyProj.YScale
            Dim myString As String
            Dim MyWaler_FontSize As Double = BinaryResources.GetDouble(60)
            If MyDeepExcavation.GeneralInfo.UnitSystem > 1 Then MyWaler_FontSize = BinaryResources.GetDouble(83)
            ' The font size is scaled by XScale with its sign flipped, so it follows the zoom of
            ' the drawing.
            MyWaler_FontSize = MyWaler_FontSize * -MyProj.XScale
            '-----------------------------THIS IS THE RED DIMENSION--------------------------
            For i = 1 To nlocPlus
                ' Interpolates the point at distance myLocation(i) along the unit direction from
                ' N1 to N2. A zero Waler_Length makes this division produce NaN or infinity. The
                ' first overload's minimum-length check avoids that only when it is the caller.
                New_X_end = X_start + myLocation(i) * (X_end - X_start) / Waler_Length
                New_Y_end = Y_start + myLocation(i) * (Y_end - Y_start) / Waler_Length
                Dim e1 As Double = LocStart + (New_X_end - MyProj.Xmin) * MyProj.XScale
                Dim e2 As Double = LocTop + (MyProj.Ymax - New_Y_end) * MyProj.YScale
                ' The label is the gap to the previous position. For example, positions 0, 2.5 and
                ' 6 give labels 2.5 and 3.5. The rounded Double is converted to text by
                ' assignment.
                myString = Math.Round((myLocation(i) - myLocation(i - 1)), BinaryResources.GetInt(2))

                myString = myString & MyDeepExcavation.GeneralInfo.Panel
                Call GraphDrawing2.DrawDimension(g, s1, s2, e1, e2, BinaryResources.GetInt(21), MyWaler_FontSize, myString, Color.Red, UnitConversions.LabelFont)
                s1 = e1
                s2 = e2
            Next
            '---------------------------------------------------------------------------------

        End Sub

        ''' <summary>
        ''' Builds the same sorted, de-duplicated position list as DrawMyDimensions, ending with the
        ''' full waler length, but returns it instead of drawing it. IsStickWaler selects which
        ''' start and end nodes are used. The waler's index, looked up by Tag, is passed to the
        ''' positioning routine.
        ''' </summary>
        Public Function ReturnBracingLengthsAlongWaler(ByRef i As Integer, ByRef MyDeepExcavation As CountryLookup.ProjectModel, ByRef IsStickWaler As Boolean) As Double()
            Dim AllN1N2 As List(Of NodeTools.Node) = GetStartEndNodes(MyDeepExcavation.Nodes, MyDeepExcavation.Connectors, MyDeepExcavation.WallPerimeters, MyDeepExcavation.Walers, IsStickWaler)
            Dim myLocation(0) As Double
            Dim myDirection(0) As Integer
            Dim myTransperancy(0) As Integer
            Dim LocationByTag(0) As Integer
            myDirection(0) = BinaryResources.GetInt(3)      'This is the waler barce direction for the direction of dimension

            Dim X_start As New Double
            Dim X_end As New Double
            Dim Y_start As New Double
            Dim Y_end As New Double

            X_start = AllN1N2(0).X
            X_end = AllN1N2(1).X
            Y_start = AllN1N2(0).Y
            Y_end = AllN1N2(1).Y
            Dim Waler_Length As Double = Math.Sqrt((X_end - X_start) ^ 2 + (Y_end - Y_start) ^ 2)
            ' Index of this waler within the project's Walers list, found by matching its Tag.
            Dim idx_ByTag As Integer = ReturnIndexFromTag(MyDeepExcavation.Walers, Me.Tag)

            PositionAllAStrutAnchorWalerExtendedArrays(MyDeepExcavation, i, myLocation, myDirection, myTransperancy, idx_ByTag, LocationByTag, MyDeepExcavation.Nodes, MyDeepExcavation.Connectors, MyDeepExcavation.WallPerimeters, MyDeepExcavation.Walers, IsStickWaler, Waler_Length)

            Dim nlocPlus As Integer = myLocation.GetUpperBound(0) + 1
            ReDim Preserve myLocation(nlocPlus)
            ReDim Preserve myDirection(nlocPlus)
            ReDim Preserve myTransperancy(nlocPlus)
            ReDim Preserve LocationByTag(nlocPlus)
            myLocation(nlocPlus) = Waler_Length
            myDirection(nlocPlus) = BinaryResources.GetInt(3)
            Call GeometryHelpers.Array_Sort(myLocation, False)
            Call GeometryHelpers.Array_removeDuplicate(myLocation)
            nlocPlus = myLocation.GetUpperBound(0)
            Return myLocation
        End Function
        ''' <summary>
        ''' Chooses which stress check to shade from the display flags, then delegates to the full
        ''' overload. The flags are tested in order, so ShowDimensionLines overrides
        ''' ShowAnnotations, which overrides ShowCentroids. If none is set, the option stays 0.
        ''' </summary>
        Public Sub DrawStressCheck(ByRef g As Graphics, ByRef ShadeId As Integer, ByRef NewSoldierPile_Sections As List(Of WaleSectionModule.WaleSection), ByRef All_Plan_Perimeters As List(Of WallModel.WallPerimeter), ByRef AllNodes As List(Of NodeTools.Node), ByRef MyProj As GraphDrawing2.GraphSettings, ByRef MyOle As ProjectInfoHelper.ProjectInfo2, ByRef LocStartMyWall As Double, ByRef LocTopMyWall As Double, ByRef MyExcavStage As List(Of GeometryHelpers.NodeWithLayers), ByRef MyAllWaler_Sections As List(Of BeamJackModule.JackBeam), ByRef MyDeepExcavation As CountryLookup.ProjectModel)
            Dim GradientOption As Integer

            If UnitConversions.ShowCentroids Then GradientOption = 0
            If UnitConversions.ShowAnnotations Then GradientOption = 1
            If UnitConversions.ShowDimensionLines Then GradientOption = BinaryResources.GetInt(3)

            Call Me.DrawStressCheck(g, ShadeId, NewSoldierPile_Sections, All_Plan_Perimeters, AllNodes, MyProj, MyOle, LocStartMyWall, LocTopMyWall, MyExcavStage, GradientOption, MyAllWaler_Sections, MyDeepExcavation)
        End Sub
        ''' <summary>
        ''' Finds the waler's end nodes and hands its results to DrawStressGradient. With a
        ''' perimeter index of 0 or more, the ends come from that wall segment's start and end
        ''' points. Otherwise they come from the waler's own start and end node ids. When
        ''' UseWallSegment is set, or a lookup throws, the freshly constructed default nodes are
        ''' used instead.
        ''' </summary>
        Public Sub DrawStressCheck(ByRef g As Graphics, ByRef ShadeId As Integer, ByRef NewSoldierPile_Sections As List(Of WaleSectionModule.WaleSection), ByRef All_Plan_Perimeters As List(Of WallModel.WallPerimeter), ByRef AllNodes As List(Of NodeTools.Node), ByRef MyProj As GraphDrawing2.GraphSettings, ByRef MyOle As ProjectInfoHelper.ProjectInfo2, ByRef LocStartMyWall As Double, ByRef LocTopMyWall As Double, ByRef MyExcavStage As List(Of GeometryHelpers.NodeWithLayers), ByRef GradientOption As Integer, ByRef MyAllWaler_Sections As List(Of BeamJackModule.JackBeam), ByRef MyDeepExcavation As CountryLookup.ProjectModel)
            Dim WL_Index As Integer = Me.WL_Index
            Dim SP_Index As Integer = Me.SP_Index

            Dim N1 As New NodeTools.Node(False)
            Dim N2 As New NodeTools.Node(False)
            Dim WPindex, WSindex As Integer
            If Not Me.UseWallSegment Then
                Try
                    If Me.WP_Index >= 0 Then
                        WPindex = Me.WP_Index
                        WSindex = Me.WS_Index
                        N1 = AllNodes(All_Plan_Perimeters(WPindex).SEGS(WSindex).StartPT.NodeIndex).Clone(False)
                        N2 = AllNodes(All_Plan_Perimeters(WPindex).SEGS(WSindex).EndPT.NodeIndex).Clone(False)
                    Else
                        N1 = AllNodes(Me.StartNodeId()).Clone(False)
                        N2 = AllNodes(Me.EndNodeId()).Clone(False)
                    End If
                Catch ex As Exception
                End Try
            End If
            ' The arguments here are passed as ShadeId then GradientOption. Further down,
            ' GradientOption selects which check array is read and ShadeId is used as the stage
            ' number.
            Call Me.DrawStressGradient(g, ShadeId, Me.Results, NewSoldierPile_Sections, LocStartMyWall, LocTopMyWall, N1, N2, MyProj, GradientOption, MyAllWaler_Sections, WL_Index, MyDeepExcavation)
        End Sub


        ''' <summary>
        ''' Shades a strip beside the waler axis, with one filled quadrilateral per pair of
        ''' consecutive result coordinates. The strip's width is the plan width including any
        ''' cap-beam effect. Each piece is coloured by the stress check at its far node. When mesh
        ''' lines are shown, the largest positive check is also written next to the strip.
        ''' </summary>
        Public Sub DrawStressGradient(ByRef g As Graphics, ByRef ShadeId As Integer, ByRef MyResults As AnalysisData, ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection), ByRef LocStart As Integer, ByRef LocTop As Integer, ByRef n1 As NodeTools.Node, ByRef n2 As NodeTools.Node, ByRef MyProj As GraphDrawing2.GraphSettings, ByRef GradientOption As Integer, ByRef MyAllWaler_Sections As List(Of BeamJackModule.JackBeam), ByVal NewSoldierPile_Levels_Index As Integer, ByRef MyDeepExcavation As CountryLookup.ProjectModel)

            Dim MyBrush As New SolidBrush(Color.Red)
            Dim MyLength As Double
            MyLength = Me.Return_MyPlanWidth(NewSoldierPile_Levels, MyAllWaler_Sections, NewSoldierPile_Levels_Index, MyDeepExcavation, True)

            ' The angle is measured from n2 towards n1, then shifted by a resource angle that sets
            ' which way the strip is offset from the axis.
            Dim a As Double = GeometryHelpers.FindAnglefromX(n2.X, n2.Y, n1.X, n1.Y)
            a = a + BinaryResources.GetDouble(12)

            ' In model units, the offset edge is the axis moved by (Dx, -Dy). Dy is added inside
            ' the flipped Y mapping below, which subtracts it from the model Y.
            Dim Dx As Double = -MyLength * Math.Cos(a)
            Dim Dy As Double = MyLength * Math.Sin(a)

            Dim MyPath As New Drawing2D.GraphicsPath
            Dim i As Integer
            Dim xA1, xA2, yA1, yA2 As Integer
            Dim xB1, xB2, yB1, yB2 As Integer
            ' Node 0 only seeds the first edge. Colouring starts at node 1, so with fewer than two
            ' coordinates nothing is filled.
            i = 0
            xA1 = LocStart + (MyResults.CoordX(i) - MyProj.Xmin) * MyProj.XScale
            yA1 = LocTop + (MyProj.Ymax - MyResults.CoordY(i)) * MyProj.YScale
            xA2 = LocStart + (MyResults.CoordX(i) + Dx - MyProj.Xmin) * MyProj.XScale
            yA2 = LocTop + (MyProj.Ymax + Dy - MyResults.CoordY(i)) * MyProj.YScale

            For i = 1 To MyResults.CoordX.GetUpperBound(0)
                xB1 = LocStart + (MyResults.CoordX(i) - MyProj.Xmin) * MyProj.XScale
                yB1 = LocTop + (MyProj.Ymax - MyResults.CoordY(i)) * MyProj.YScale
                xB2 = LocStart + (MyResults.CoordX(i) + Dx - MyProj.Xmin) * MyProj.XScale
                yB2 = LocTop + (MyProj.Ymax + Dy - MyResults.CoordY(i)) * MyProj.YScale
                ' The piece between nodes i-1 and i takes the colour of node i. GradientOption
                ' chooses the check array and ShadeId the stage.
                MyBrush.Color = ReturnStressColor(GradientOption, i, ShadeId)

                ' The same path object is cleared and reused for each piece. The closing edge runs
                ' back from B1 to A1.
                MyPath.Reset()
                MyPath.AddLine(xA1, yA1, xA2, yA2)
                MyPath.AddLine(xA2, yA2, xB2, yB2)
                MyPath.AddLine(xB2, yB2, xB1, yB1)
                MyPath.CloseFigure()
                g.FillPath(MyBrush, MyPath)
                ' The far edge of this piece becomes the near edge of the next, so neighbouring
                ' pieces share an edge exactly.
                xA1 = xB1
                yA1 = yB1
                xA2 = xB2
                yA2 = yB2

            Next
            If UnitConversions.ShowMeshLines Then
                Dim StressCheckAtEachNode As Double
                Dim StressCheckIndex As Integer
                StressCheckIndex = -1
                ' StressCheckMax starts at 0, so only checks above zero can be picked. If none is
                ' above zero, no label is drawn.
                Dim StressCheckMax As Double

                For i = 1 To MyResults.CoordX.GetUpperBound(0)
                    StressCheckAtEachNode = ReturnStressCheck(GradientOption, i, ShadeId)
                    If StressCheckAtEachNode > StressCheckMax Then
                        StressCheckIndex = i
                        StressCheckMax = StressCheckAtEachNode
                    End If
                Next
                If StressCheckIndex >= 0 Then
                    i = StressCheckIndex
                    ' The label is anchored at the offset edge beside the node with the largest
                    ' check.
                    xB2 = LocStart + (MyResults.CoordX(i) + Dx - MyProj.Xmin) * MyProj.XScale
                    yB2 = LocTop + (MyProj.Ymax + Dy - MyResults.CoordY(i)) * MyProj.YScale
                    Dim MyString As String = ""
                    ' The prefix follows GradientOption 0, 1 or 2. Any other value leaves the
                    ' label with just the number.
                    Select Case GradientOption
                        Case 0
                            MyString = "DY:"
                        Case 1
                            MyString = "Mmax:"
                        Case 2
                            MyString = "Vmax:"
                    End Select
                    MyString = MyString & Math.Round(StressCheckMax, BinaryResources.GetInt(2))
                    g.DrawString(MyString, UnitConversions.LabelFont, Brushes.Black, xB2, yB2)
                End If

            End If
        End Sub
        ''' <summary>
        ''' Maps one node's stress check to a colour through interpolatedColor. Red is used if the
        ''' lookup or the mapping throws.
        ''' </summary>
        Public Function ReturnStressColor(ByRef _ShadeId As Integer, ByRef i As Integer, ByRef Num_Stages As Integer) As Color
            ReturnStressColor = Drawing.Color.Red
            'Return the color of stress for node [i] of stage [Cu_Stage]
            Try
                ReturnStressColor = UnitConversions.interpolatedColor(Me.ReturnStressCheck(_ShadeId, i, Num_Stages))
            Catch ex As Exception
                ReturnStressColor = Color.Red
            End Try

        End Function
        ''' <summary>
        ''' Reads one node's stress check for a stage. ShadeId 0, 1 or 2 selects the combined,
        ''' moment or shear array. Any other ShadeId leaves the result at the Double default of 0.
        ''' NaN values and any exception are replaced with the same resource fallback value.
        ''' </summary>
        Public Function ReturnStressCheck(ByRef ShadeId As Integer, ByRef i As Integer, ByRef Num_Stages As Integer) As Double

            'Return the Stress check of node [i] of stage [Cu_Stage]
            Try
                ' A stage number past the last stored stage is clamped to it. For example, 5 with
                ' stored stages 0 to 3 reads stage 3. A negative value is not clamped, so it
                ' throws and gets the fallback.
                Dim MyIndex = Math.Min(Num_Stages, Me.Results.RES.GetUpperBound(0))
                Select Case ShadeId
                    Case 0
                        ReturnStressCheck = Me.Results.RES(MyIndex).StressCheck(i)
                    Case 1
                        ReturnStressCheck = Me.Results.RES(MyIndex).StressCheckM(i)
                    Case 2
                        ReturnStressCheck = Me.Results.RES(MyIndex).StressCheckV(i)
                End Select
                If Double.IsNaN(ReturnStressCheck) Then ReturnStressCheck = BinaryResources.GetDouble(88)
            Catch ex As Exception
                ReturnStressCheck = BinaryResources.GetDouble(88)
            End Try
        End Function

        ''' <summary>
        ''' Plan width of the section at index i for this waler's section type. A negative index
        ''' gives 0. Type 0 may be enlarged for a cap beam. Type 2 reads Bearings(i).Depth times
        ''' Span. An unmatched type falls through and returns 0.
        ''' </summary>
        Public Function Return_MyPlanWidth(ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection), ByRef b As List(Of BeamJackModule.JackBeam), ByRef i As Integer, ByRef MyDeepExcavation As CountryLookup.ProjectModel, Optional CapBeamEffect As Boolean = True) As Double
            'Here it returns the plan width of the waler

            If i < 0 Then Return 0
            Select Case Me.WalerSectionType
                Case 1
                    Return Me.Return_MyPlanWidthBase(b(i), MyDeepExcavation.GeneralInfo)
                Case 0
                    Dim MyWidth As Double = Return_MyPlanWidthBase(NewSoldierPile_Levels(i), MyDeepExcavation.GeneralInfo)
                    ' The cap-beam adjustment applies only to a Type 1 level, when CapBeamEffect
                    ' is requested and the waler is a cap beam.
                    If NewSoldierPile_Levels(i).Type = 1 And CapBeamEffect AndAlso Me.IsCapBeam Then
                        ' The width is first scaled by a resource factor. A resource multiple of
                        ' the wall width is then added to it.
                        MyWidth = MyWidth * BinaryResources.GetDouble(17)
                        Try
                            Dim DSindex As Integer = MyDeepExcavation.WallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).DSindex
                            Dim WallIndex As Integer = MyDeepExcavation.WallPerimeters(Me.WP_Index).SEGS(Me.WS_Index).WallIndex
                            ' If the wall lookup throws, the scaled width is kept without the wall
                            ' term.
                            MyWidth = BinaryResources.GetDouble(392) * MyDeepExcavation.DesignSections(DSindex).Walls(WallIndex).MyWall.WallWidth() + MyWidth
                        Catch ex As Exception
                        End Try
                    End If
                    Return MyWidth
                Case 2
                    Return MyDeepExcavation.Bearings(i).Depth * MyDeepExcavation.GeneralInfo.Span
            End Select
        End Function
        ''' <summary>
        ''' Same selection as Return_MyPlanWidth but never applies the cap-beam adjustment. Negative
        ''' indexes and unmatched types both give 0.
        ''' </summary>
        Public Function Return_MyPlanWidthNoCapEffect(ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection), ByRef b As List(Of BeamJackModule.JackBeam), ByRef i As Integer, ByRef MyDeepExcavation As CountryLookup.ProjectModel) As Double
            If i < 0 Then Return 0
            Select Case Me.WalerSectionType
                Case 1
                    Return Me.Return_MyPlanWidthBase(b(i), MyDeepExcavation.GeneralInfo)
                Case 0
                    Return Return_MyPlanWidthBase(NewSoldierPile_Levels(i), MyDeepExcavation.GeneralInfo)
                Case 2
                    Return MyDeepExcavation.Bearings(i).Depth * MyDeepExcavation.GeneralInfo.Span
            End Select
        End Function
        ''' <summary>
        ''' A Type 0 wale section is measured as its steel beam, at 90 degrees minus Beta. Any other
        ''' Type is measured as its concrete section's height.
        ''' </summary>
        Public Function Return_MyPlanWidthBase(ByRef b As WaleSectionModule.WaleSection, ByRef MyGeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            'Here it returns the plan width of the waler
            Dim NewAlpha As Double = 90 * DegreestoRadians - b.Beta
            If b.Type = 0 Then
                Return Return_MyPlanWidthBase(b.BM, NewAlpha, MyGeneralInfo)
            Else
                Return Return_MyPlanWidthBase(b.SL, MyGeneralInfo)
            End If
        End Function

        ''' <summary>
        ''' A jack beam is always measured through its primary steel beam at 90 degrees.
        ''' </summary>
        Public Function Return_MyPlanWidthBase(ByRef b As BeamJackModule.JackBeam, ByRef MyGeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            'Here it returns the plan width of the waler
            Return Return_MyPlanWidthBase(b.PrimaryBeam, 90 * DegreestoRadians, MyGeneralInfo)
        End Function
        ''' <summary>
        ''' Plan width of a steel section at a given angle, multiplied by Span. Two section types
        ''' use D at exactly 90 degrees, bf at exactly 0, and otherwise project both dimensions.
        ''' Type 1 always uses D. The resource-numbered type uses D at 90 degrees and bf otherwise.
        ''' Any other type gives 0.
        ''' </summary>
        Public Function Return_MyPlanWidthBase(ByRef b As SteelBeamXml.SteelBeamSection, ByRef Alpha As Double, ByRef MyGeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            ' MyAlpha rescales the angle by a ratio of two resource values. Only the general
            ' projection uses it. The exact-angle branches test the unscaled Alpha.
            Dim MyAlpha As Double = Alpha * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim MyWidth As Double
            If b.Type = 0 Or b.Type = BinaryResources.GetInt(2) Then
                ' This exact comparison matches only when the caller built the value the same way,
                ' as 90 * DegreestoRadians.
                If Alpha = 90 * DegreestoRadians Then
                    MyWidth = b.D
                ElseIf Alpha = 0 Then
                    MyWidth = b.bf
                Else
                    ' Projects both dimensions onto the plan. For example, D = 0.4 and bf = 0.2
                    ' with |sin| = 0.6 and |cos| = 0.8 give 0.24 + 0.16 = 0.40.
                    MyWidth = b.D * Math.Abs(Math.Sin(MyAlpha)) + b.bf * Math.Abs(Math.Cos(MyAlpha))
                End If
            ElseIf b.Type = 1 Then
                MyWidth = b.D
            ElseIf b.Type = BinaryResources.GetInt(3) Then
                If Alpha = 90 * DegreestoRadians Then
                    MyWidth = b.D
                Else
                    MyWidth = b.bf
                End If
            End If
            Return MyWidth * MyGeneralInfo.Span
        End Function
        ''' <summary>
        ''' A concrete section's plan width is its Height times Span.
        ''' </summary>
        Public Function Return_MyPlanWidthBase(ByRef b As SectionModule.ConcreteSection, ByRef MyGeneralInfo As ProjectInfoHelper.ProjectInfo2) As Double
            'Here it returns the plan width of the waler
            Return b.Height * MyGeneralInfo.Span
        End Function

        ''' <summary>
        ''' Angle of the waler section in radians. A custom angle takes priority over everything
        ''' else. Otherwise, only a Type 0 wale level on a type 0 section type changes the 90-degree
        ''' default. It uses 90 degrees minus the support angle with Auto_Angle, or minus Beta
        ''' without it. Every other case returns 90 degrees.
        ''' </summary>
        Public Function Return_WalerSectionAngle(ByRef DesignSections() As SummaryTableBuilder.DesignSection, ByRef AllWallPerimeters As List(Of WallModel.WallPerimeter), ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection)) As Double

            Dim SPindex As Integer, WLindex As Integer
            Dim NDUC_index As Integer
            Dim WalerAngle As Double = 90 * DegreestoRadians
            If Me.UseCustomAngle Then
                WalerAngle = 90 * DegreestoRadians - Me.CustomAngle
                Return WalerAngle
            End If

            WLindex = Me.WL_Index
            SPindex = Me.SP_Index
            If Not Me.UseWallSegment Then
                ' When WP_Index is negative, NDUC_index stays 0, so the first wall perimeter is
                ' used for the support lookup.
                If Me.WP_Index >= 0 Then
                    'The node index is equal to the node index in the ductile iron plane
                    NDUC_index = Me.WP_Index
                End If

                If Me.WalerSectionType = 0 Then
                    If NewSoldierPile_Levels(WLindex).Type = 0 Then
                        If NewSoldierPile_Levels(WLindex).Auto_Angle Then
                            Try
                                ' The support angle is used only for a type 0 support. A failed
                                ' lookup keeps 90 degrees.
                                If DesignSections(AllWallPerimeters(NDUC_index).DS_Index).Supports2(SPindex).Type = 0 Then
                                    WalerAngle = 90 * DegreestoRadians - DesignSections(AllWallPerimeters(NDUC_index).DS_Index).Supports2(SPindex).Angle
                                End If
                            Catch ex As Exception

                            End Try
                        Else
                            WalerAngle = 90 * DegreestoRadians - NewSoldierPile_Levels(WLindex).Beta
                        End If
                        Return WalerAngle
                    Else
                        Return WalerAngle
                    End If
                Else
                    Return WalerAngle
                End If
            Else
                ' In the wall-segment case WP_Index is used directly. A negative value makes the
                ' lookup throw, and the 90-degree default is kept.
                Dim WPindex = Me.WP_Index
                If Me.WalerSectionType = 0 Then
                    If NewSoldierPile_Levels(WLindex).Type = 0 Then
                        If NewSoldierPile_Levels(WLindex).Auto_Angle Then
                            Try
                                If DesignSections(AllWallPerimeters(WPindex).DS_Index).Supports2(SPindex).Type = 0 Then
                                    WalerAngle = 90 * DegreestoRadians - DesignSections(AllWallPerimeters(WPindex).DS_Index).Supports2(SPindex).Angle
                                End If
                            Catch ex As Exception

                            End Try
                        Else
                            WalerAngle = 90 * DegreestoRadians - NewSoldierPile_Levels(WLindex).Beta
                        End If
                        Return WalerAngle
                    Else
                        Return WalerAngle
                    End If
                Else
                    Return WalerAngle
                End If
            End If
        End Function

        ''' <summary>
        ''' Returns the steel beam behind this waler. For type 0 that is the level's BM, whatever
        ''' the level's own Type. For type 1 it is the jack beam's primary beam. Other types return
        ''' Nothing, which callers must handle.
        ''' </summary>
        Public Function Return_SteelBeam(ByRef NewSoldierPile_Levels As List(Of WaleSectionModule.WaleSection), ByRef AllWaler_Sections As List(Of BeamJackModule.JackBeam), ByRef i As Integer) As SteelBeamXml.SteelBeamSection
            Select Case Me.WalerSectionType
                Case 0
                    Return NewSoldierPile_Levels(i).BM
                Case 1
                    Return AllWaler_Sections(i).PrimaryBeam
                Case Else
                    Return Nothing
            End Select
        End Function


        Public Sub ResetResults()
            Call Me.resetBasicWalerResults(Me.Results, Me.nNodes)
        End Sub
        ''' <summary>
        ''' ReDim without Preserve discards the old coordinates. Each array gets nNodes + 1 zeroed
        ''' entries, indices 0 to nNodes, and the waler-wide maxima are cleared.
        ''' </summary>
        Private Sub resetBasicWalerResults(ByRef MyWaler As AnalysisData, ByRef nNodes As Integer)
            ReDim MyWaler.CoordX(nNodes)
            ReDim MyWaler.CoordY(nNodes)
            ReDim MyWaler.SpanLength(nNodes)
            MyWaler.MMax = 0
            MyWaler.Vmax = 0
            MyWaler.Pmax = 0
            MyWaler.Wmax = 0
            MyWaler.QLmax = 0
        End Sub
        ''' <summary>
        ''' Creates one result set per stage. The stage count is taken from the upper bound of
        ''' IsActive, so RES and IsActive share the same index range. Each stage is then sized to
        ''' nNodes.
        ''' </summary>
        Private Sub ResetWalerBeamStageResults()
            Dim nStages As Integer = Me.IsActive.GetUpperBound(0)
            ReDim Me.Results.RES(nStages)
            For i = 0 To nStages
                Call ResetWalerBeamStageResults(Me.Results.RES(i), Me.nNodes)
            Next
        End Sub
        ''' <summary>
        ''' Clears one stage's maxima and reallocates every per-node array with nNodes + 1 zeroed
        ''' entries. MyXML is then filled so that each slot holds a new FractionBuilder rather than
        ''' Nothing.
        ''' </summary>
        Public Sub ResetWalerBeamStageResults(ByRef MyRES As WalerBeamStageResults, ByRef nNodes As Integer)
            MyRES.Mmax = 0
            MyRES.Pmax = 0
            MyRES.Vmax = 0
            MyRES.Wmax = 0
            ReDim MyRES.DYI(nNodes)
            ReDim MyRES.DYJ(nNodes)
            ReDim MyRES.MI(nNodes)
            ReDim MyRES.MJ(nNodes)
            ReDim MyRES.PI(nNodes)
            ReDim MyRES.PJ(nNodes)
            ReDim MyRES.QL(nNodes)
            ReDim MyRES.VI(nNodes)
            ReDim MyRES.VJ(nNodes)

            ReDim MyRES.CoefficientA(nNodes)
            ReDim MyRES.CoefficientB(nNodes)
            ReDim MyRES.WeightI(nNodes)
            ReDim MyRES.WeightJ(nNodes)
            ReDim MyRES.McapL(nNodes)
            ReDim MyRES.McapR(nNodes)
            ReDim MyRES.VcapL(nNodes)
            ReDim MyRES.VcapR(nNodes)


            ReDim MyRES.StressCheck(nNodes)
            ReDim MyRES.StressCheckM(nNodes)
            ReDim MyRES.StressCheckV(nNodes)
            ReDim MyRES.MyXML(nNodes)
            ReDim MyRES.Lux(nNodes)
            ReDim MyRES.Luy(nNodes)
            ReDim MyRES.Lub(nNodes)
            ReDim MyRES.FS(nNodes)

            For i = 0 To nNodes
                MyRES.MyXML(i) = New FormulaFormatting.FractionBuilder()
            Next
        End Sub
        ''' <summary>
        ''' Only the three stress-check arrays are reallocated. MyXML is refilled but not resized,
        ''' so it must already have at least nNodes + 1 entries.
        ''' </summary>
        Public Sub ResetWalerBeamStressChecks(ByRef MyRES As WalerBeamStageResults, ByRef nNodes As Integer)
            ReDim MyRES.StressCheck(nNodes)
            ReDim MyRES.StressCheckM(nNodes)
            ReDim MyRES.StressCheckV(nNodes)
            For i = 0 To nNodes
                MyRES.MyXML(i) = New FormulaFormatting.FractionBuilder()
            Next
        End Sub
        ''' <summary>
        ''' Runs the axial reset for every stage. Its size is the upper bound of the current CoordX,
        ''' not nNodes. RES must already hold one entry per IsActive stage.
        ''' </summary>
        Public Sub ResetWalerBeamAxialStageResults()
            Dim nStages As Integer = Me.IsActive.GetUpperBound(0)
            Dim nAxialResults As Integer = Me.Results.CoordX.GetUpperBound(0)
            For i = 0 To nStages
                Call ResetWalerBeamAxialStageResults(Me.Results.RES(i), nAxialResults)
            Next
        End Sub


    End Class

End Module
