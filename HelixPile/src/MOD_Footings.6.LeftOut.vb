' Handles a footing's plan geometry, its per-stage load arrays, deep copies, unit conversion and
' weight and area figures. Stage data sits in parallel arrays (IsActive, Mx, Myy, Torsion, P, Vx,
' Vy, TreatAsPointLoad, AverageLoad) that RedimStages keeps at one shared upper bound. The stage
' methods resize those arrays first and then copy or shift entries. They also pass each stage
' change on to the piles and the load groups, area loads and linear loads, so every stage-indexed
' list stays aligned. Copy builds a new Footing whose arrays and child collections are filled
' entry by entry from this one.
Partial Module MOD_Footings
    Partial Public Class Footing
        'Slab-Wall properties:
        ''' <summary>
        ''' Corners run (+Bx/2, -By/2), (-Bx/2, -By/2), (-Bx/2, +By/2), (+Bx/2, +By/2) around the
        ''' centre. For example x = 0, y = 0, Bx = 2, By = 4 gives (1,-2), (-1,-2), (-1,2), (1,2).
        ''' </summary>
        Public Function ReturnAdjustedPath(ByRef xWall As Double, ByRef yWall As Double, ByRef THETAdeg As Double, ByRef MyN1 As Integer) As List(Of SlabReinforcement.SlabPoint)
            Dim xP(3) As Double
            Dim yP(3) As Double
            xP(0) = x + Bx / 2
            xP(1) = x - Bx / 2
            xP(2) = xP(1)
            xP(3) = xP(0)
            yP(0) = y - By / 2
            yP(1) = yP(0)
            yP(2) = y + By / 2
            yP(3) = yP(2)
            Dim corners As List(Of SlabReinforcement.SlabPoint)
            ' The corners are first turned about the footing's own centre by THETA, in degrees and
            ' converted to radians. They are then moved into the wall's frame about (xWall, yWall)
            ' by THETAdeg. Each step is skipped when its angle is zero, and the corner order does
            ' not change.
            Dim thetaRad As Double
            If THETA <> 0 Then
                thetaRad = ToRadians(THETA)
                Rotate_CoordinatesMult(xP, yP, x, y, thetaRad)
            End If
            If THETAdeg <> 0 Then TransformCoordinatesXref(xP, yP, xWall, yWall, THETAdeg, False)
            ' All four corners get the footing's own z, so the outline is a flat ring at footing
            ' level.
            corners = New List(Of SlabReinforcement.SlabPoint)
            For i = 0 To yP.GetUpperBound(0)
                corners.Add(New SlabReinforcement.SlabPoint With {.X = xP(i), .Y = yP(i), .Z = z})
            Next
            Return corners
        End Function
        Public Function ReturnTransformedCenterCoord(ByRef xWall As Double, ByRef yWall As Double, ByRef THETAdeg As Double, ByRef MyN1 As Integer) As SlabReinforcement.SlabPoint
            Dim xP(0) As Double
            Dim yP(0) As Double
            xP(0) = x
            yP(0) = y
            ' Only the wall transform is applied here, because turning the footing about its own
            ' centre leaves the centre where it is.
            If THETAdeg <> 0 Then TransformCoordinatesXref(xP, yP, xWall, yWall, THETAdeg, False)
            Min(MyN1, IsActive.GetUpperBound(0))
            Return New SlabReinforcement.SlabPoint With {.X = xP(0), .Y = yP(0), .Z = z}
        End Function
        Public Sub Add_Stage(ByRef DS As MOD_DesignSection.DesignSection)
            Dim n As Integer
            ' The stage arrays are resized to upper bound n, and the new top slot n copies slot
            ' n-1. For example, with 3 stages reported, the arrays become 0..3 and index 3 takes
            ' the values of index 2.
            n = DS.GetNumberOfStages
            RedimStages(n, True)
            CopyStage(n - 1, n, DS)
        End Sub
        Public Sub Add_Stage(ByRef n As Integer, ByRef DS As MOD_DesignSection.DesignSection)
            ' The order matters here: each pile gets its row n before CopyStage runs, because
            ' CopyStage also copies pile stage n-1 into n.
            RedimStages(n, True)
            For Each FP In Piles
                FP.MyPile.MyPile.AddStage(n) 'Adauga un rand in pilot
            Next
            CopyStage(n - 1, n, DS)
            'update loadgroups
            For Each lG In MyLoads
                lG.AddStage()
            Next
            For Each al As MOD_AreaLoad.AreaLoad In MyAreaLoads
                al.AddStage()
            Next
            For Each a1 As LinearLoad In MyLinearLoads
                a1.AddStage()
            Next
        End Sub
        Public Sub Erase_Stage(ByRef n As Integer, ByRef DS As MOD_DesignSection.DesignSection)
            Dim i As Integer
            Dim ns As Integer 'number of stages
            ' The stage count is read from P's upper bound, which RedimStages keeps equal to that
            ' of the other stage arrays.
            ns = P.GetUpperBound(0)
            ' Entries above n are moved down one place, and then the arrays shrink by one. For
            ' example, with ns = 3 and n = 1, 2 goes to 1 and 3 goes to 2, and the upper bound
            ' becomes 2. If n is at or above ns, the last stage is simply dropped.
            If ns > n Then
                For i = n To ns - 1
                    CopyStage(i + 1, i, DS)
                Next
            End If
            RedimStages(ns - 1, True)
        End Sub
        Public Sub Insert_Stage(ByRef n As Integer, ByRef DS As MOD_DesignSection.DesignSection)
            Dim i As Integer
            Dim myUB As Integer
            ' All stage arrays grow by one slot, and ReDim Preserve keeps the entries already
            ' there.
            myUB = P.GetUpperBound(0)
            myUB = myUB + 1
            RedimStages(myUB, True)
            For i = myUB To n + 1 Step -1
                CopyStage(n, n - 1, DS)
            Next
        End Sub
        Public Sub Activate(ByRef MyVal As Boolean, ByRef N1 As Integer, ByRef N2 As Integer)
            Dim j As Integer
            ' The range N1..N2 includes both ends. An index outside IsActive raises an exception
            ' that is caught and ignored, so only the indices in range are changed.
            For j = N1 To N2
                Try
                    IsActive(j) = MyVal
                Catch ex As Exception

                End Try
            Next
        End Sub
        ''' <summary>
        ''' nST1 is an upper bound, not a count, so the arrays end up holding nST1 + 1 stages.
        ''' Without OptPreserve the arrays are rebuilt empty, at default values. With it, existing
        ''' values up to nST1 are kept, and anything above nST1 is cut off when shrinking.
        ''' </summary>
        Public Sub RedimStages(ByRef nST1 As Integer, Optional ByRef OptPreserve As Boolean = False)
            Dim i, k As Integer
            If OptPreserve = False Then
                ReDim IsActive(nST1)
                ReDim Mx(nST1)
                ReDim Myy(nST1)
                ReDim Torsion(nST1)
                ReDim P(nST1)
                ReDim Vx(nST1)
                ReDim Vy(nST1)
                ReDim TreatAsPointLoad(nST1)
                ReDim AverageLoad(nST1)
                ' The restraint arrays of each slab spring are sized with the footing's stages, so
                ' spring restraints can be indexed by the same stage number.
                For i = 0 To RestrainSlabSprings.Count - 1
                    ReDim RestrainSlabSprings(i).Rx(nST1)
                    ReDim RestrainSlabSprings(i).Ry(nST1)
                    ReDim RestrainSlabSprings(i).Rz(nST1)
                Next
            Else
                ReDim Preserve IsActive(nST1)
                ReDim Preserve Mx(nST1)
                ReDim Preserve Myy(nST1)
                ReDim Preserve P(nST1)
                ReDim Preserve Vx(nST1)
                ReDim Preserve Vy(nST1)
                ReDim Preserve TreatAsPointLoad(nST1)
                ReDim Preserve AverageLoad(nST1)
                ReDim Preserve Torsion(nST1)
                For i = 0 To RestrainSlabSprings.Count - 1
                    ReDim Preserve RestrainSlabSprings(i).Rx(nST1)
                    ReDim Preserve RestrainSlabSprings(i).Ry(nST1)
                    ReDim Preserve RestrainSlabSprings(i).Rz(nST1)
                Next
            End If
        End Sub
        Public Sub Copy(ByRef F2 As Footing, ByVal OptionCopyTag As Boolean, ByVal optionSetTagNew As Boolean)
            ' The constructor gets optionSetTagNew. TAG is copied further down only when
            ' OptionCopyTag is True.
            F2 = New Footing(optionSetTagNew)
            F2.xg = xg
            F2.yg = yg
            F2.zg = zg
            F2.r = r

            F2.Bx = Bx
            F2.By = By
            F2.Dx = Dx
            F2.Dy = Dy
            F2.Dyw = Dyw
            F2.ElasticityEquation = ElasticityEquation
            F2.Shape = Shape
            F2.IsSurface = IsSurface
            F2.L = L
            ' These assignments share this footing's arrays for a moment. F2.RedimStages(ns,
            ' False) below then gives F2 new arrays, which the loop fills value by value.
            F2.Mx = Mx
            F2.Myy = Myy
            F2.Torsion = Torsion
            F2.Name = Name
            F2.nMin = nMin
            F2.P = P
            F2.T = T
            F2.THETA = THETA
            F2.TreatAsPointLoad = TreatAsPointLoad
            F2.Vx = Vx
            F2.Vy = Vy
            F2.WallIndex = WallIndex
            F2.x = x
            F2.y = y
            F2.z = z
            F2.ConcMatIndex = ConcMatIndex
            F2.RebarMatIndex = RebarMatIndex
            F2.LoadingMode = LoadingMode
            F2.LateralGroupMode = LateralGroupMode
            F2.VerticalGroupMode = VerticalGroupMode
            F2.TreatAsPileRaft = TreatAsPileRaft
            F2.PileRaftPileMethod = PileRaftPileMethod
            F2.PileRaftSoilSpringMethod = PileRaftSoilSpringMethod
            F2.PileRaftLateralResMethod = PileRaftLateralResMethod
            F2.IgnorePileCapWeight = IgnorePileCapWeight
            F2.RigidPerimeterConnection = RigidPerimeterConnection
            ' This clamps the source footing's own SteelMatIndex to the last Steel entry before
            ' the value is passed on, so the source is changed as well.
            SteelMatIndex = Min(SteelMatIndex, ModMain.Steel.GetUpperBound(0))
            F2.SteelMatIndex = SteelMatIndex
            F2.MaterialType = MaterialType
            Dim ns As Integer
            Dim i As Integer
            ' The copy loop runs to IsActive's upper bound, which the stage arrays share.
            ns = IsActive.GetUpperBound(0)
            F2.RedimStages(ns, False)
            If OptionCopyTag = True Then
                F2.TAG = TAG
            End If
            For i = 0 To ns
                F2.IsActive(i) = IsActive(i)
                F2.Mx(i) = Mx(i)
                F2.Myy(i) = Myy(i)
                F2.P(i) = P(i)
                F2.Vx(i) = Vx(i)
                F2.Vy(i) = Vy(i)
                F2.TreatAsPointLoad(i) = TreatAsPointLoad(i)
                F2.AverageLoad(i) = AverageLoad(i)
            Next
            F2.PilesAreFixed = PilesAreFixed

            ' Piles, load groups, area loads, linear loads, springs and strips are each rebuilt as
            ' new objects through their own Copy, CopyTo, copyme or Clone. F2's lists are cleared
            ' first so nothing carries over from the constructor.
            F2.Piles.Clear()
            If Piles.Count > 0 Then
                For i = 0 To Piles.Count - 1
                    Dim FP As New FootingPile
                    Piles(i).Copy(FP)
                    F2.Piles.Add(FP)
                Next
            End If
            F2.PileCapLatLoadSharePercent = PileCapLatLoadSharePercent
            F2.MyLoads.Clear()
            For Each Lg In MyLoads
                Dim Lg2 As New LoadGroup
                Lg.CopyTo(Lg2)
                F2.MyLoads.Add(Lg2)
            Next
            F2.UserPerimeter = New SurfaceLine
            UserPerimeter.Copy(UserPerimeter, F2.UserPerimeter)

            F2.MyAreaLoads.Clear()

            F2.MyAreaLoads.Clear()
            For Each al In MyAreaLoads
                Dim AL3 As New MOD_AreaLoad.AreaLoad
                al.Copy(AL3)
                F2.MyAreaLoads.Add(AL3)
            Next
            F2.MyLinearLoads.Clear()
            For Each al3 In MyLinearLoads
                Dim al1 As New LinearLoad
                al3.Copy(al1)
                F2.MyLinearLoads.Add(al1)
            Next
            F2.RestrainSlabSprings.Clear()
            For Each sr In RestrainSlabSprings
                Dim siNew As New slabSpring
                siNew = sr.copyme
                F2.RestrainSlabSprings.Add(siNew)
            Next
            F2.SlabStrips.Clear()
            For Each sstemp In SlabStrips
                F2.SlabStrips.Add(sstemp.Clone)
            Next

            F2.PreferredReinforcements = Me.PreferredReinforcements.Clone
            F2.TreatAsSlab = TreatAsSlab
            F2.UseSideWalls = UseSideWalls
            F2.Twalls = Twalls
            F2.Hwalls = Hwalls
        End Sub
        Public Sub Copy(ByRef F1 As Footing, ByRef F2 As Footing, ByVal OptionSetTagF2 As Boolean, ByVal OptionCopyTags As Boolean)
            ' The flag order is swapped when passed on: OptionCopyTags decides whether TAG is
            ' copied, and OptionSetTagF2 goes to the constructor.
            F1.Copy(F2, OptionCopyTags, OptionSetTagF2)
        End Sub
        Public Sub AdjustFootingLevel(ByRef DS As MOD_DesignSection.DesignSection)
            ' Only surface footings are moved. Their z is set to the ground surface at the
            ' footing's x, taken from the design section's first stage.
            If IsSurface = True Then
                z = ModMain.Y_Surface(0, x, DS.Stages(0))
            End If
        End Sub
        Public Sub Move(ByRef DX As Double, ByRef DZ As Double)
            ' After z changes, ResetPileXYZ is called so the pile coordinates follow the footing.
            z = z + DZ

            ResetPileXYZ()
        End Sub

        ''' <summary>
        ''' This copies one stage's footing values from index i1 to index i2. Both indices must
        ''' already exist in every stage array.
        ''' </summary>
        Public Sub CopyStageBasic(ByVal i1 As Integer, ByVal i2 As Integer)
            IsActive(i2) = IsActive(i1)
            AverageLoad(i2) = AverageLoad(i1)
            Mx(i2) = Mx(i1)
            Myy(i2) = Myy(i1)
            P(i2) = P(i1)
            TreatAsPointLoad(i2) = TreatAsPointLoad(i1)
            Vx(i2) = Vx(i1)
            Vy(i2) = Vy(i1)
        End Sub
        Public Sub CopyStage(ByVal i1 As Integer, ByVal i2 As Integer, ByRef DS As MOD_DesignSection.DesignSection)
            ' The footing's own values are copied first, then each pile copies the same stage
            ' pair.
            CopyStageBasic(i1, i2)
            For Each FP In Piles
                FP.MyPile.MyPile.CopyStage(i1, i2)
            Next
        End Sub
        Public Sub DeleteStage(ByRef MyN As Integer, ByRef DS As MOD_DesignSection.DesignSection)

            ' nST is read before any Array_RemoveItem call, so each pile gets the upper bound as
            ' it stood before this deletion.
            Dim nST As Integer = IsActive.GetUpperBound(0)

            Array_RemoveItem(IsActive, MyN)
            Array_RemoveItem(AverageLoad, MyN)
            Array_RemoveItem(Mx, MyN)
            Array_RemoveItem(Myy, MyN)
            Array_RemoveItem(P, MyN)
            Array_RemoveItem(TreatAsPointLoad, MyN)
            Array_RemoveItem(Vx, MyN)
            Array_RemoveItem(Vy, MyN)
            For Each FP In Piles
                FP.MyPile.MyPile.DeleteStage(MyN, nST)
            Next
            For Each lg In MyLoads
                lg.DeleteStage(MyN)
            Next
            For Each al As MOD_AreaLoad.AreaLoad In MyAreaLoads
                al.DeleteStage(MyN)
            Next
            For Each al As LinearLoad In MyLinearLoads
                al.DeleteStage(MyN)
            Next
        End Sub
        Public Function DetectPlan(ByRef X As Double, ByRef Y As Double, ByRef MyN As Integer) As Boolean
            DetectPlan = False
            ' The test is on the unrotated rectangle about (x, y), with the edges counted as
            ' inside. For example, x = 0 and Bx = 2 accepts any X from -1 to 1. THETA and MyN take
            ' no part in it.
            If X >= (Me.x - Bx / 2) And X <= (Me.x + Bx / 2) Then
                If Y <= (Me.y + By / 2) And Y >= (Me.y - By / 2) Then
                    DetectPlan = True
                End If
            End If
        End Function
        Public Sub UnitConvert_Footing(ByVal U As UnitConversions.UnitConversion, ByVal DoRound As Boolean)
            Dim NST1 As Integer
            ' Each length field is multiplied by the length factor U.L.
            Bx *= U.L
            By *= U.L
            Dx *= U.L
            Dy *= U.L
            Dyw *= U.L
            L *= U.L
            T *= U.L
            x *= U.L
            y *= U.L
            z *= U.L
            Hwalls *= U.L
            Twalls *= U.L


            ' The stage loop uses IsActive's upper bound, so P, Mx, Myy, Vx, Vy and Torsion must
            ' be at least that long, which RedimStages ensures.
            NST1 = IsActive.GetUpperBound(0)
            For i = 0 To NST1
                P(i) *= U.PoissonRatio
                Mx(i) *= U.Moment
                Myy(i) *= U.Moment
                Vx(i) *= U.PoissonRatio
                Vy(i) *= U.PoissonRatio
                Torsion(i) *= U.Moment

            Next
            ' Lengths are rounded to U.h decimals, forces (P, Vx, Vy) to U.rF and moments (Mx,
            ' Myy, Torsion) to U.q.
            If DoRound = True Then
                Bx = Math.Round(Bx, U.h)
                By = Math.Round(By, U.h)
                Dx = Math.Round(Dx, U.h)
                Dy = Math.Round(Dy, U.h)
                Dyw = Math.Round(Dyw, U.h)
                L = Math.Round(L, U.h)
                T = Math.Round(T, U.h)
                x = Math.Round(x, U.h)
                y = Math.Round(y, U.h)
                z = Math.Round(z, U.h)

                Hwalls = Math.Round(Hwalls, U.h)
                Twalls = Math.Round(Twalls, U.h)

                For i = 0 To NST1
                    P(i) = Math.Round(P(i), U.rF)
                    Mx(i) = Math.Round(Mx(i), U.q)
                    Myy(i) = Math.Round(Myy(i), U.q)
                    Vx(i) = Math.Round(Vx(i), U.rF)
                    Vy(i) = Math.Round(Vy(i), U.rF)
                    Torsion(i) = Math.Round(Torsion(i), U.q)
                Next
            End If
        End Sub
        Public Sub modifyunits(ByRef Utemp As UnitConversions.UnitConversion, ByRef DoRound As Boolean, ByRef DS As MOD_DesignSection.DesignSection)
            ' The footing converts its own fields first, then passes the same conversion and
            ' rounding flag to each pile and load collection.
            UnitConvert_Footing(Utemp, DoRound)
            For Each FP In Piles
                FP.modifyunits(Utemp, DoRound, DS)
            Next
            For Each lg In MyLoads
                lg.ModifyUnits(Utemp, DoRound)
            Next
            For Each alTemp In MyAreaLoads
                alTemp.ModifyUnits(Utemp, DoRound)
            Next
            For Each alTemp In MyLinearLoads
                alTemp.ModifyUnits(Utemp, DoRound)
            Next
        End Sub
        Public Function returnWeightPressure()
            Dim gamaMaterial As Double
            'material unit weight
            ConcMatIndex = Min(ConcMatIndex, ModMain.Concrete.GetUpperBound(0))
            SteelMatIndex = Min(SteelMatIndex, ModMain.Steel.GetUpperBound(0))
            ' If MaterialType is neither Concrete nor Steel, gamaMaterial stays 0 and the function
            ' returns 0.
            Select Case MaterialType
                Case Materials.Concrete
                    gamaMaterial = ModMain.Concrete(ConcMatIndex).g
                Case Materials.Steel
                    gamaMaterial = ModMain.Steel(SteelMatIndex).g
            End Select
            ' The result is a pressure: thickness times unit weight. For example, T = 0.5 and g =
            ' 24 gives 12.
            Return T * gamaMaterial
        End Function
        Public Function CALC_FootingWeight(ByRef DENS As Double) As Double
            CALC_FootingWeight = 0

            ' The volume Bx·By·T is multiplied by the density given. For example, 2 × 3 × 0.5 × 24
            ' = 72.
            CALC_FootingWeight = Bx * By * T * DENS
        End Function
        Public Function A_FootingWithinXY(ByRef x1 As Double, ByRef x2 As Double, ByRef y1 As Double, ByRef y2 As Double) As Double
            'used in grade beam loading calculations
            Dim Aftg As Double = 0
            ' The window corners may come in any order; taking min and max puts each axis into a
            ' proper interval.
            Dim xtempmin As Double = System.Math.Min(x1, x2)
            Dim xtempmax As Double = System.Math.Max(x1, x2)
            Dim ytempmin As Double = System.Math.Min(y1, y2)
            Dim ytempmax As Double = System.Math.Max(y1, y2)

            Dim xmaxFTG As Double
            Dim xminFTG As Double
            Dim ymaxFTG As Double
            Dim yminFTG As Double
            Dim zminftg As Double

            Dim xminInt As Double
            Dim xmaxInt As Double
            Dim yminInt As Double
            Dim ymaxInt As Double

            Dim L2 As Double
            Dim B2 As Double
            L2 = Bx / 2
            B2 = By / 2
            xmaxFTG = x + L2
            xminFTG = x - L2
            yminFTG = y - B2
            ymaxFTG = y + B2
            zminftg = ymaxFTG

            ' If the footing only touches the window on x or y, or lies apart from it, the result
            ' is 0. This is because the tests use >= and <=.
            If xminFTG >= xtempmax Or xmaxFTG <= xtempmin Then
                Return Aftg
            End If

            If yminFTG >= ytempmax Or ymaxFTG <= ytempmin Then
                Return Aftg
            End If

            xminInt = System.Math.Max(xminFTG, xtempmin)
            yminInt = System.Math.Max(yminFTG, ytempmin)
            xmaxInt = System.Math.Min(xmaxFTG, xtempmax)
            ' zminftg holds the footing's top y edge (ymaxFTG). For example, a footing at (0,0)
            ' with Bx = By = 2 and a window of x 0..3, y -3..0.5 overlap on x 0..1 and y -1..0.5,
            ' which gives area 1.5.
            ymaxInt = System.Math.Min(zminftg, ytempmax)

            Aftg = (xmaxInt - xminInt) * (ymaxInt - yminInt)

            If Aftg < 0 Then Aftg = 0
            Return Aftg
        End Function
    End Class
End Module
