Imports System.Math

Partial Module ConnectionLayout

    Partial Public Class ConnectionRegenerator
        ''' <summary>
        ''' Builds the four stiffener plates of a wale-to-wale connection. Two plate outlines, Path1
        ''' and Path2, are drawn in a local frame at the origin, rotated by the strut wale's plan
        ''' angle and moved to the anchor node N11. ConnObj.Stiffeners is then made to hold exactly
        ''' four plates: missing entries are added and any beyond index 3 are removed.
        ''' </summary>
        Public Shared Sub SetStiffenersWalerToWaler(ByRef StrutWaleObj As WalerAnalysis.Waler, ByRef AdjWaleObj As WalerAnalysis.Waler, ByRef ConnObj As SteelConnection, ByRef Nodes As List(Of NodeTools.Node), ByRef Planes As List(Of GeometryHelpers.NodeWithLayers), ByRef SmartPointsList As List(Of WallModel.WallPerimeter), ByRef MySections As List(Of WaleSectionModule.WaleSection), ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef StiffenerT As Double, ByRef StiffenerWeld As Double, ByRef PropertiesSummary As CountryLookup.ProjectModel)


            ' Both node lists are read at indexes 0 and 1 below, so each waler must return at
            ' least a start node and an end node.
            Dim WaleoNodes As List(Of NodeTools.Node) = StrutWaleObj.GetStartEndNodes(Nodes, Planes, SmartPointsList, PropertiesSummary.Walers, True)
            Dim WaleoNodesAdjacent As List(Of NodeTools.Node) = AdjWaleObj.GetStartEndNodes(Nodes, Planes, SmartPointsList, PropertiesSummary.Walers, True)


            '----All Weld Lengths----
            Dim IsParallel As Boolean
            Dim IsPerpendicular As Boolean


            Dim WaleoAng, WaleoAng2, WaleBeamLength As Double
            Dim N11 As NodeTools.Node

            WaleoAng = GeometryHelpers.FindAnglefromX(WaleoNodes(0), WaleoNodes(1))
            WaleoAng2 = GeometryHelpers.FindAnglefromX(WaleoNodesAdjacent(0), WaleoNodesAdjacent(1))
            If Round(WaleoNodes(0).X, 3) = Round(WaleoNodesAdjacent(0).X, 3) And Round(WaleoNodes(0).Y, 3) = Round(WaleoNodesAdjacent(0).Y, 3) Then
                IsParallel = True
            End If

            If Round(WaleoNodes(0).X, 3) = Round(WaleoNodesAdjacent(1).X, 3) And Round(WaleoNodes(0).Y, 3) = Round(WaleoNodesAdjacent(1).Y, 3) Then
                IsParallel = True
            End If

            If Round(WaleoNodes(1).X, 3) = Round(WaleoNodesAdjacent(0).X, 3) And Round(WaleoNodes(1).Y, 3) = Round(WaleoNodesAdjacent(0).Y, 3) Then
                IsPerpendicular = True
            End If

            If Round(WaleoNodes(1).X, 3) = Round(WaleoNodesAdjacent(1).X, 3) And Round(WaleoNodes(1).Y, 3) = Round(WaleoNodesAdjacent(1).Y, 3) Then
                IsPerpendicular = True
            End If


            ' WaleBeamLength is the strut wale's plan width. The final True argument is passed the
            ' same way for both walers.
            WaleBeamLength = StrutWaleObj.Return_MyPlanWidth(MySections, PropertiesSummary.Connectors2, StrutWaleObj.WL_Index, PropertiesSummary, True)


            Dim AdjWaleWidth As Double = AdjWaleObj.Return_MyPlanWidth(MySections, PropertiesSummary.Connectors2, AdjWaleObj.WL_Index, PropertiesSummary, True)


            N11 = New NodeTools.Node(False)

            ' AngHOR is stored in degrees and converted to radians here. Dividing by Abs(Cos(Ang))
            ' stretches a depth measured square to the wale into its length along the skewed cut.
            ' For example, at 60 degrees the cosine is 0.5, so every such length doubles.
            Dim Ang As Double = GeometryHelpers.ToRadians(ConnObj.AngHOR)
            ' When the strut wale's end node does not touch the adjacent wale, WaleoAng2 is
            ' recomputed with the adjacent wale's nodes in reverse order.
            If IsPerpendicular = False Then
                WaleoAng2 = GeometryHelpers.FindAnglefromX(WaleoNodesAdjacent(1), WaleoNodesAdjacent(0))
            End If

            ' Section of the strut wale, chosen by its WL_Index. B is one flange thickness. C is
            ' the depth less one flange thickness, stretched by the skew. Both are scaled by
            ' GeneralInfo.Span into drawing units.
            Dim W_StrutWale As SteelBeamXml.SteelBeamSection = MySections(StrutWaleObj.WL_Index).BM
            Dim W_StrutWaleB As Double = W_StrutWale.tf * GeneralInfo.Span
            Dim W_StrutWaleC As Double = (W_StrutWale.D - W_StrutWale.tf) * GeneralInfo.Span / Abs(Cos(Ang))


            Dim W_StiffenerWeb As SteelBeamXml.SteelBeamSection = MySections(AdjWaleObj.WL_Index).BM
            Dim W_StiffenerWebHeight As Double = W_StiffenerWeb.tf / 2 / Abs(Cos(Ang))
            Dim W_StiffenerWebXtend As Double = (W_StiffenerWeb.D - W_StiffenerWeb.tf / 2) / Abs(Cos(Ang))
            ' Stiffener_X is the plate thickness along the skewed cut. It sets how far points 2
            ' and 3 of Path1 sit from points 0 and 1.
            Dim Stiffener_X As Double = StiffenerT * GeneralInfo.Span / Abs(Cos(Ang))
            Dim StiffenerH As Double = W_StiffenerWeb.D * GeneralInfo.Span / Abs(Cos(Ang))
            Dim Path1 As New List(Of SlabReinforcement.SlabPoint)
            Dim Path2 As New List(Of SlabReinforcement.SlabPoint)
            Dim StiffenerOffset As Double
            Dim N111 As New NodeTools.Node(False)

            ' This is half the adjacent wale's plan width, corrected for skew.
            Dim W_StiffenerWebHeightEx As Double = AdjWaleWidth * 0.5 / Abs(Cos(Ang))

            ' If both flags are set, the parallel branch wins. If neither is set, the Else branch
            ' runs, the same as for a perpendicular meeting.
            If IsParallel = True Then

                ' In the parallel case the outlines are anchored on a copy of the strut wale's
                ' start node.
                N11 = WaleoNodes(0).Clone(False)

                N111.X = N11.X
                N111.Y = N11.Y
                N111.Z = N11.Z
                N111.X += W_StiffenerWebHeightEx * Cos(WaleoAng)
                N111.Y += W_StiffenerWebHeightEx * Sin(WaleoAng)

            Else
                ' Otherwise the anchor is the strut wale's end node, moved back by StiffenerH
                ' along the wale's angle. Example: D=12, Span=1, skew 0 gives a point 12 units
                ' back from the end.
                N11 = GeometryHelpers.OffSetNodeObj(WaleoNodes(1), -StiffenerH, WaleoAng, 0)
                N111.X = N11.X
                N111.Y = N11.Y
                N111.Z = N11.Z
                N111.X += W_StiffenerWebHeightEx * Cos(WaleoAng)
                N111.Y += W_StiffenerWebHeightEx * Sin(WaleoAng)


            End If

            N111.X += WaleBeamLength / Abs(Cos(Ang)) * Cos(WaleoAng2)
            N111.Y += WaleBeamLength / Abs(Cos(Ang)) * Sin(WaleoAng2)


            ' Path1 is a four-point outline in local coordinates, with Y running across the wale
            ' depth. Example: tf=0.5, D=12, Span=1, Ang=0, StiffenerT=0.5 gives (0,-0.5),
            ' (0,-11.5), (0.5,-11.5), (0.5,-0.5). When Ang is not zero, Sin(Ang) shears the X
            ' values.
            Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0 + W_StrutWaleB * Sin(Ang), .Y = 0 - W_StrutWaleB, .Z = StrutWaleObj.Elevation})
            Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0 + W_StrutWaleC * Sin(Ang), .Y = 0 - W_StrutWaleC * Cos(Ang), .Z = StrutWaleObj.Elevation})



            ' Points 2 and 3 mirror points 1 and 0 shifted by Stiffener_X, so the path runs around
            ' the outline in order.
            Path1.Add(New SlabReinforcement.SlabPoint With {.X = Path1(1).X + Stiffener_X, .Y = Path1(1).Y, .Z = StrutWaleObj.Elevation})
            Path1.Add(New SlabReinforcement.SlabPoint With {.X = Path1(0).X + Stiffener_X, .Y = Path1(0).Y, .Z = StrutWaleObj.Elevation})
            ' With the example above, StiffenerH goes from 12 to 11.5. Path2 is then Path1 shifted
            ' 11.5 units in X, spanning X from 11.5 to 12.
            StiffenerH += -W_StiffenerWeb.tf * GeneralInfo.Span
            For i = 0 To 3
                Path2.Add(New SlabReinforcement.SlabPoint)
                Path2(i).X = Path1(i).X + StiffenerH
                Path2(i).Y = Path1(i).Y
                Path2(i).Z = Path1(i).Z
            Next

            ' Rotation is about the origin, so it must come before the move to N11. Moving first
            ' would swing the outlines around the wrong point. The Z values are not shifted.
            GeometryHelpers.Rotate_CoordinatesMult(Path1, 0, 0, WaleoAng)
            GeometryHelpers.Rotate_CoordinatesMult(Path2, 0, 0, WaleoAng)
            SlabReinforcement.SlabPoint.MoveList(Path1, N11.X, N11.Y, 0)
            SlabReinforcement.SlabPoint.MoveList(Path2, N11.X, N11.Y, 0)
            Dim StiffenerZtop As Double = StrutWaleObj.Elevation + W_StrutWale.D / 2 * GeneralInfo.Span
            ' All four plates are laid at this elevation, which is half a web thickness below the
            ' wale's elevation.
            Dim StiffenerZBot As Double = StrutWaleObj.Elevation - W_StrutWale.tw / 2 * GeneralInfo.Span
            ' Stiffener_Height is the flange outstand on one side of the web and is not scaled by
            ' Span. Example: bf=8, tw=0.5 gives 3.75.
            Dim Stiffener_Height As Double = (W_StrutWale.bf - W_StrutWale.tw) * 0.5
            ' Stiffener_Width is the clear web depth between the flanges, stretched by the skew.
            ' Example: D=12, tf=0.5 at zero skew gives 11.
            Dim Stiffener_Width As Double = (W_StrutWale.D - 2 * W_StrutWale.tf) / Abs(Cos(Ang))

            ' StiffenerCount is the last existing index, so -1 when the list is empty. Any index
            ' above it gets a new plate, named "Stiffener" plus the index. Existing plates keep
            ' their Name, T and Weld; only their geometry and LocationType are overwritten.
            Dim StiffenerCount As Integer = ConnObj.Stiffeners.Count - 1
            For i = 0 To 3
                Select Case i
                    Case Is = 0
                        StiffenerOffset = 0
                    Case Is = 1
                        StiffenerOffset = 0
                    Case Is = 2
                        StiffenerOffset = Stiffener_Height
                    Case Is = 3
                        StiffenerOffset = Stiffener_Height
                End Select

                If i > StiffenerCount Then ConnObj.Stiffeners.Add(New Global.HelixPile.SteelConnection.StiffenerPlate With {.Name = "Stiffener" & i, .T = StiffenerT, .Height = Stiffener_Height, .Width = Stiffener_Width, .Weld = StiffenerWeld})
                Dim StiffenerObj As Global.HelixPile.SteelConnection.StiffenerPlate = ConnObj.Stiffeners(i)
                ' The path is cleared before refilling, so running this again replaces the
                ' geometry instead of appending to it.
                StiffenerObj.Path.Clear()
                ' N1 and N2 are the midpoints of Path1's two short edges. They come from Path1
                ' even for plates 1 and 3, whose outline comes from Path2.
                StiffenerObj.N1 = SlabReinforcement.SlabPoint.NodeMiddle(Path1(0), Path1(3))
                StiffenerObj.N2 = SlabReinforcement.SlabPoint.NodeMiddle(Path1(1), Path1(2))
                StiffenerObj.Width = Stiffener_Width
                StiffenerObj.Height = Stiffener_Height
                ' Plates 0 and 2 take Path1 and plates 1 and 3 take Path2. LocationType is 1 for
                ' the first pair and 0 for the second. CloneList gives each plate its own points,
                ' so the SetZ calls do not change the shared paths.
                Select Case i
                    Case Is = 0
                        StiffenerObj.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(Path1))
                        StiffenerObj.LocationType = 1

                        SlabReinforcement.SlabPoint.SetZ(StiffenerObj.Path, StiffenerZBot)
                    Case Is = 1
                        StiffenerObj.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(Path2))
                        StiffenerObj.LocationType = 1
                        SlabReinforcement.SlabPoint.SetZ(StiffenerObj.Path, StiffenerZBot)
                    Case Is = 2
                        StiffenerObj.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(Path1))
                        StiffenerObj.LocationType = 0
                        SlabReinforcement.SlabPoint.SetZ(StiffenerObj.Path, StiffenerZBot)
                    Case Is = 3
                        StiffenerObj.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(Path2))
                        StiffenerObj.LocationType = 0
                        SlabReinforcement.SlabPoint.SetZ(StiffenerObj.Path, StiffenerZBot)
                End Select

            Next

            ' Trimming keeps the list at exactly four plates, so stiffeners left from an earlier
            ' layout with more plates are dropped.
            If ConnObj.Stiffeners.Count > 4 Then
                ConnObj.Stiffeners.RemoveRange(4, ConnObj.Stiffeners.Count - 4)
            End If
        End Sub

        ''' <summary>
        ''' Recommended weld lengths are set only for a waler with WalerSectionType 0 whose section
        ''' Type is 0. Any other combination leaves the welds unchanged. The lengths are in section
        ''' units, not scaled by Span. WaleAngHOR goes straight into Cos, so it must already be in
        ''' radians.
        ''' </summary>
        Public Shared Sub SetRecommendedWeldsOnCornerWaler(ByRef ConnObj As SteelConnection, ByRef StrutWaleObj As WalerAnalysis.Waler, ByRef WaleAngHOR As Double, IsSameworkpoint As Boolean, ByRef PropertiesSummary As CountryLookup.ProjectModel)

            Dim L As Double

            Select Case StrutWaleObj.WalerSectionType
                Case = 0
                    ' This section is read from PropertiesSummary.DesignLoads at the waler's
                    ' WL_Index. The one above in SetStiffenersWalerToWaler came from MySections.
                    Dim W_Wale As SteelBeamXml.SteelBeamSection = PropertiesSummary.DesignLoads(StrutWaleObj.WL_Index).BM
                    W_Wale.IsFlat = True
                    Select Case W_Wale.Type
                        Case Is = 0

                            ' The flange weld runs the full flange width. It is stored at location
                            ' 1 when both walers share a workpoint, and at WaleToWale otherwise.
                            L = W_Wale.bf
                            If IsSameworkpoint Then
                                ConnObj.AddOrAdjustMatchingWeld(L, 1, False)
                            Else
                                ConnObj.AddOrAdjustMatchingWeld(L, WeldStrutIndexLocation.WaleToWale, False)
                            End If


                            ' The web weld length is the depth less both k distances, stretched by
                            ' the skew. Example: D=12, k=1 at zero skew gives 10.
                            L = (W_Wale.D - 2 * W_Wale.k) / Abs(Cos(WaleAngHOR))
                            ConnObj.AddOrAdjustMatchingWeld(L, WeldStrutIndexLocation.WaleWebTop, False)

                            ' Half the flange width less k, e.g. bf=8, k=1 gives 3. The same
                            ' length is used for both the bearing plate location and the elevation
                            ' location.
                            L = W_Wale.bf / 2 - W_Wale.k
                            'Add (Bearing Plate - Wale) Weld
                            ConnObj.AddOrAdjustMatchingWeld(L, WeldStrutIndexLocation.WaleBearingPlate, False)
                            ConnObj.AddOrAdjustMatchingWeld(L, WeldStrutIndexLocation.WaleElevationLocation, False)

                    End Select
            End Select

        End Sub

        ''' <summary>
        ''' Rebuilds the plan drawing path of each strut weld. Points are built in a local frame
        ''' centred on the wale depth, with X along the weld throat. They are then rotated by
        ''' WaleAngX minus WaleAngHOR and moved to N1, including its Z.
        ''' </summary>
        Public Shared Sub SetWeldDrawingPathsPlanWaler(ByRef ConnObj As SteelConnection, ByRef StrutWaleObj As WalerAnalysis.Waler, ByRef WaleAngHOR As Double, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef WaleAngX As Double, ByRef N1 As NodeTools.Node, ByRef PropertiesSummary As CountryLookup.ProjectModel)
            ' Every path is cleared first. A weld that matches no case below therefore keeps an
            ' empty path, and the transform loop skips it.
            For Each iSWeld In ConnObj.StrutWelds
                iSWeld.Path.Clear()
            Next

            If StrutWaleObj.WalerSectionType = 0 Then
                Dim W_Wale As SteelBeamXml.SteelBeamSection = PropertiesSummary.DesignLoads(StrutWaleObj.WL_Index).BM
                W_Wale.IsFlat = True
                Select Case W_Wale.Type
                    Case Is = 0


                        ' TopWebL is the full depth and BotWebL the clear depth between flanges.
                        ' Both are stretched by the skew and scaled by Span.
                        Dim TopWebL As Double = W_Wale.D / Abs(Cos(WaleAngHOR)) * GeneralInfo.Span
                        Dim BotWebL As Double = (W_Wale.D - 2 * W_Wale.tf) / Abs(Cos(WaleAngHOR)) * GeneralInfo.Span

                        For Each ilPath1 In ConnObj.StrutWelds
                            ' WX and WY are the throat, projected by the skew and scaled. Example:
                            ' Throat=0.25, Span=1 at zero skew gives WX=0.25 and WY=0.
                            Dim WX As Double = ilPath1.Throat * Abs(Cos(WaleAngHOR)) * GeneralInfo.Span
                            Dim WY As Double = ilPath1.Throat * Sin(WaleAngHOR) * GeneralInfo.Span
                            ' SideIndex selects the shape. Case 0 is a four-point band along the
                            ' full depth. Cases 7 and 1 are three-point ends at either end of the
                            ' full depth. Cases 9 and 11 are three-point ends at the clear depth,
                            ' inset by the throat. Cases 10 and 4 use the weld's own L. Any other
                            ' SideIndex gets no path.
                            Select Case ilPath1.SideIndex
                                Case Is = 0 'web

                                    ' Example for case 0: D=12, Throat=0.25 at zero skew gives
                                    ' TopWebBotL=12.5. The points are (0,6.25), (0,-6.25),
                                    ' (0.25,-6), (0.25,6).
                                    Dim TopWebBotL As Double = TopWebL + 2 * ilPath1.Throat * GeneralInfo.Span
                                    Dim Path1 As New List(Of SlabReinforcement.SlabPoint)


                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = 0.5 * TopWebBotL}) 'c0
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -0.5 * TopWebBotL}) 'cd
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY - 0.5 * TopWebL}) 'c1
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY + 0.5 * TopWebL}) 'c1
                                    ilPath1.Path.AddRange(Path1)

                                Case Is = 7 'web

                                    Dim TopWebBotL As Double = TopWebL + 2 * ilPath1.Throat * GeneralInfo.Span
                                    Dim Path1 As New List(Of SlabReinforcement.SlabPoint)
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -0.5 * TopWebL}) 'c0
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -0.5 * TopWebBotL}) 'cd
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY - 0.5 * TopWebL}) 'c1
                                    ilPath1.Path.AddRange(Path1)

                                Case Is = 9 'web

                                    ' Here the throat is subtracted rather than added, so the
                                    ' triangle's short side lies inside the clear depth. Example:
                                    ' BotWebL=11, Throat=0.25 gives BotWebTopL=10.5.
                                    Dim BotWebTopL As Double = BotWebL - 2 * ilPath1.Throat * GeneralInfo.Span
                                    Dim Path1 As New List(Of SlabReinforcement.SlabPoint)
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -0.5 * BotWebL}) 'c0
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -0.5 * BotWebTopL}) 'cd
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY - 0.5 * BotWebL}) 'c1
                                    ilPath1.Path.AddRange(Path1)

                                Case Is = 11 'web

                                    Dim BotWebTopL As Double = BotWebL - 2 * ilPath1.Throat * GeneralInfo.Span
                                    Dim Path1 As New List(Of SlabReinforcement.SlabPoint)
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = 0.5 * BotWebL}) 'c0
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = 0.5 * BotWebTopL}) 'cd
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY + 0.5 * BotWebL}) 'c1
                                    ilPath1.Path.AddRange(Path1)

                                Case Is = 1

                                    Dim TopWebTopL As Double = TopWebL + 2 * ilPath1.Throat * GeneralInfo.Span
                                    Dim Path1 As New List(Of SlabReinforcement.SlabPoint)
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = 0.5 * TopWebL}) 'c0
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = 0.5 * TopWebTopL}) 'cd
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY + 0.5 * TopWebL}) 'c1
                                    ilPath1.Path.AddRange(Path1)

                                Case Is = 10 'End

                                    Dim Path1 As New List(Of SlabReinforcement.SlabPoint)
                                    ' dL is half the weld's stored length in drawing units, so the
                                    ' quad is centred on the local origin.
                                    Dim dL As Double = (ilPath1.L * GeneralInfo.Span) * 0.5

                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = dL}) 'c0
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -dL}) 'cd
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY - dL}) 'c1
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY + dL}) 'c3
                                    ilPath1.Path.AddRange(Path1)

                                Case Is = 4 'End

                                    Dim Path1 As New List(Of SlabReinforcement.SlabPoint)
                                    Dim dL As Double = (ilPath1.L * GeneralInfo.Span) * 0.5

                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = dL}) 'c0
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = 0, .Y = -dL}) 'cd
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY - dL}) 'c1
                                    Path1.Add(New SlabReinforcement.SlabPoint With {.X = WX, .Y = WY + dL}) 'c3
                                    ilPath1.Path.AddRange(Path1)

                            End Select

                        Next
                End Select

            End If

            ' All welds share one rotation. This angle is the wale's plan angle less the
            ' horizontal skew.
            Dim Angle As Double = WaleAngX - WaleAngHOR
            For Each iSWeld In ConnObj.StrutWelds
                ' The rotation is about the origin, so it runs before MoveList places the path at
                ' N1.
                If iSWeld.Path.Count > 0 Then

                    GeometryHelpers.Rotate_CoordinatesMult(iSWeld.Path, 0, 0, Angle)
                    SlabReinforcement.SlabPoint.MoveList(iSWeld.Path, N1.X, N1.Y, N1.Z)

                End If
            Next

        End Sub
        ''' <summary>
        ''' Works out the waler's plan angle, converts the skew to radians and finds the reference
        ''' node. It then hands all three to SetWeldDrawingPathsPlanWaler, so weld paths for a
        ''' wale-to-wale joint are placed at the node that ReturnReferenceNodeWaleToWale returns.
        ''' </summary>
        Public Shared Sub SetWeldDrawingPathsPlanFullWaler(ByRef ConnObj As SteelConnection, ByRef StrutWaleObj As WalerAnalysis.Waler, ByRef AdjacentWaleObj As WalerAnalysis.Waler, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Nodes As List(Of NodeTools.Node), ByRef Planes As List(Of GeometryHelpers.NodeWithLayers), ByRef SmartPointsList As List(Of WallModel.WallPerimeter), ByRef MySections As List(Of WaleSectionModule.WaleSection), ByRef PropertiesSummary As CountryLookup.ProjectModel)

            Dim WaleoNodes As New List(Of NodeTools.Node)
            Dim WaleoNodesAdjacent As List(Of NodeTools.Node) = AdjacentWaleObj.GetStartEndNodes(Nodes, Planes, SmartPointsList, PropertiesSummary.Walers, True)

            '----Define Start Point----
            WaleoNodes = StrutWaleObj.GetStartEndNodes(Nodes, Planes, SmartPointsList, PropertiesSummary.Walers, True)
            Dim WaleAngX As Double = GeometryHelpers.FindAnglefromX(WaleoNodes(0), WaleoNodes(1))
            ' Degrees to radians, e.g. an AngHOR of 30 gives about 0.5236.
            Dim WaleAngHOR As Double = ConnObj.AngHOR * PI / 180
            Dim N1 As NodeTools.Node = ReturnReferenceNodeWaleToWale(ConnObj, StrutWaleObj, AdjacentWaleObj, GeneralInfo, Nodes, Planes, SmartPointsList, MySections, PropertiesSummary)
            SetWeldDrawingPathsPlanWaler(ConnObj, StrutWaleObj, WaleAngHOR, GeneralInfo, WaleAngX, N1, PropertiesSummary)

        End Sub

        ''' <summary>
        ''' Returns the drawing reference point of a wale-to-wale joint. It starts from the adjacent
        ''' wale's start node, moves half the strut wale's plan width along the adjacent wale, then
        ''' the adjacent wale's plan width along the strut wale.
        ''' </summary>
        Public Shared Function ReturnReferenceNodeWaleToWale(ByRef ConnObj As SteelConnection, ByRef StrutWaleObj As WalerAnalysis.Waler, ByRef AdjacentWaleObj As WalerAnalysis.Waler, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Nodes As List(Of NodeTools.Node), ByRef Planes As List(Of GeometryHelpers.NodeWithLayers), ByRef SmartPointsList As List(Of WallModel.WallPerimeter), ByRef MySections As List(Of WaleSectionModule.WaleSection), ByRef PropertiesSummary As CountryLookup.ProjectModel) As NodeTools.Node

            Dim WaleoNodes As New List(Of NodeTools.Node)
            Dim WaleoNodesAdjacent As List(Of NodeTools.Node) = AdjacentWaleObj.GetStartEndNodes(Nodes, Planes, SmartPointsList, PropertiesSummary.Walers, True)

            '----Define Start Point----
            WaleoNodesAdjacent = AdjacentWaleObj.GetStartEndNodes(Nodes, Planes, SmartPointsList, PropertiesSummary.Walers, True)
            WaleoNodes = StrutWaleObj.GetStartEndNodes(Nodes, Planes, SmartPointsList, PropertiesSummary.Walers, True)

            ' WaleAngX is the adjacent wale's direction and WaleAngY the strut wale's direction.
            ' The two offsets at the end use them in that order.
            Dim WaleAngX As Double = GeometryHelpers.FindAnglefromX(WaleoNodesAdjacent(0), WaleoNodesAdjacent(1))
            Dim WaleAngY As Double = GeometryHelpers.FindAnglefromX(WaleoNodes(0), WaleoNodes(1))


            Dim WaleAngHOR As Double = ConnObj.AngHOR * PI / 180
            Dim IsParallel As Boolean
            ' IsParallel is set when the adjacent wale's start node matches either end of the
            ' strut wale, rounded to 3 decimals in X and Y.
            If Round(WaleoNodesAdjacent(0).X, 3) = Round(WaleoNodes(0).X, 3) And Round(WaleoNodesAdjacent(0).Y, 3) = Round(WaleoNodes(0).Y, 3) Then
                IsParallel = True
            End If
            If Round(WaleoNodesAdjacent(0).X, 3) = Round(WaleoNodes(1).X, 3) And Round(WaleoNodesAdjacent(0).Y, 3) = Round(WaleoNodes(1).Y, 3) Then
                IsParallel = True
            End If

            Dim AdjWaleBeamLength As Double
            AdjWaleBeamLength = AdjacentWaleObj.Return_MyPlanWidth(MySections, PropertiesSummary.Connectors2, AdjacentWaleObj.WL_Index, PropertiesSummary, True)

            Dim StrutWaleBeamLength As Double
            StrutWaleBeamLength = StrutWaleObj.Return_MyPlanWidth(MySections, PropertiesSummary.Connectors2, StrutWaleObj.WL_Index, PropertiesSummary, True)

            Dim Stiffener_X As Double
            ' Stiffener_X is the strut wale's depth, scaled and skewed. It is used only as the
            ' pull-back distance when the walers do not meet at the adjacent start node.
            Stiffener_X = MySections(StrutWaleObj.WL_Index).BM.D * GeneralInfo.Span / Abs(Cos(WaleAngHOR))


            Dim N1 As New NodeTools.Node(False)
            Dim N11 As New NodeTools.Node(False)


            ' dx is half the strut wale's plan width, corrected for skew.
            Dim dx As Double = StrutWaleBeamLength * 0.5 / Abs(Cos(WaleAngHOR))

            If IsParallel Then
                N1 = WaleoNodesAdjacent(0).Clone(True)
                N11.X = N1.X
                N11.Y = N1.Y
                N11.Z = N1.Z
                N11.X += dx * Cos(WaleAngX)
                N11.Y += dx * Sin(WaleAngX)
            Else
                N1 = GeometryHelpers.OffSetNodeObj(WaleoNodesAdjacent(0), -Stiffener_X, WaleAngX, 0)
                N11.X = N1.X
                N11.Y = N1.Y
                N11.Z = N1.Z
                N11.X += dx * Cos(WaleAngX)
                N11.Y += dx * Sin(WaleAngX)
            End If
            ' Worked example: zero skew, strut wale plan width 10 (dx=5), adjacent width 8,
            ' adjacent wale along X, strut wale along Y, meeting at (0,0). The result is (5,8).
            N11.X += AdjWaleBeamLength / Abs(Cos(WaleAngHOR)) * Cos(WaleAngY)
            N11.Y += AdjWaleBeamLength / Abs(Cos(WaleAngHOR)) * Sin(WaleAngY)

            Return N11

        End Function

        ''' <summary>
        ''' Runs AttachPlateToStrutConnection for each connection. It uses the shared
        ''' CountryLookup.Project3D.GeneralInfo and no fixed thickness, so new plate thicknesses
        ''' come from the strut section.
        ''' </summary>
        Public Shared Sub AttachPlatesToAllStrutConnections(ByRef Connections As List(Of SteelConnection), ByRef PropertiesSummary As CountryLookup.ProjectModel)
            For Each ilCon In Connections
                AttachPlateToStrutConnection(ilCon, CountryLookup.Project3D.GeneralInfo, PropertiesSummary.BearingPlates, PropertiesSummary, 0)
            Next
        End Sub

        ''' <summary>
        ''' Acts only on a connection tagged to a strut (STRUT_TAG_TYPE 0) that is a strut line
        ''' (GENERALTYPE 0) with ConnectionBeamType of 0 or less; otherwise nothing changes. It
        ''' finds a bearing plate that fits the strut section, or creates one, and records its TAG
        ''' on the strut's start or end.
        ''' </summary>
        Public Shared Sub AttachPlateToStrutConnection(ByRef ConnObj As SteelConnection, ByRef GeneralInfo As ProjectInfoHelper.ProjectInfo2, ByRef Plates As List(Of SlopeStability2.BearingPlate), ByRef PropertiesSummary As CountryLookup.ProjectModel, Optional Thick As Double = 0)

            If ConnObj.STRUT_TAG_TYPE = 0 Then
                Dim StrutObj As StrutHelpers.Strut = StrutHelpers.Strut.ReturnFromTag(PropertiesSummary.Struts, ConnObj.STRUT_TAG)
                If StrutObj.GENERALTYPE = 0 Then 'strut line
                    If ConnObj.ConnectionBeamType <= 0 Then
                        Dim W_Strut As SteelBeamXml.SteelBeamSection = PropertiesSummary.Corners(StrutObj.SP_Index).BeamData

                        Dim StrutHor, StrutVer As Double
                        ' PlateSizes is the flange allowance: 6/32 = 0.1875 for UnitSystem 1 or
                        ' lower, and 25*Scale above that. The interval t is PlateSizes/(6/32), so
                        ' it is 1 in the first case and about 133.33*Scale in the second. The
                        ' initial 0.5 is always replaced.
                        Dim PlateSizes As Double = 6 / 32
                        Dim t As Double = 0.5
                        If GeneralInfo.UnitSystem > 1 Then
                            PlateSizes = 25 * GeneralInfo.Scale
                        End If
                        t = PlateSizes / (6 / 32)
                        Dim PLTW As Double = 0.5 * PlateSizes
                        Dim PLTL As Double = 2.0# * PlateSizes
                        ' Type 1 uses the depth in both directions. Type 2 uses bf and D, swapped
                        ' according to IsFlat. For any other Type, both sizes start at 0 and end
                        ' up as just the allowance, rounded.
                        Select Case W_Strut.Type
                            Case Is = 1 'angle
                                ' Each size is stretched by the cosine of its own skew angle,
                                ' vertical or horizontal, with both angles converted from degrees.
                                StrutVer = W_Strut.D / Abs(Cos(GeometryHelpers.ToRadians(ConnObj.AngVER)))
                                StrutHor = W_Strut.D / Abs(Cos(GeometryHelpers.ToRadians(ConnObj.AngHOR)))
                            Case Is = 2 'channel


                                If W_Strut.IsFlat Then
                                    StrutVer = W_Strut.bf / Abs(Cos(GeometryHelpers.ToRadians(ConnObj.AngVER)))
                                    StrutHor = W_Strut.D / Abs(Cos(GeometryHelpers.ToRadians(ConnObj.AngHOR)))
                                Else
                                    StrutVer = W_Strut.D / Abs(Cos(GeometryHelpers.ToRadians(ConnObj.AngVER)))
                                    StrutHor = W_Strut.bf / Abs(Cos(GeometryHelpers.ToRadians(ConnObj.AngHOR)))

                                End If
                        End Select

                        '----Adding a little to each flange
                        StrutVer += PlateSizes
                        StrutHor += PlateSizes
                        ' Example in the first unit system: D=10 at zero skew becomes 10.1875,
                        ' which rounds up at interval 1 to 11. The upper bound StrutVer2 is then
                        ' 11.1875.
                        StrutVer = GeometryHelpers.RoundNumberUpToInterval(StrutVer, t)
                        Dim StrutVer2 As Double = StrutVer + PlateSizes

                        StrutHor = GeometryHelpers.RoundNumberUpToInterval(StrutHor, t)
                        Dim StrutHor2 As Double = StrutHor + PlateSizes
                        ' Each size is passed with its upper bound (value plus the allowance).
                        ' PLTW and PLTL, half and twice the allowance, are passed as well.
                        Dim cArray As List(Of Integer) = SlopeStability2.BearingPlate.ReturnListOfMatchingPlates(Plates, StrutVer, StrutVer2, StrutHor, StrutHor2, PLTW, PLTL)

                        Dim PlateObj As SlopeStability2.BearingPlate
                        ' The first matching plate is reused and its ShapeType is set to 1, which
                        ' changes the plate held in Plates.
                        If cArray.Count > 0 Then

                            PlateObj = Plates(cArray(0))
                            PlateObj.ShapeType = 1
                        Else
                            ' With no match, a new plate takes the rounded sizes. Its thickness is
                            ' Thick when that is positive, otherwise the section's tP rounded up
                            ' at interval t.
                            PlateObj = New SlopeStability2.BearingPlate(True)
                            PlateObj.Width = StrutVer
                            PlateObj.Btop = StrutHor
                            If Thick > 0 Then
                                PlateObj.Thickness = Thick
                            Else
                                PlateObj.Thickness = GeometryHelpers.RoundNumberUpToInterval(W_Strut.tP, t)
                            End If

                            PlateObj.ShapeType = 1
                            ' Chr(34) is a double quote, so the name reads like PL11"x12"x1.
                            PlateObj.Name = "PL" & StrutVer & Chr(34) & "x" & StrutHor & Chr(34) & "x" & PlateObj.Thickness
                            ' Adding the new plate to Plates lets later connections with the same
                            ' sizes match it instead of creating another.
                            Plates.Add(PlateObj)

                        End If
                        ' Only one end of the strut is updated: the start tag if the connection is
                        ' at the strut's start, otherwise the end tag.
                        If ConnObj.IsAtStartOfStrut(StrutObj, PropertiesSummary.Walers) Then
                            StrutObj.AttachedStartPlateTag = PlateObj.TAG
                        Else
                            StrutObj.AttachedEndPlateTag = PlateObj.TAG
                        End If
                        ' SetWeldDrawingPathsPlan runs only after the plate tag is stored on the
                        ' strut.
                        SetWeldDrawingPathsPlan(ConnObj, PropertiesSummary)
                    End If

                End If
            End If

        End Sub

    End Class

End Module
