Option Strict Off
Option Explicit On

Imports DeepEx
Imports DeepEx.basmath
Imports CDTLib
Imports DeepEx.ArrayTools


Partial Module BuildingDamageAnalysis
    Private Const cFT2M As Double = 0.3048 ' feet to metres
    Private Const small_tol As Double = 0.000001 ' below this a length or cost counts as zero
    Private Const cDIST2FOOT_THICK As Double = 0.25 ' footing thickness as a share of its width
    Private Const cDIV2 As Double = 0.5 ' half, for midpoints
    ''' <summary>
    ''' Multiplying a radian angle by this gives degrees; SetFooting uses it to turn the wall's
    ''' direction into the footing angle THETA.
    ''' </summary>
    Private Const cRAD2DEG As Double = 180 / Math.PI
    Private Const cDEG2RAD As Double = Math.PI / 180
    ''' <summary>
    ''' A quarter turn in radians, taken off the wall's direction in SetFooting so THETA is measured
    ''' a right angle away from the wall line.
    ''' </summary>
    Private Const cPIDIV2 As Double = Math.PI / 2
    Partial Class Wall2
        '======================================================================================================
        Public Sub ReadXML(ByRef Nodes As Xml.XmlNodeList)
            ' Each child element is matched by its local name and any other name is ignored.
            ' Numeric fields are given InnerText directly, and Option Strict Off lets the text
            ' convert implicitly, so a non-numeric value raises a conversion error here.
            For Each j As Xml.XmlNode In Nodes
                Select Case j.LocalName
                    Case "Name"
                        Name = j.InnerText
                    Case "BaseEL"
                        BaseEL = j.InnerText
                    Case "TopEL"
                        TopEL = j.InnerText
                    Case "Start"
                        XmlStore.ReadNodeFromXML(j, StartNode)
                    Case "End"
                        XmlStore.ReadNodeFromXML(j, EndNode)
                    Case "LiveLoad"
                        LiveLoad = j.InnerText
                    Case "DeadLoad"
                        DeadLoad = j.InnerText
                    Case "StruttedEXTENTS"
                        XmlStore.ReadIntegerListFromXML(j, TLIST)
                    Case "Footing"
                        ' A fresh Footing is built for each Footing element, so a later one in the
                        ' same node list replaces an earlier one.
                        Foot = New FootingModule.Footing(1)
                        Foot.ReadXML(j)
                End Select
            Next
        End Sub
        '======================================================================================================
        Public Sub SetBaseAndTopEL(ByRef Nd As List(Of NodeTools.Node), ByRef Tris As List(Of Triangle))
            ' Both elevations come only from the triangles listed in TLIST; with an empty TLIST
            ' both become 0 (see GetBaseEL).
            BaseEL = GetBaseEL(Nd, Tris)
            TopEL = GetTopEL(Nd, Tris)
        End Sub
        '===============================================================================
        Public Sub SetLineLoads(ByRef Bld As Building)
            ' Live load is cleared; only wall self-weight is kept as a per-length line load.
            LiveLoad = 0
            ' Unit weight times thickness times wall height above base, clamped at zero if TopEL
            ' is below BaseEL. Example: gWall 0.15, tWall 1, TopEL 10, BaseEL 0 gives 1.5.
            DeadLoad = Math.Max(Bld.gWall * Bld.tWall * (TopEL - BaseEL), 0)
            ' The basement portion is added after the clamp and is never clamped itself. With
            ' BasementH 8 the example above becomes 1.5 + 1.2 = 2.7.
            DeadLoad += Bld.gWall * Bld.tWall * Bld.BasementH

        End Sub
        '============================================================================================
        Public Function GetBaseEL(ByRef Nd As List(Of NodeTools.Node), ByRef Tris As List(Of Triangle)) As Double
            ' Nothing assigned to a Double is 0, so an empty TLIST returns 0 rather than failing.
            GetBaseEL = Nothing
            If TLIST.Count > 0 Then
                GetBaseEL = Tris(TLIST.Item(0)).BaseElevation(Nd)
                If TLIST.Count > 1 Then
                    ' Starts at 1 because element 0 seeded the minimum.
                    For i = 1 To TLIST.Count - 1
                        GetBaseEL = Math.Min(GetBaseEL, Tris(TLIST.Item(i)).BaseElevation(Nd))
                    Next
                End If
            End If
        End Function
        '------------------------------------------------------------------------------------
        Public Function GetTopEL(ByRef Nd As List(Of NodeTools.Node), ByRef Tris As List(Of Triangle)) As Double
            ' Mirrors GetBaseEL, but takes the maximum top elevation over the TLIST triangles; an
            ' empty TLIST gives 0.
            GetTopEL = Nothing
            If TLIST.Count >= 1 Then
                GetTopEL = Tris(TLIST.Item(0)).TopElevation(Nd)
                If TLIST.Count > 1 Then
                    For i = 1 To TLIST.Count - 1
                        GetTopEL = Math.Max(GetTopEL, Tris(TLIST.Item(i)).TopElevation(Nd))
                    Next
                End If
            End If
        End Function
        '======================================================================================================
        Public Sub SetNodes(ByRef Nd As List(Of NodeTools.Node), ByRef Tris As List(Of Triangle))
            Dim StartIdx, EndIdx, i As Integer
            Dim Dis, D As Double
            ' The wall end points are found with a two-pass farthest-point search in plan over
            ' every vertex of the TLIST triangles. The seed is the first edge (N1, N2) of the
            ' first triangle. Nothing changes when TLIST is empty.
            If TLIST.Count > 0 Then
                StartIdx = Tris(TLIST.Item(0)).N1
                EndIdx = Tris(TLIST.Item(0)).N2
                ' Dis starts as the seed edge length, so the first pass moves EndIdx only to a
                ' vertex farther from StartIdx than that edge.
                Dis = Node_DistancePlan(Nd(StartIdx), Nd(EndIdx))
                For i = 0 To TLIST.Count - 1
                    D = Node_DistancePlan(Nd(StartIdx), Nd(Tris(TLIST.Item(i)).N1))
                    If D > Dis Then
                        Dis = D
                        EndIdx = Tris(TLIST.Item(i)).N1
                    End If
                    D = Node_DistancePlan(Nd(StartIdx), Nd(Tris(TLIST.Item(i)).N2))
                    If D > Dis Then
                        Dis = D
                        EndIdx = Tris(TLIST.Item(i)).N2
                    End If
                    D = Node_DistancePlan(Nd(StartIdx), Nd(Tris(TLIST.Item(i)).N3))
                    If D > Dis Then
                        Dis = D
                        EndIdx = Tris(TLIST.Item(i)).N3
                    End If
                Next
                ' Dis is not reset here. StartIdx therefore moves only to a vertex farther from
                ' EndIdx than the longest first-pass distance. Example: first-pass best 10, and a
                ' vertex 12 from EndIdx becomes the new start.
                For i = 0 To TLIST.Count - 1
                    D = Node_DistancePlan(Nd(EndIdx), Nd(Tris(TLIST.Item(i)).N1))
                    If D > Dis Then
                        Dis = D
                        StartIdx = Tris(TLIST.Item(i)).N1
                    End If
                    D = Node_DistancePlan(Nd(EndIdx), Nd(Tris(TLIST.Item(i)).N2))
                    If D > Dis Then
                        Dis = D
                        StartIdx = Tris(TLIST.Item(i)).N2
                    End If
                    D = Node_DistancePlan(Nd(EndIdx), Nd(Tris(TLIST.Item(i)).N3))
                    If D > Dis Then
                        Dis = D
                        StartIdx = Tris(TLIST.Item(i)).N3
                    End If
                Next
                ' Only X and Y are copied; the Z values of StartNode and EndNode are left as they
                ' were.
                StartNode.X = Nd(StartIdx).X
                StartNode.Y = Nd(StartIdx).Y
                EndNode.X = Nd(EndIdx).X
                EndNode.Y = Nd(EndIdx).Y
            End If

        End Sub
        '======================================================================================================
        Public Sub SetFooting(ByRef pr As ProjectInfoHelper.ProjectInfo2, ByRef GeneralBaseEL As Double)
            ' A single-stage rectangular strip footing is built under the wall, running the wall's
            ' plan length. Its top is at GeneralBaseEL, and it carries the wall's total line load.
            ' StartNode, EndNode, TopEL and the loads must already be set.
            Foot = New FootingModule.Footing(True)
            Dim FoDX As Double = 3.0
            ' Base width is 3.0 when UnitSystem is 0. Any other value divides it by 0.3048.
            If pr.UnitSystem > 0 Then FoDX = FoDX / cFT2M
            Foot.Name = Name
            Foot.Shape = Foot.ShapeRectangular
            Foot.DepthX = FoDX / cFT2M
            Foot.DepthY = Foot.DepthX
            Foot.Eccentricity2 = 60
            Foot.BaseWidthX = FoDX
            Foot.Length = TopEL - GeneralBaseEL
            ' With UnitSystem 0: 0.25 * 3.0 / 0.3048 = 2.46, which rounds to a thickness of 2.
            Foot.Thickness = Math.Round(cDIST2FOOT_THICK * FoDX / cFT2M, 0)
            ' The footing's Y width is the wall length in plan, so the footing runs along the
            ' wall.
            Foot.BaseWidthY = Node_DistancePlan(Me.StartNode, Me.EndNode)
            ' Stage arrays must be sized before IsActive(0) and Pressures(0) are indexed below.
            Foot.RedimStages(1, True)
            ' The base is set one thickness below GeneralBaseEL, so WallBaseEL returns exactly
            ' GeneralBaseEL afterwards.
            Foot.BaseElevation = GeneralBaseEL - Foot.Thickness
            Foot.IsActive(0) = False
            Foot.CenterX = cDIV2 * (Me.StartNode.X + Me.EndNode.X)
            Foot.CenterY = cDIV2 * (Me.StartNode.Y + Me.EndNode.Y)
            ' Example: a wall running along +Y has a direction angle of pi/2 from X, giving THETA
            ' = 0 degrees.
            Foot.THETA = cRAD2DEG * (FindAnglefromX(Me.StartNode, EndNode) - cPIDIV2)
            ' Line load times wall length gives the total load on the single stage. Example: 2.7
            ' per length over a 10-long wall gives 27.
            Foot.Pressures(0) = (Me.DeadLoad + Me.LiveLoad) * Foot.BaseWidthY
        End Sub

        '=================================================================================================
        Public Function WallBaseEL() As Double
            ' This is the top face of the footing. Foot must have been set by SetFooting or
            ' ReadXML first.
            WallBaseEL = Foot.BaseElevation + Foot.Thickness
        End Function
        '===================================================================================================
        Public Function WallHeight() As Double
            ' After SetFooting this equals TopEL - GeneralBaseEL, the same as Foot.Length.
            WallHeight = Me.TopEL - (Foot.BaseElevation + Foot.Thickness)
        End Function

        '========================================================================================================
        Public Function ApplicableToWallSimple(ByRef MyWall As SummaryTableBuilder.DesignSection) As Integer

            ' Returns 0 whenever the section does not use its right wall.
            ApplicableToWallSimple = 0

            If MyWall.UseRightWall = True Then
                Dim FootX = Me.Foot.CenterX
                Dim FootY = Me.Foot.CenterY
                ' The footing centre is rotated about the first wall point by minus the section
                ' angle, so the section walls line up along X and can be compared by X alone.
                If MyWall.AngleFromY <> 0 Then Rotate_Coordinates(FootX, FootY, MyWall.Walls(0).MyWall.X, MyWall.Walls(0).MyWall.Y, -ToRadians(MyWall.AngleFromY))
                ' Left of Walls(0) gives 0, strictly between Walls(0) and Walls(1) gives -1, and
                ' anything else gives 1. A centre exactly on Walls(0).X fails both tests and gives
                ' 1.
                If FootX < MyWall.Walls(0).MyWall.X Then ApplicableToWallSimple = 0 Else If FootX > MyWall.Walls(0).MyWall.X And FootX < MyWall.Walls(1).MyWall.X Then ApplicableToWallSimple = -1 Else ApplicableToWallSimple = 1
            End If

        End Function
        '========================================================================================================
        Public Function GetWallSide(ByRef Wall As WallAnalysis.RetainingWall, ByRef Section As SummaryTableBuilder.DesignSection) As Integer
            GetWallSide = 1
            Dim FootX = Me.Foot.CenterX
            Dim FootY = Me.Foot.CenterY
            ' The rotation is about the section's first wall point and uses the section angle, so
            ' Wall.X is compared in the same rotated frame.
            If Section.AngleFromY <> 0 Then Rotate_Coordinates(FootX, FootY, Section.Walls(0).MyWall.X, Section.Walls(0).MyWall.Y, -ToRadians(Section.AngleFromY))

            ' A centre exactly at Wall.X counts as side -1.
            If FootX > Wall.X Then GetWallSide = 1 Else GetWallSide = -1

        End Function
        '----------------------------------------------------------------------------------------------------------
        Public Sub RotateCoordinates(ByRef WallPoint As NodeTools.Node, ByRef angle As Double)
            ' Both ends and the footing centre turn about WallPoint by the same angle, so the
            ' footing stays centred on the wall.
            Rotate_Coordinates(StartNode, WallPoint.X, WallPoint.Y, angle)
            Rotate_Coordinates(EndNode, WallPoint.X, WallPoint.Y, angle)
            Rotate_Coordinates(Foot.CenterX, Foot.CenterY, WallPoint.X, WallPoint.Y, angle)
            ' THETA is in degrees, so the radian angle is converted before it is added, keeping
            ' the footing aligned with the rotated wall.
            Foot.THETA += (DEG(angle))
        End Sub
        '-----------------------------------------------------------------------------------------------------------
        Public Function MyEndMatchesWall2AtStart(ByRef OtherWall As Wall2) As Boolean
            ' Returns False when this wall's end coincides in plan with the other wall's start,
            ' and True otherwise. The three functions below follow the same inverted sense for
            ' their node pairs.
            If NodesMatchPlan(Me.EndNode, OtherWall.StartNode, False) Then MyEndMatchesWall2AtStart = False Else MyEndMatchesWall2AtStart = True
        End Function
        '-----------------------------------------------------------------------------------------------------------
        Public Function MyEndMatchesWall2AtEnd(ByRef OtherWall As Wall2) As Boolean
            If NodesMatchPlan(Me.EndNode, OtherWall.EndNode, False) Then MyEndMatchesWall2AtEnd = False Else MyEndMatchesWall2AtEnd = True
        End Function
        '-----------------------------------------------------------------------------------------------------------
        Public Function MyStartMatchesWall2AtStart(ByRef OtherWall As Wall2) As Boolean
            If NodesMatchPlan(Me.StartNode, OtherWall.StartNode, False) Then MyStartMatchesWall2AtStart = False Else MyStartMatchesWall2AtStart = True
        End Function
        '-----------------------------------------------------------------------------------------------------------
        Public Function MyStartMatchesWall1AtEnd(ByRef OtherWall As Wall2) As Boolean
            If NodesMatchPlan(Me.StartNode, OtherWall.EndNode, False) Then MyStartMatchesWall1AtEnd = False Else MyStartMatchesWall1AtEnd = True
        End Function
        '-----------------------------------------------------------------------------------------------------------
        Public Function MatchesWall2(ByRef OtherWall As Wall2, ByRef IsMySecondEnd As Boolean, ByRef IsHisSecondEnd As Boolean) As Boolean
            ' Four end pairings are tested in a fixed order; the first pairing that coincides sets
            ' the flags and returns False. Two walls sharing both ends therefore report
            ' end-to-start first.
            If NodesMatchPlan(Me.EndNode, OtherWall.StartNode, False) Then IsMySecondEnd = True : IsHisSecondEnd = False : MatchesWall2 = False : Exit Function
            If NodesMatchPlan(Me.StartNode, OtherWall.StartNode, False) Then IsMySecondEnd = False : IsHisSecondEnd = False : MatchesWall2 = False : Exit Function
            If NodesMatchPlan(Me.EndNode, OtherWall.EndNode, False) Then IsMySecondEnd = True : IsHisSecondEnd = True : MatchesWall2 = False : Exit Function
            If NodesMatchPlan(Me.StartNode, OtherWall.EndNode, False) Then IsMySecondEnd = False : IsHisSecondEnd = True : MatchesWall2 = False : Exit Function
            ' With no shared end the result is True and both flags keep whatever values the caller
            ' passed in.
            MatchesWall2 = True
        End Function
        '-----------------------------------------------------------------------------------------------------------
        Public Function ListOfMatchingWalls(ByRef WIdx As Integer, ByRef WLIST As List(Of Wall2)) As List(Of Integer)

            ' Collects the indices of walls in WLIST that share an end with this wall, meaning
            ' MatchesWall2 returned False. WIdx is this wall's own index and is skipped.
            ListOfMatchingWalls = New List(Of Integer)

            For i = 0 To WLIST.Count - 1
                If i <> WIdx Then
                    Dim MySecond, HisSecond As Boolean
                    ' The flags are reset for each candidate but are not read afterwards; only the
                    ' match result is used.
                    MySecond = True : HisSecond = True
                    If MatchesWall2(WLIST(i), MySecond, HisSecond) = False Then
                        ListOfMatchingWalls.Add(i)
                    End If
                End If
            Next

        End Function
    End Class
    Public Class WallResultFactory

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Builds a DamageModule.Building from one wall. The wall's plan end points, base elevation
        ''' and height are passed to SetAll. HuW.Foot must already be set, because WallHeight and
        ''' WallBaseEL read it.
        ''' </summary>
        Public Shared Function GenerateForExtrudedWall(ByRef HuW As Wall2, ByRef LCI As Integer, ByRef RES_Len As Double, ByRef I As Integer) As DamageModule.Building
            GenerateForExtrudedWall = New DamageModule.Building
            Dim cellLen = Node_DistancePlan(HuW.StartNode, HuW.EndNode)

            Dim Thick As Double = (HuW.WallHeight)
            Dim ZMIN As Double = HuW.WallBaseEL
            ' The wall height goes in as Thick, and the top of the footing goes in as ZMIN.
            GenerateForExtrudedWall.SetAll(LCI, RES_Len, HuW.StartNode.X, HuW.StartNode.Y, HuW.EndNode.X, HuW.EndNode.Y, ZMIN, Thick)
            ' SetAll must run first so that RES is populated before each entry gets its XY
            ' position.
            For k = 0 To GenerateForExtrudedWall.RES.Count - 1
                GenerateForExtrudedWall.SetXYfromWallFromNodes(GenerateForExtrudedWall.RES(k))
            Next

            GenerateForExtrudedWall.Index = I
            GenerateForExtrudedWall.Describe = CStr(I) & Chr(9) & HuW.Name

            GenerateForExtrudedWall.SoilUnitWeight = Thick
            ' Foundation width is the wall's plan length, the same value SetFooting uses for
            ' BaseWidthY.
            GenerateForExtrudedWall.FoundationWidth = cellLen
            GenerateForExtrudedWall.Describe = HuW.Name
            GenerateForExtrudedWall.LoadBearingType = 1
            GenerateForExtrudedWall.IsLocationType = 1
            GenerateForExtrudedWall.WallType = HuW.Type
            GenerateForExtrudedWall.MatCritIndex = HuW.MatCritIndex
            GenerateForExtrudedWall.eCrit = HuW.eCrit

        End Function
        '============================================================================================================
        Public Sub SetXwallFromNodes()


        End Sub
    End Class

    Public Class VertexPointProvider
        Inherits ObbeNiaMark2.VertexProvider
        ''' <summary>
        ''' Not created by the constructor; a caller must assign the list before GetPointByIndex is
        ''' used.
        ''' </summary>
        Public Points As List(Of ObbeNiaMark2.sVector3)

        Public Sub New()

        End Sub

        Public Function GetPointByIndex(ByVal i As Integer) As ObbeNiaMark2.sVector3
            ' Index i must lie within Points, otherwise the List indexer throws
            ' ArgumentOutOfRangeException.
            GetPointByIndex = Points.Item(i)
        End Function
        Public Function GetPointIndicesList() As List(Of Integer)

        End Function
    End Class

End Module
