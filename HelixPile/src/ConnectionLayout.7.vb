Partial Module ConnectionLayout
    Partial Public Class ConnectionRegenerator
        Public Overloads Shared Sub SetBasePlateWeldsAndPaths(ByRef Conn As SteelConnection, ByRef TheStrut As StrutHelpers.Strut, ByRef TheWaler As WalerAnalysis.Waler, ByRef WaleSections As List(Of WaleSectionModule.WaleSection), ByVal bLeft As Boolean, ByRef AngleToRotate As Double, ByRef WallScale As ProjectInfoHelper.ProjectInfo2, ByRef PlateOffset As NodeTools.Node, ByRef Plates As List(Of SlopeStability2.BearingPlate))

            Dim v2wPlate As SlopeStability2.BearingPlate
            If bLeft Then
                ' When bLeft is True the plate is looked up by the strut's start-plate tag,
                ' otherwise by its end-plate tag. All the geometry below comes from that one
                ' plate.
                v2wPlate = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(Plates, TheStrut.AttachedStartPlateTag)
            Else
                v2wPlate = SlopeStability2.BearingPlate.ReturnPlateBasedOnTag(Plates, TheStrut.AttachedEndPlateTag)
            End If


            ' If no plate matches the tag, the weld list is still cleared before leaving. This
            ' keeps welds from an earlier run from surviving without a plate to support them.
            If v2wPlate Is Nothing Then
                Conn.BasePlateWelds.Clear()
                Exit Sub
            End If
            ' WalerWidth starts as the plate width and may be narrowed in the multi-beam branch.
            ' It is the length handed to every base-plate weld added below.
            Dim WalerWidth As Double = v2wPlate.Width

            ' WL_Index must be a valid index into WaleSections, otherwise the list indexer throws
            ' before any weld is touched.
            Dim WaleW As WaleSectionModule.WaleSection = WaleSections(TheWaler.WL_Index)
            ' For a single beam, the wale width is just the flange width bf.
            Dim WaleWidth As Double = WaleW.BM.bf
            Dim kcl As Double = BinaryResources.GetDouble(8)
            If WaleW.UseMultipleBeams And WaleW.UseMultipleBeams Then
                ' With several beams, the clear spacing Cclear takes over kcl. Example: nBeams=2,
                ' bf=200, Cclear=50 and plate width 400 give WalerWidth = Min(2*200-50*1, 400) =
                ' 350 and WaleWidth = 2*200+50*1 = 450.
                kcl = WaleW.Cclear
                WalerWidth = Math.Min(WaleW.nBeams * WaleW.BM.bf - kcl * (WaleW.nBeams - 1), WalerWidth)
                WaleWidth = WaleW.nBeams * WaleW.BM.bf + kcl * (WaleW.nBeams - 1)
            End If

            '---------------------------------------

            Conn.BasePlateWelds.Clear()
            ' Each call registers a weld for one SideIndex: GetInt(18), 1, GetInt(21) and, when
            ' the wale is at least as wide as the plate, GetInt(15) with the flag True. These are
            ' the same indexes the Select Case below draws paths for.
            Conn.AddOrAdjustMatchingBasePlateWeld(WalerWidth, BinaryResources.GetInt(18), False)
            Conn.AddOrAdjustMatchingBasePlateWeld(WalerWidth, 1, False)
            Conn.AddOrAdjustMatchingBasePlateWeld(WalerWidth, BinaryResources.GetInt(21), False)
            If WaleWidth >= v2wPlate.Width Then Conn.AddOrAdjustMatchingBasePlateWeld(WalerWidth, BinaryResources.GetInt(15), True)

            ' X1 is the plate's Btop scaled by Span. Every path coordinate below is built in these
            ' scaled units.
            Dim BasePlateWeldX1 As Double = v2wPlate.Btop * WallScale.Span
            ' StartOrEnd sets the sign of the side-weld depth Y1 = -Throat*Span*StartOrEnd. With
            ' Throat 6 and Span 1, a plate at least as wide as the wale keeps -1 and gives Y1 =
            ' +6. A narrower plate switches to 1 and gives Y1 = -6.
            Dim StartOrEnd As Integer = -1
            If v2wPlate.Width < WaleWidth Then StartOrEnd = 1

            ' Each weld's Throat is overwritten with the connection-wide BasePlateWeld before any
            ' path is built, because every path size below scales with Throat.
            For Each W As Global.HelixPile.SteelConnection.Weld In Conn.BasePlateWelds
                W.Throat = Conn.BasePlateWeld
                Select Case W.SideIndex
                    ' The front weld is a three-point outline. Two points lie on the GetDouble(8)
                    ' line, GetDouble(11)*Throat*Span apart in X. The third drops to Y =
                    ' -Throat*Span. All X values carry the GetDouble(17) factor.
                    Case 1 'Front (External) Weld

                        Dim pth As New List(Of SlabReinforcement.SlabPoint)
                        Dim BasePlateWeldX2 As Double = BasePlateWeldX1 + BinaryResources.GetDouble(11) * W.Throat * WallScale.Span
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(17) * BasePlateWeldX1, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(17) * BasePlateWeldX2, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(17) * BasePlateWeldX1, .Y = -W.Throat * WallScale.Span})
                        ' AddRange appends, so the points go after whatever W.Path already holds.
                        W.Path.AddRange(pth)

                    ' The side weld is a four-point outline. It spans X from the GetDouble(392)
                    ' multiple to the GetDouble(17) multiple of X1, and Y from the GetDouble(8)
                    ' line to the signed depth Y1.
                    Case BinaryResources.GetInt(15) 'Side Weld
                        Dim pth As New List(Of SlabReinforcement.SlabPoint)
                        Dim BasePlateWeldY1 As Double = -W.Throat * WallScale.Span * StartOrEnd
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(392) * BasePlateWeldX1, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(17) * BasePlateWeldX1, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(17) * BasePlateWeldX1, .Y = BasePlateWeldY1})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(392) * BasePlateWeldX1, .Y = BasePlateWeldY1})
                        W.Path.AddRange(pth)

                    ' The back weld has the same triangle shape as the front weld, but every X
                    ' carries the GetDouble(392) factor instead of GetDouble(17).
                    Case BinaryResources.GetInt(18) 'Back (Internal) Weld
                        Dim pth As New List(Of SlabReinforcement.SlabPoint)
                        Dim BasePlateWeldX2 As Double = BasePlateWeldX1 + BinaryResources.GetDouble(11) * W.Throat * WallScale.Span
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(392) * BasePlateWeldX1, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(392) * BasePlateWeldX2, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(392) * BasePlateWeldX1, .Y = -W.Throat * WallScale.Span})
                        W.Path.AddRange(pth)

                    ' This side index gets exactly the same rectangle as the GetInt(15) case, so
                    ' both side welds overlap in local coordinates.
                    Case BinaryResources.GetInt(21) 'Side Weld
                        Dim pth As New List(Of SlabReinforcement.SlabPoint)
                        Dim BasePlateWeldY1 As Double = -W.Throat * WallScale.Span * StartOrEnd
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(392) * BasePlateWeldX1, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(17) * BasePlateWeldX1, .Y = BinaryResources.GetDouble(8)})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(17) * BasePlateWeldX1, .Y = BasePlateWeldY1})
                        pth.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(392) * BasePlateWeldX1, .Y = BasePlateWeldY1})
                        W.Path.AddRange(pth)
                End Select
            Next

            'Move Base Welds to the right place
            Dim A0 As Double = AngleToRotate
            ' In the second pass, paths built in the local frame are placed in the model. Welds
            ' whose SideIndex matched no case have an empty path and are skipped.
            For Each W As Global.HelixPile.SteelConnection.Weld In Conn.BasePlateWelds
                W.Throat = Conn.BasePlateWeld
                If W.Path.Count > 0 Then
                    ' The rotation about the local origin must come before the move. Moving first
                    ' would swing the already-placed path around the origin by A0.
                    GeometryHelpers.Rotate_CoordinatesMult(W.Path, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), A0)
                    ' The translation uses the plate offset for X and Y and lifts Z by the waler
                    ' elevation.
                    SlabReinforcement.SlabPoint.MoveList(W.Path, PlateOffset.X, PlateOffset.Y, TheWaler.Elevation)

                End If
            Next

        End Sub

        'PLAN WALER to WALER CONNECTIONS
        Public Overloads Shared Sub SetWalerToWalerConnections(ByRef Conns As List(Of SteelConnection), ByRef RobotProject As CountryLookup.ProjectModel)
            ' This overload pulls its lists from RobotProject. DesignLoads is passed as the wale
            ' sections, Nodes as the walls and Connectors as the plans. The scale info comes from
            ' the shared CountryLookup.Project3D.GeneralInfo rather than from RobotProject.
            Call ConnectionRegenerator.SetWalerToWalerConnections(Conns, RobotProject.Walers, RobotProject.WallPerimeters, RobotProject.DesignLoads, CountryLookup.Project3D.GeneralInfo, RobotProject.Nodes, RobotProject.Connectors, RobotProject)
        End Sub
        ''' <summary>
        ''' For each straight waler whose section Type is not 1, this pairs the start and then the
        ''' end with the neighbouring waler it links to. It reuses or creates a SteelConnection for
        ''' each pair and lets SetWalerToWalerConnection build the geometry. The Left and Right
        ''' index lists mark walers already joined at their start or end side, so the same corner is
        ''' not built again when its partner is visited later.
        ''' </summary>
        Public Overloads Shared Sub SetWalerToWalerConnections(ByRef Conns As List(Of SteelConnection), ByRef Wales As List(Of WalerAnalysis.Waler), ByRef Perimeter As List(Of WallModel.WallPerimeter), ByRef WaleSections As List(Of WaleSectionModule.WaleSection), ByRef WallScale As ProjectInfoHelper.ProjectInfo2, ByRef Walls As List(Of NodeTools.Node), ByRef Plans As List(Of GeometryHelpers.NodeWithLayers), ByRef RobotProject As CountryLookup.ProjectModel)
            ' These four locals live across loop iterations. They are assigned only in the branch
            ' that sets TheConnectionIsMade and are read only after that flag is checked, so an
            ' earlier pair's values are never used.
            Dim TheWaleToFollow As WalerAnalysis.Waler
            Dim TheAlignedWale As WalerAnalysis.Waler
            Dim TheEndWaleToFollow As WalerAnalysis.Waler
            Dim TheEndAlignedWale As WalerAnalysis.Waler
            ' With a single waler there is no neighbour to join, so nothing is done.
            If Wales.Count > 1 Then
                Dim Aligned_StartOrEndLeft As New List(Of Integer)
                Dim Aligned_StartOrEndRight As New List(Of Integer)

                ' The default stiffener thickness is snapped to the next grid step strictly above
                ' it. Unit system 1 uses the fixed GetDouble(467) step; any other system uses
                ' GetDouble(457)*Span. With step 5, an XShift of 12 gives Int(2.4)*5+5 = 15, and
                ' an exact 10 also gives Int(2)*5+5 = 15.
                Dim XShift As Double = BinaryResources.GetDouble(234)
                If WallScale.UnitSystem = 1 Then
                    XShift = Int(XShift / BinaryResources.GetDouble(467)) * BinaryResources.GetDouble(467) + BinaryResources.GetDouble(467)
                Else
                    Dim DX As Double = BinaryResources.GetDouble(457) * WallScale.Span
                    XShift = Int(XShift / DX) * DX + DX
                End If

                For i As Integer = 0 To Wales.Count - 1
                    Dim Waler As WalerAnalysis.Waler = Wales(i)
                    If Waler.WalerSectionType = WalerAnalysis.walertype.straight Then
                        ' Sections of Type 1 are left without waler-to-waler connections.
                        If WaleSections(Waler.WL_Index).Type <> 1 Then
                            If Not Aligned_StartOrEndLeft.Contains(i) Then 'Waler is not Already Aligned
                                ' A negative StartWalerIndex means the start is free, and an index
                                ' equal to i would pair the waler with itself. Both cases are
                                ' skipped. VB's And evaluates both sides, which is harmless here
                                ' because both are plain comparisons.
                                If (Waler.StartWalerIndex >= 0) And (Waler.StartWalerIndex <> i) Then 'Start Connects to Something and the Something Back 
                                    Dim StartWaler As WalerAnalysis.Waler = Wales(Waler.StartWalerIndex)
                                    Dim TheConnectionIsMade As Boolean = False
                                    ' Only a StartEndConnection at the start side leads to a
                                    ' joint. All other connection types fall through with
                                    ' TheConnectionIsMade still False.
                                    Select Case Waler.ConnectionTypeToStartWaler
                                        Case WalerAnalysis.connectiontype.StartEndConnection
                                            '---
                                            If Waler.WalesMatchW2PlanNodesOnEnd(StartWaler) Then
                                                Select Case StartWaler.ConnectionTypeToEndWaler
                                                    Case WalerAnalysis.connectiontype.NoConnection, WalerAnalysis.connectiontype.StartOnly
                                                        TheConnectionIsMade = True
                                                        Aligned_StartOrEndLeft.Add(i)
                                                        Aligned_StartOrEndRight.Add(Waler.StartWalerIndex)
                                                        TheWaleToFollow = StartWaler
                                                        TheAlignedWale = Waler
                                                End Select
                                            Else
                                                Select Case StartWaler.ConnectionTypeToStartWaler
                                                    Case WalerAnalysis.connectiontype.NoConnection, WalerAnalysis.connectiontype.StartOnly
                                                        TheConnectionIsMade = True
                                                        Aligned_StartOrEndLeft.Add(i)
                                                        Aligned_StartOrEndLeft.Add(Waler.StartWalerIndex)
                                                        TheWaleToFollow = StartWaler
                                                        TheAlignedWale = Waler
                                                End Select
                                            End If
                                    End Select
                                    If TheConnectionIsMade Then
                                        ' An existing connection between the two tags is reused.
                                        ' In that case its BaseWeld and its first stiffener's
                                        ' thickness replace the defaults, so values already stored
                                        ' on the connection carry through regeneration. A new
                                        ' connection starts from XShift and the GetDouble(17)
                                        ' weld.
                                        Dim waleConnection As SteelConnection = SteelConnection.ReturnAnyMatch(Conns, Waler.Tag, StartWaler.Tag)
                                        Dim XSh As Double = XShift
                                        Dim Tw As Double = BinaryResources.GetDouble(17)
                                        Dim IsNewConnection As Boolean = False
                                        If waleConnection Is Nothing Then
                                            waleConnection = New SteelConnection(RobotProject.GeneralInfo, True)
                                            IsNewConnection = True
                                            waleConnection.NAME = TheAlignedWale.Name & "/" & TheWaleToFollow.Name
                                        Else
                                            Tw = waleConnection.BaseWeld
                                            If waleConnection.Stiffeners.Count > 0 Then XSh = waleConnection.Stiffeners(0).T
                                        End If
                                        ' The callee writes SectionModulus again from its first
                                        ' waler argument, which is this same neighbour, so the
                                        ' value stays the followed wale's elevation.
                                        waleConnection.SectionModulus = TheWaleToFollow.Elevation
                                        ' The arguments are passed with the neighbour first and
                                        ' the current waler second. Inside the callee the
                                        ' neighbour is therefore WalerToAlign, and this waler is
                                        ' TheWaleToFollow.
                                        Call ConnectionRegenerator.SetWalerToWalerConnection(TheWaleToFollow, TheAlignedWale, waleConnection, Walls, Plans, Perimeter, WaleSections, WallScale, True, XSh, Tw, True, RobotProject)
                                        ' A new connection is added only after its geometry is
                                        ' set. If the callee throws, Conns never holds a
                                        ' half-built entry.
                                        If IsNewConnection Then Conns.Add(waleConnection)

                                    End If
                                End If
                            End If

                            ' The end side mirrors the start side, using the Right list for this
                            ' waler's end.
                            If Not Aligned_StartOrEndRight.Contains(i) Then 'Waler is not Already Aligned
                                If (Waler.EndWalerIndex >= 0) And (Waler.EndWalerIndex <> i) Then 'End Connects to Something and the Something Back 
                                    Dim EndWaler As WalerAnalysis.Waler = Wales(Waler.EndWalerIndex)
                                    Dim TheConnectionIsMade As Boolean = False
                                    Select Case Waler.ConnectionTypeToEndWaler
                                        Case WalerAnalysis.connectiontype.StartEndConnection
                                            ' If the neighbour meets at its end, its end-side type
                                            ' must be NoConnection or StartOnly. Otherwise its
                                            ' start-side type is checked instead.
                                            If Waler.WalesMatchW2PlanNodesOnEnd(EndWaler) Then
                                                Select Case EndWaler.ConnectionTypeToEndWaler
                                                    Case WalerAnalysis.connectiontype.NoConnection, WalerAnalysis.connectiontype.StartOnly
                                                        TheConnectionIsMade = True
                                                        Aligned_StartOrEndRight.Add(i)
                                                        Aligned_StartOrEndRight.Add(Waler.EndWalerIndex)
                                                        TheEndWaleToFollow = EndWaler
                                                        TheEndAlignedWale = Waler
                                                End Select
                                            Else
                                                Select Case EndWaler.ConnectionTypeToStartWaler
                                                    Case WalerAnalysis.connectiontype.NoConnection, WalerAnalysis.connectiontype.StartOnly
                                                        TheConnectionIsMade = True
                                                        Aligned_StartOrEndRight.Add(i)
                                                        Aligned_StartOrEndLeft.Add(Waler.EndWalerIndex)
                                                        TheEndWaleToFollow = EndWaler
                                                        TheEndAlignedWale = Waler
                                                    ' At the neighbour's start, a StartEndConnection is
                                                    ' also accepted here. The start-side search above
                                                    ' does not allow this, so a start-to-start meeting
                                                    ' can be joined from this waler's end.
                                                    Case WalerAnalysis.connectiontype.StartEndConnection
                                                        TheConnectionIsMade = True
                                                        TheEndWaleToFollow = EndWaler
                                                        TheEndAlignedWale = Waler
                                                        Aligned_StartOrEndRight.Add(i)
                                                        Aligned_StartOrEndLeft.Add(Waler.EndWalerIndex)
                                                End Select
                                            End If
                                    End Select

                                    If TheConnectionIsMade Then
                                        ' This reuses or creates the connection exactly as the
                                        ' start-side branch does, including inheriting BaseWeld
                                        ' and the first stiffener thickness.
                                        Dim waleConnection As SteelConnection = SteelConnection.ReturnAnyMatch(Conns, Waler.Tag, EndWaler.Tag)
                                        Dim XSh As Double = XShift
                                        Dim Tw As Double = BinaryResources.GetDouble(17)
                                        Dim IsNewEndConnection As Boolean = False
                                        If waleConnection Is Nothing Then
                                            waleConnection = New SteelConnection(RobotProject.GeneralInfo, True)
                                            IsNewEndConnection = True
                                            waleConnection.NAME = TheEndAlignedWale.Name & "/" & TheEndWaleToFollow.Name
                                        Else
                                            Tw = waleConnection.BaseWeld
                                            If waleConnection.Stiffeners.Count > 0 Then XSh = waleConnection.Stiffeners(0).T
                                        End If
                                        waleConnection.SectionModulus = TheEndWaleToFollow.Elevation
                                        ' The arguments are passed in the same neighbour-first
                                        ' order as the start-side call.
                                        Call ConnectionRegenerator.SetWalerToWalerConnection(TheEndWaleToFollow, TheEndAlignedWale, waleConnection, Walls, Plans, Perimeter, WaleSections, WallScale, True, XSh, Tw, True, RobotProject)
                                        If IsNewEndConnection Then Conns.Add(waleConnection)

                                    End If
                                End If
                            End If
                        End If
                    End If
                Next
            End If
        End Sub
        ''' <summary>
        ''' This lays out a plan corner joint between two walers. It finds which ends meet, derives
        ''' the skew angle AngleFix, and writes tags and the horizontal angle onto WWC. It then
        ''' builds two four-point flange outlines in a local frame, rotates them by the first
        ''' waler's angle and moves them to the corner. It optionally refreshes four stiffeners and
        ''' finally sets the recommended welds and weld drawing paths. XShift and Tw are only read.
        ''' </summary>
        Public Overloads Shared Sub SetWalerToWalerConnection(ByRef WalerToAlign As WalerAnalysis.Waler, ByRef TheWaleToFollow As WalerAnalysis.Waler, ByRef WWC As SteelConnection, ByRef Walls As List(Of NodeTools.Node), ByRef Plans As List(Of GeometryHelpers.NodeWithLayers), ByRef Perimeter As List(Of WallModel.WallPerimeter), ByRef WaleSections As List(Of WaleSectionModule.WaleSection), ByRef WallScale As ProjectInfoHelper.ProjectInfo2, ByVal AllowStiffeners As Boolean, ByRef XShift As Double, ByRef Tw As Double, ByVal ResetPlateSizes As Boolean, ByRef RobotProject As CountryLookup.ProjectModel)
            ' Each node list must hold at least two nodes, because indexes 0 and 1 are used as
            ' start and end throughout.
            Dim Cat1 As List(Of NodeTools.Node) = WalerToAlign.GetStartEndNodes(Walls, Plans, Perimeter, RobotProject.Walers, True)
            Dim Cat2 As List(Of NodeTools.Node) = TheWaleToFollow.GetStartEndNodes(Walls, Plans, Perimeter, RobotProject.Walers, True)
            Dim HasSameStartForStart As Boolean
            Dim HasSameStartForEnd As Boolean

            ' Despite their names, TheAngleOf_WaleToFollow is measured along WalerToAlign's nodes
            ' (Cat1), and TheAngleOf_TheStrut is measured along TheWaleToFollow's nodes (Cat2).
            Dim TheAngleOf_WaleToFollow As Double = GeometryHelpers.FindAnglefromX(Cat1(0), Cat1(1))
            Dim TheAngleOf_TheStrut As Double = GeometryHelpers.FindAnglefromX(Cat2(0), Cat2(1))

            ' Coordinates are rounded to 3 decimals, so points that differ only by floating-point
            ' noise count as the same. HasSameStartForStart is set when Cat1's start meets either
            ' end of Cat2. HasSameStartForEnd is set when Cat1's end meets either end of Cat2.
            If Math.Round(Cat1(0).X, 3) = Math.Round(Cat2(0).X, 3) And Math.Round(Cat1(0).Y, 3) = Math.Round(Cat2(0).Y, 3) Then HasSameStartForStart = True
            If Math.Round(Cat1(0).X, 3) = Math.Round(Cat2(1).X, 3) And Math.Round(Cat1(0).Y, 3) = Math.Round(Cat2(1).Y, 3) Then HasSameStartForStart = True
            If Math.Round(Cat1(1).X, 3) = Math.Round(Cat2(0).X, 3) And Math.Round(Cat1(1).Y, 3) = Math.Round(Cat2(0).Y, 3) Then HasSameStartForEnd = True
            If Math.Round(Cat1(1).X, 3) = Math.Round(Cat2(1).X, 3) And Math.Round(Cat1(1).Y, 3) = Math.Round(Cat2(1).Y, 3) Then HasSameStartForEnd = True

            Dim Joist1Width As Double = WalerToAlign.Return_MyPlanWidth(WaleSections, RobotProject.Connectors2, WalerToAlign.WL_Index, RobotProject, True)
            Dim Joist2Width As Double = TheWaleToFollow.Return_MyPlanWidth(WaleSections, RobotProject.Connectors2, TheWaleToFollow.WL_Index, RobotProject, True)
            Dim WalerShiftPoint As NodeTools.Node
            WalerShiftPoint = New NodeTools.Node(False)

            Dim AngleFix As Double
            ' When Cat1's end is the shared point, the angle difference is shifted by
            ' GetDouble(14). If it falls below GetDouble(2827), GetDouble(397) is added to bring
            ' it back into range. Otherwise the difference is shifted by GetDouble(12) instead.
            If HasSameStartForEnd Then
                AngleFix = TheAngleOf_TheStrut - (TheAngleOf_WaleToFollow + BinaryResources.GetDouble(14))
                If AngleFix < BinaryResources.GetDouble(2827) Then AngleFix = BinaryResources.GetDouble(397) + AngleFix
            Else
                TheAngleOf_TheStrut = GeometryHelpers.FindAnglefromX(Cat2(0), Cat2(1))
                AngleFix = TheAngleOf_TheStrut - (TheAngleOf_WaleToFollow - BinaryResources.GetDouble(12))
            End If

            WWC.SectionModulus = WalerToAlign.Elevation
            WWC.WALER_TAG = WalerToAlign.Tag
            WWC.STRUT_TAG = TheWaleToFollow.Tag
            WWC.STRUT_TAG_TYPE = 1
            ' AngHOR stores AngleFix scaled by the ratio GetDouble(90)/GetDouble(10).
            WWC.AngHOR = (AngleFix * BinaryResources.GetDouble(90)) / BinaryResources.GetDouble(10)

            ' StrutBplate is the section of WalerToAlign, and WalerBplate (below) is the section
            ' of TheWaleToFollow.
            Dim StrutBplate As SteelBeamXml.SteelBeamSection = WaleSections(WalerToAlign.WL_Index).BM
            Dim StrutTf As Double = StrutBplate.tf * WallScale.Span 'Strut Flange Thickness
            ' Dividing by |Cos(AngleFix)| stretches a depth to its length along a skewed cut.
            ' Example: for depth minus flange 290 at Span 1, AngleFix 0 gives 290. When Cos is
            ' exactly zero, Double division yields infinity and every derived length follows.
            Dim StrutWidth As Double = (StrutBplate.D - StrutBplate.tf) * WallScale.Span / Math.Abs(Math.Cos(AngleFix)) 'Strut Member height with Angle 

            Dim WalerBplate As SteelBeamXml.SteelBeamSection = WaleSections(TheWaleToFollow.WL_Index).BM
            Dim WalerTf As Double = WalerBplate.tf / BinaryResources.GetDouble(11) / Math.Abs(Math.Cos(AngleFix))
            Dim WalerWebTf As Double = (WalerBplate.D - WalerBplate.tf / BinaryResources.GetDouble(11)) / Math.Abs(Math.Cos(AngleFix))
            ' The web extension is the stiffener thickness XShift, scaled and stretched like the
            ' other lengths.
            Dim WalerWebExt As Double = XShift * WallScale.Span / Math.Abs(Math.Cos(AngleFix))
            Dim WalerHeight As Double = WalerBplate.D * WallScale.Span / Math.Abs(Math.Cos(AngleFix))
            Dim WalerFlangePath As New List(Of SlabReinforcement.SlabPoint)
            Dim StrutFlangePath As New List(Of SlabReinforcement.SlabPoint)
            Dim StrutNewCenter As New NodeTools.Node(False)
            Dim LengthToOffset As Double = Joist2Width * BinaryResources.GetDouble(17) / Math.Abs(Math.Cos(AngleFix))
            ' When Cat1's start is the shared point, the outlines are anchored there. Otherwise
            ' the anchor is Cat1's end, stepped back by the stretched waler depth along the waler
            ' direction.
            If HasSameStartForStart Then
                WalerShiftPoint = Cat1(0).Clone(False)
                StrutNewCenter.X = WalerShiftPoint.X
                StrutNewCenter.Y = WalerShiftPoint.Y
                StrutNewCenter.Z = WalerShiftPoint.Z

                ' The reference centre moves half-way or so across the second waler's plan width
                ' (the GetDouble(17) factor) along the first waler's direction.
                StrutNewCenter.X += LengthToOffset * Math.Cos(TheAngleOf_WaleToFollow)
                StrutNewCenter.Y += LengthToOffset * Math.Sin(TheAngleOf_WaleToFollow)
            Else
                WalerShiftPoint = GeometryHelpers.OffSetNodeObj(Cat1(1), -WalerHeight, TheAngleOf_WaleToFollow, BinaryResources.GetDouble(8))
                StrutNewCenter.X = WalerShiftPoint.X
                StrutNewCenter.Y = WalerShiftPoint.Y
                StrutNewCenter.Z = WalerShiftPoint.Z

                StrutNewCenter.X += LengthToOffset * Math.Cos(TheAngleOf_WaleToFollow)
                StrutNewCenter.Y += LengthToOffset * Math.Sin(TheAngleOf_WaleToFollow)
            End If


            ' The reference centre then moves by the first waler's plan width along the second
            ' waler's direction, both stretched by the skew.
            StrutNewCenter.X += Joist1Width / Math.Abs(Math.Cos(AngleFix)) * Math.Cos(TheAngleOf_TheStrut)
            StrutNewCenter.Y += Joist1Width / Math.Abs(Math.Cos(AngleFix)) * Math.Sin(TheAngleOf_TheStrut)

            ' Points 0 and 1 lie on the skewed cut at the flange thickness and at the member
            ' depth. Points 2 and 3 repeat them pushed WalerWebExt along local X. N1 and N2 below
            ' rely on this point order.
            WalerFlangePath.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8) + StrutTf * Math.Sin(AngleFix), .Y = BinaryResources.GetDouble(8) - StrutTf, .Z = WalerToAlign.Elevation})
            WalerFlangePath.Add(New SlabReinforcement.SlabPoint With {.X = BinaryResources.GetDouble(8) + StrutWidth * Math.Sin(AngleFix), .Y = BinaryResources.GetDouble(8) - StrutWidth * Math.Cos(AngleFix), .Z = WalerToAlign.Elevation})
            WalerFlangePath.Add(New SlabReinforcement.SlabPoint With {.X = WalerFlangePath(0).X + WalerWebExt, .Y = WalerFlangePath(0).Y, .Z = WalerToAlign.Elevation})
            WalerFlangePath.Add(New SlabReinforcement.SlabPoint With {.X = WalerFlangePath(1).X + WalerWebExt, .Y = WalerFlangePath(1).Y, .Z = WalerToAlign.Elevation})

            ' One flange thickness is removed from the depth before the second outline is made.
            ' StrutFlangePath is therefore WalerFlangePath shifted along local X by D/|Cos| -
            ' tf*Span. For D=300, tf=10, Span=1 and AngleFix 0, that shift is 290.
            WalerHeight += -WalerBplate.tf * WallScale.Span

            For i As Integer = 0 To 3
                StrutFlangePath.Add(New SlabReinforcement.SlabPoint)
                StrutFlangePath(i).X = WalerFlangePath(i).X + WalerHeight
                StrutFlangePath(i).Y = WalerFlangePath(i).Y
                StrutFlangePath(i).Z = WalerFlangePath(i).Z
            Next


            ' Both outlines are rotated about the local origin by the same angle and only then
            ' moved to the anchor. Doing it in this order keeps them parallel to the waler at the
            ' corner.
            GeometryHelpers.Rotate_CoordinatesMult(WalerFlangePath, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), TheAngleOf_WaleToFollow)
            GeometryHelpers.Rotate_CoordinatesMult(StrutFlangePath, BinaryResources.GetDouble(8), BinaryResources.GetDouble(8), TheAngleOf_WaleToFollow)

            ' Only X and Y come from the anchor. Z is moved by the GetDouble(8) constant, so the
            ' points keep the elevation set when they were built.
            SlabReinforcement.SlabPoint.MoveList(WalerFlangePath, WalerShiftPoint.X, WalerShiftPoint.Y, BinaryResources.GetDouble(8))
            SlabReinforcement.SlabPoint.MoveList(StrutFlangePath, WalerShiftPoint.X, WalerShiftPoint.Y, BinaryResources.GetDouble(8))

            Dim StrutTop As Double = WalerToAlign.Elevation + StrutBplate.D / BinaryResources.GetDouble(11) * WallScale.Span
            ' StrutBot is the elevation lowered by a fraction of the web thickness. It is the Z
            ' given to every stiffener path below.
            Dim StrutBot As Double = WalerToAlign.Elevation - StrutBplate.tw / BinaryResources.GetDouble(11) * WallScale.Span
            ' Housing and WeldLength are not multiplied by Span, unlike the outline lengths. They
            ' are stored as stiffener Height and Width.
            Dim Housing As Double = (StrutBplate.bf - StrutBplate.tw) * BinaryResources.GetDouble(17)
            Dim WeldLength As Double = (StrutBplate.D - BinaryResources.GetDouble(11) * StrutBplate.tf) / Math.Abs(Math.Cos(AngleFix))

            If AllowStiffeners Then
                ' Plate sizes are reset before the stiffeners are refreshed, so the stiffeners are
                ' sized against the reset connection.
                Call WWC.ResetPlateSizes(RobotProject)

                ' Existing stiffeners are reused. Only slots missing up to four are created, with
                ' the default XShift thickness and Tw weld. Reused stiffeners keep their own T and
                ' Weld, but their Width, Height, nodes and path are rewritten.
                Dim LastStiffenerIndex As Integer = WWC.Stiffeners.Count - 1
                For i As Integer = 0 To 3
                    Dim S As New Global.HelixPile.SteelConnection.StiffenerPlate
                    If i > LastStiffenerIndex Then
                        WWC.Stiffeners.Add(New Global.HelixPile.SteelConnection.StiffenerPlate With {.Name = "FlangeStiff-" & i, .T = XShift, .Height = Housing, .Width = WeldLength, .Weld = Tw})
                    End If


                    S = WWC.Stiffeners(i)
                    ' The path is cleared first so that regenerating a connection does not pile up
                    ' old points.
                    S.Path.Clear()
                    ' N1 and N2 are midpoints across the waler outline, pairing point 0 with point
                    ' 3 and point 1 with the GetInt(3) point.
                    S.N1 = SlabReinforcement.SlabPoint.NodeMiddle(WalerFlangePath(0), WalerFlangePath(3))
                    S.N2 = SlabReinforcement.SlabPoint.NodeMiddle(WalerFlangePath(1), WalerFlangePath(BinaryResources.GetInt(3)))
                    S.Width = WeldLength
                    S.Height = Housing
                    ' Stiffeners 0 and 2 follow the waler outline and 1 and 3 follow the strut
                    ' outline. The first two get LocationType 1 and the last two get 0. All four
                    ' sit at StrutBot.
                    Select Case i
                        Case Is = 0
                            S.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(WalerFlangePath))
                            S.LocationType = 1
                            Call SlabReinforcement.SlabPoint.SetZ(S.Path, StrutBot)

                        Case Is = 1
                            S.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(StrutFlangePath))
                            S.LocationType = 1
                            Call SlabReinforcement.SlabPoint.SetZ(S.Path, StrutBot)

                        Case Is = 2
                            S.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(WalerFlangePath))
                            S.LocationType = 0
                            Call SlabReinforcement.SlabPoint.SetZ(S.Path, StrutBot)

                        Case Is = 3
                            S.Path.AddRange(SlabReinforcement.SlabPoint.CloneList(StrutFlangePath))
                            S.LocationType = 0
                            Call SlabReinforcement.SlabPoint.SetZ(S.Path, StrutBot)

                    End Select
                Next

                If WWC.Stiffeners.Count > BinaryResources.GetInt(15) Then
                    WWC.Stiffeners.RemoveRange(BinaryResources.GetInt(15), WWC.Stiffeners.Count - 3)

                End If
            End If
            ' Recommended welds depend on the skew and on whether the joint is at Cat1's start.
            If ResetPlateSizes Then
                Call SetRecommendedWeldsOnCornerWaler(WWC, TheWaleToFollow, AngleFix, HasSameStartForStart, RobotProject)
            End If

            ' Weld drawing paths are rebuilt on every call, centred on StrutNewCenter, whether or
            ' not stiffeners or plate sizes were reset.
            Call SetWeldDrawingPathsPlanWaler(WWC, TheWaleToFollow, AngleFix, WallScale, TheAngleOf_TheStrut, StrutNewCenter, RobotProject)

        End Sub
        ''' <summary>
        ''' This repeats the end matching, skew angle and centre offsets of
        ''' SetWalerToWalerConnection and returns only the reference centre. It does not write to
        ''' WWC or build any outlines. Changes to the corner geometry in either method need to be
        ''' mirrored in the other so the returned centre matches the drawn weld paths.
        ''' </summary>
        Public Overloads Shared Function WalerToWalerReferenceNode(ByRef WalerToAlign As WalerAnalysis.Waler, ByRef TheWaleToFollow As WalerAnalysis.Waler, ByRef WWC As SteelConnection, ByRef Walls As List(Of NodeTools.Node), ByRef Plans As List(Of GeometryHelpers.NodeWithLayers), ByRef Perimeter As List(Of WallModel.WallPerimeter), ByRef WaleSections As List(Of WaleSectionModule.WaleSection), ByRef WallScale As ProjectInfoHelper.ProjectInfo2, ByRef RobotProject As CountryLookup.ProjectModel) As NodeTools.Node
            Dim Cat1 As List(Of NodeTools.Node) = WalerToAlign.GetStartEndNodes(Walls, Plans, Perimeter, RobotProject.Walers, True)
            Dim Cat2 As List(Of NodeTools.Node) = TheWaleToFollow.GetStartEndNodes(Walls, Plans, Perimeter, RobotProject.Walers, True)
            Dim HasSameStartForStart As Boolean
            Dim HasSameStartForEnd As Boolean

            Dim TheAngleOf_WaleToFollow As Double = GeometryHelpers.FindAnglefromX(Cat1(0), Cat1(1))
            Dim TheAngleOf_TheStrut As Double = GeometryHelpers.FindAnglefromX(Cat2(0), Cat2(1))

            ' Both flags start False and are set only by these rounded comparisons, exactly as in
            ' SetWalerToWalerConnection.
            If Math.Round(Cat1(0).X, 3) = Math.Round(Cat2(0).X, 3) And Math.Round(Cat1(0).Y, 3) = Math.Round(Cat2(0).Y, 3) Then HasSameStartForStart = True
            If Math.Round(Cat1(0).X, 3) = Math.Round(Cat2(1).X, 3) And Math.Round(Cat1(0).Y, 3) = Math.Round(Cat2(1).Y, 3) Then HasSameStartForStart = True
            If Math.Round(Cat1(1).X, 3) = Math.Round(Cat2(0).X, 3) And Math.Round(Cat1(1).Y, 3) = Math.Round(Cat2(0).Y, 3) Then HasSameStartForEnd = True
            If Math.Round(Cat1(1).X, 3) = Math.Round(Cat2(1).X, 3) And Math.Round(Cat1(1).Y, 3) = Math.Round(Cat2(1).Y, 3) Then HasSameStartForEnd = True


            Dim Joist1Width As Double = WalerToAlign.Return_MyPlanWidth(WaleSections, RobotProject.Connectors2, WalerToAlign.WL_Index, RobotProject, True)
            Dim Joist2Width As Double = TheWaleToFollow.Return_MyPlanWidth(WaleSections, RobotProject.Connectors2, TheWaleToFollow.WL_Index, RobotProject, True)
            Dim WalerShiftPoint As NodeTools.Node
            WalerShiftPoint = New NodeTools.Node(False)
            Dim AngleFix As Double
            ' The skew angle is derived the same way as in SetWalerToWalerConnection, so the same
            ' end configuration yields the same AngleFix.
            If HasSameStartForEnd Then
                AngleFix = TheAngleOf_TheStrut - (TheAngleOf_WaleToFollow + BinaryResources.GetDouble(14))
                If AngleFix < BinaryResources.GetDouble(2827) Then AngleFix = BinaryResources.GetDouble(397) + AngleFix
            Else
                TheAngleOf_TheStrut = GeometryHelpers.FindAnglefromX(Cat2(0), Cat2(1))
                AngleFix = TheAngleOf_TheStrut - (TheAngleOf_WaleToFollow - BinaryResources.GetDouble(12))
            End If
            Dim StrutBplate As SteelBeamXml.SteelBeamSection = WaleSections(WalerToAlign.WL_Index).BM
            Dim StrutWidth As Double = (StrutBplate.D - StrutBplate.tf) * WallScale.Span / Math.Abs(Math.Cos(AngleFix)) 'Strut Member height with Angle 

            Dim WalerBplate As SteelBeamXml.SteelBeamSection = WaleSections(TheWaleToFollow.WL_Index).BM
            Dim WalerTf As Double = WalerBplate.tf / BinaryResources.GetDouble(11) / Math.Abs(Math.Cos(AngleFix))
            Dim WalerWebTf As Double = (WalerBplate.D - WalerBplate.tf / BinaryResources.GetDouble(11)) / Math.Abs(Math.Cos(AngleFix))
            ' Here the full stretched depth is used. That equals WalerHeight in
            ' SetWalerToWalerConnection before its flange deduction, so the end-case anchor lands
            ' on the same point.
            Dim WalerWebExt As Double = WalerBplate.D * WallScale.Span / Math.Abs(Math.Cos(AngleFix))
            Dim WalerFlangePath As New List(Of SlabReinforcement.SlabPoint)
            Dim StrutFlangePath As New List(Of SlabReinforcement.SlabPoint)
            Dim StrutNewCenter As New NodeTools.Node(False)
            Dim LengthToOffset As Double = Joist2Width * BinaryResources.GetDouble(17) / Math.Abs(Math.Cos(AngleFix))

            If HasSameStartForStart Then
                ' Cat1's start node is used directly. It is only read for X, Y and Z, and
                ' StrutNewCenter is a separate node.
                WalerShiftPoint = Cat1(0)
                StrutNewCenter.X = WalerShiftPoint.X
                StrutNewCenter.Y = WalerShiftPoint.Y
                StrutNewCenter.Z = WalerShiftPoint.Z

                StrutNewCenter.X += LengthToOffset * Math.Cos(TheAngleOf_WaleToFollow)
                StrutNewCenter.Y += LengthToOffset * Math.Sin(TheAngleOf_WaleToFollow)
            Else
                WalerShiftPoint = GeometryHelpers.OffSetNodeObj(Cat1(1), -WalerWebExt, TheAngleOf_WaleToFollow, BinaryResources.GetDouble(8))
                StrutNewCenter.X = WalerShiftPoint.X
                StrutNewCenter.Y = WalerShiftPoint.Y
                StrutNewCenter.Z = WalerShiftPoint.Z

                StrutNewCenter.X += LengthToOffset * Math.Cos(TheAngleOf_WaleToFollow)
                StrutNewCenter.Y += LengthToOffset * Math.Sin(TheAngleOf_WaleToFollow)
            End If
            StrutNewCenter.X += Joist1Width / Math.Abs(Math.Cos(AngleFix)) * Math.Cos(TheAngleOf_TheStrut)
            StrutNewCenter.Y += Joist1Width / Math.Abs(Math.Cos(AngleFix)) * Math.Sin(TheAngleOf_TheStrut)

            ' The returned node is the one created in this call, so changes made to it by the
            ' caller do not reach Cat1 or Cat2.
            Return StrutNewCenter

        End Function

    End Class

End Module
