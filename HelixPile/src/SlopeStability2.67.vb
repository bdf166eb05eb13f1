Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports CBIOS4NET
Imports Elegant.Ui

Partial Module SlopeStability2
    Partial Public Class SoilNail

        ''' <summary>
        ''' Returns the tension capacity of the nail as the lesser of the geotechnical and the structural capacity
        ''' </summary>
        ''' <param name="MyNail">The refence parameter to the nail object. Passed to speed up code execution</param>
        ''' <param name="cSurfaceB">A reference to the sliding surface object which is checked for intersection with the nail</param>
        Public Function CAP_SoilNail_Tension(ByRef i As Integer, ByRef MyNail As SoilNail, ByRef cSurfaceB As SlopeAnalysis, ByRef NailGeo As BoringHelpers.Boring, ByRef Tieback() As Calculations.Tieback, ByRef S As Double, ByRef betaH As Double, ByRef DamageLimit As Integer, ByRef ExcavationIndex As Integer, ByRef tempSurfaces As List(Of EarthPressure.SoilLayer2), ByRef ProjectInfo As SoilCodeDefaults.SoilCodeSet, ByRef MySoil As SummaryTableBuilder.DesignSection, ByRef PHI As Double, ByRef deltaH As Double, ByRef NailEdIndex As Integer, ByRef checkYofNailIntersectionANGLE As Boolean, ByRef SolutionID As Integer) As Double
            'Capacity of a soil nail 
            SolutionID = -1 'initialize Result of Soil Nail Pull-out Resistance Id

            ' Tc keeps its zero default when there is no sliding surface and the finite-element
            ' branch is not taken, so the Math.Min at the end then returns at most zero.
            Dim Tc As Double

            ' With a sliding surface, S, betaH, PHI, deltaH, NailEdIndex and SolutionID are all
            ' written through ByRef by CAP_SoilNail_GEO, and the caller reads them afterwards.
            If Not cSurfaceB Is Nothing Then
                Tc = CAP_SoilNail_GEO(i, MyNail, cSurfaceB, NailGeo, Tieback, S, betaH, DamageLimit, ExcavationIndex, tempSurfaces, ProjectInfo, MySoil, PHI, deltaH, NailEdIndex, checkYofNailIntersectionANGLE, SolutionID)
            Else
                ' Without a sliding surface, finite-element results are used instead. SolutionID
                ' must be set first, because it selects the row of CumulativeForce read below.
                If MySoil.UseFE() AndAlso MySoil.Walls(BinaryResources.GetInt(1)).Stages(i).f Then
                    ' CInt rounds to the nearest whole number, with halves going to even, so a
                    ' stored value such as 2.5 selects row 2.
                    SolutionID = CInt(MyNail.BendingMoments(i))
                    Tc = ReturnNailCapTN(i, DamageLimit, PHI, deltaH, BinaryResources.GetInt(1) <> 0, MySoil.Geometry, SolutionID, Tieback)
                    S = Me.CumulativeForce(SolutionID, i)
                    Dim FsGeo As Double = MySoil.ReturnFSgeoSoilNails(i, ProjectInfo, BinaryResources.GetInt(1) <> 0)
                    ' betaH is the stored force S scaled by the geotechnical factor of safety for
                    ' this nail layer.
                    betaH = FsGeo * S
                End If

            End If
            ' These are defaults from the tieback record. The Select Case and the UseFS_STR_Nails
            ' block below may each overwrite them, and the later write wins.
            PallSTR(i) = Tieback(TiebackIndex).Fall
            PultSTR(i) = Tieback(TiebackIndex).Fmax
            Select Case MySoil.Walls(BinaryResources.GetInt(1)).Stages(i).ey
                Case BinaryResources.GetInt(0)
                    PallSTR(i) = Tieback(TiebackIndex).TiebackFmax(MySoil.ProjectInfo, MySoil.Walls(BinaryResources.GetInt(1)).Stages(i).FS_TiebackSTR)
                Case BinaryResources.GetInt(3)

                    Dim TempFS As Double = MySoil.Walls(BinaryResources.GetInt(1)).Stages(i).FS_TiebackSTR
                    If SteelCodes.CodeRecords(MySoil.SteelCodeIndex).IsFlagged AndAlso SteelCodes.CodeRecords(MySoil.SteelCodeIndex).Profile IsNot Nothing Then
                        TempFS = SteelCodes.CodeRecords(MySoil.SteelCodeIndex).Profile.ReturnAlphaTieback(Tieback(TiebackIndex), MySoil.ProjectInfo)
                        PallSTR(i) = Tieback(TiebackIndex).TiebackFmax(MySoil.ProjectInfo, TempFS)
                    End If
            End Select
            ' A project-level structural factor overrides the per-layer choice above and sets the
            ' ultimate and allowable values to the same number.
            If ProjectInfo.Cases(BinaryResources.GetInt(1)).UseFS_STR_Nails Then
                Dim curpult As Double = BinaryResources.GetDouble(9) / ProjectInfo.Cases(BinaryResources.GetInt(1)).FS_STR_NAILS
                PultSTR(i) = Tieback(TiebackIndex).TiebackFmax(MySoil.ProjectInfo, curpult)
                PallSTR(i) = PultSTR(i)
            End If

            ' Corrosion loss is applied last, so it reduces whichever factored capacity was chosen
            ' above. CapacityWithLoss does not check UseCapacityLoss itself, so this guard is the
            ' only one.
            If UseCapacityLoss(i) Then
                PultSTR(i) = CapacityWithLoss(i, Tieback(TiebackIndex), PultSTR(i))
                PallSTR(i) = CapacityWithLoss(i, Tieback(TiebackIndex), PallSTR(i))
            End If
            ' AnchorCapacity is derived from the corroded ultimate value. CAP_SoilNail_GEO_Shear
            ' reads it as Ta, so this method must run first for the layer, or Ta is zero.
            Me.AnchorCapacity(i) = BinaryResources.GetDouble(17) * PultSTR(i)
            ' The governing tension capacity is the lesser of the geotechnical value and the
            ' structural value.
            Return Math.Min(Tc, PultSTR(i))
        End Function
        ''' <summary>
        ''' Finds where the nail segment (StartX, StartZ)-(EndX, EndZ) crosses the sliding surface.
        ''' On a crossing, PHI and deltaH receive its x and z coordinates and NailEdIndex receives
        ''' the slice index.
        ''' </summary>
        Public Function CAP_SoilNail_GEO(ByRef i As Integer, ByRef MyNail As SoilNail, ByRef cSurfaceB As SlopeAnalysis, ByRef NailGeo As BoringHelpers.Boring, ByRef Tieback() As Calculations.Tieback, ByRef S As Double, ByRef betaH As Double, ByRef DamageLimit As Integer, ByRef ExcavationIndex As Integer, ByRef tempSurfaces As List(Of EarthPressure.SoilLayer2), ByRef ProjectInfo As SoilCodeDefaults.SoilCodeSet, ByRef MySoil As SummaryTableBuilder.DesignSection, ByRef PHI As Double, ByRef deltaH As Double, ByRef NailEdIndex As Integer, ByRef checkYofNailIntersectionANGLE As Boolean, ByRef SolutionID As Integer) As Double
            ' NailEdIndex stays at -1 whenever no crossing is recorded, including on the early
            ' exits.
            NailEdIndex = -1 'initialize Result of Nail Id
            checkYofNailIntersectionANGLE = CBool(BinaryResources.GetInt(1))
            Dim NailAngleRAD As Double = MyNail.Angle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
            Dim LinesIntersect As Boolean = CBool(BinaryResources.GetInt(1))
            Dim segX1X2Chk As Boolean = CBool(BinaryResources.GetInt(1))
            Dim L As Double = MyNail.StartX
            Dim M As Double = MyNail.StartZ
            Dim P As Double = MyNail.EndX
            Dim Q As Double = MyNail.EndZ

            Dim yL As Double
            Dim yP As Double
            ' Y_SlidingSurfaceBase reports whether the x coordinate lies within the surface and
            ' returns the surface elevation there through yL or yP.
            Dim withinBound1 As Boolean = cSurfaceB.Y_SlidingSurfaceBase(cSurfaceB, L, yL)
            Dim withinBound2 As Boolean = cSurfaceB.Y_SlidingSurfaceBase(cSurfaceB, P, yP)
            ' If the nail start is outside the surface, the segment tested below runs from the
            ' nail head (AnchorX, AnchorZ) to the nail end instead.
            If withinBound1 = False Then
                CAP_SoilNail_GEO = BinaryResources.GetDouble(8) 'no intersection with the sliding surface has occurred- total anchorage
                segX1X2Chk = CBool(BinaryResources.GetInt(0))
                L = MyNail.AnchorX
                M = MyNail.AnchorZ
            Else
                If withinBound1 And withinBound2 Then
                    ' This early exit skips the whole slice search and returns zero capacity, S
                    ' and betaH.
                    If If(M >= yL, 0, 1) = BinaryResources.GetInt(1) And If(Q >= yP, 0, 1) = BinaryResources.GetInt(1) Then
                        CAP_SoilNail_GEO = BinaryResources.GetDouble(8) 'no intersection with sliding surface
                        S = BinaryResources.GetDouble(8)
                        betaH = BinaryResources.GetDouble(8)
                        GoTo ReturnPoint
                    End If
                End If
                ' In both of these branches the stored PallGEO and PultGEO values are passed out
                ' as S and betaH, and the tested segment is restarted at the nail head.
                If withinBound1 And If(withinBound2, 1, 0) = BinaryResources.GetInt(1) AndAlso M <= yL Then
                    CAP_SoilNail_GEO = BinaryResources.GetDouble(9)
                    S = MyNail.PallGEO(i)
                    betaH = MyNail.PultGEO(i)
                    segX1X2Chk = CBool(BinaryResources.GetInt(0))
                    L = MyNail.AnchorX
                    M = MyNail.AnchorZ
                ElseIf withinBound1 And withinBound2 AndAlso (If(M <= yL, 0, 1) = BinaryResources.GetInt(1) And If(Q <= yP, 0, 1) = BinaryResources.GetInt(1)) Then
                    CAP_SoilNail_GEO = BinaryResources.GetDouble(9)
                    S = MyNail.PallGEO(i)
                    betaH = MyNail.PultGEO(i)
                    segX1X2Chk = CBool(BinaryResources.GetInt(0))
                    L = MyNail.AnchorX
                    M = MyNail.AnchorZ
                End If
            End If


            Dim cn As Integer
            ' cn is the last slice index. It bounds the right-face check and the slice loop.
            cn = cSurfaceB.Slices.GetUpperBound(BinaryResources.GetInt(1))
            Dim xInt As Double
            Dim zInt As Double
            ' The vertical face at LeftX, from BottomLeftY up to LeftHead, is tested only when the
            ' head lies above the base and DR_Side is -1.
            If cSurfaceB.Slices(BinaryResources.GetInt(1)).LeftHead > cSurfaceB.Slices(BinaryResources.GetInt(1)).BottomLeftY And cSurfaceB.DR_Side = -1 Then
                LinesIntersect = GeometryHelpers.LineSegmentsIntesect(cSurfaceB.Slices(BinaryResources.GetInt(1)).LeftX, cSurfaceB.Slices(BinaryResources.GetInt(1)).BottomLeftY, cSurfaceB.Slices(BinaryResources.GetInt(1)).LeftX, cSurfaceB.Slices(BinaryResources.GetInt(1)).LeftHead, L, M, P, Q, xInt, zInt)
                If LinesIntersect Then
                    PHI = xInt
                    deltaH = zInt
                    NailEdIndex = BinaryResources.GetInt(1)
                    checkYofNailIntersectionANGLE = CBool(BinaryResources.GetInt(0))
                    segX1X2Chk = CBool(BinaryResources.GetInt(1))
                    GoTo sal
                End If
            End If
            ' The same test is made on the right face of slice cn for the other DR_Side value.
            ' As in the left-face case, segX1X2Chk is cleared here.
            If cSurfaceB.Slices(cn).RightHead > cSurfaceB.Slices(cn).BottomLevel And cSurfaceB.DR_Side = BinaryResources.GetInt(0) Then
                LinesIntersect = GeometryHelpers.LineSegmentsIntesect(cSurfaceB.Slices(cn).RightX, cSurfaceB.Slices(cn).BottomLevel, cSurfaceB.Slices(cn).RightX, cSurfaceB.Slices(cn).RightHead, L, M, P, Q, xInt, zInt)
                If LinesIntersect Then
                    PHI = xInt
                    deltaH = zInt
                    NailEdIndex = cn
                    checkYofNailIntersectionANGLE = CBool(BinaryResources.GetInt(0))
                    segX1X2Chk = CBool(BinaryResources.GetInt(1))
                    GoTo sal
                End If
            End If

            'iterate through the current combinations of Sliding Surface points to find the point of intersection of Nail Extension with Sliding Surafce
            Dim Crt1 As Integer = BinaryResources.GetInt(1)
            Dim Crt2 As Integer = cn
            Dim iterator As Integer = BinaryResources.GetInt(0)
            If cSurfaceB.DR_Side = BinaryResources.GetInt(0) Then
                Crt1 = cn
                Crt2 = BinaryResources.GetInt(1)
                iterator = -1
            End If
            Dim tempii As Integer

            For tempii = Crt1 To Crt2 Step iterator
                ' Each slice base is treated as the straight chord from (LeftX, BottomLeftY) to
                ' (RightX, BottomLevel).
                LinesIntersect = GeometryHelpers.LineSegmentsIntesect(cSurfaceB.Slices(tempii).LeftX, cSurfaceB.Slices(tempii).BottomLeftY, cSurfaceB.Slices(tempii).RightX, cSurfaceB.Slices(tempii).BottomLevel, L, M, P, Q, xInt, zInt)
                If LinesIntersect Then
                    PHI = xInt
                    deltaH = zInt
                    NailEdIndex = tempii
                    segX1X2Chk = CBool(BinaryResources.GetInt(1))
                    GoTo sal
                End If
            Next
            If Not LinesIntersect Then
                CAP_SoilNail_GEO = BinaryResources.GetDouble(8)
                S = BinaryResources.GetDouble(8)
                betaH = BinaryResources.GetDouble(8)

                GoTo ReturnPoint
            End If
sal:

            ' ReturnNailCapTN runs only on paths that leave segX1X2Chk cleared, so the flag it
            ' receives is always False and its root-finder branch is used.
            If Not segX1X2Chk Then
                CAP_SoilNail_GEO = ReturnNailCapTN(i, DamageLimit, PHI, deltaH, segX1X2Chk, MySoil.Geometry, SolutionID, Tieback)
            End If
ReturnPoint:
        End Function
        ''' <summary>
        '''Return Soil Nails Tension Capacity (Geotechnical Limit State)
        ''' </summary>
        '''<param name="NailLayerIndex">The nail to be examined</param>
        '''<param name="DamageLimit">Selects the side of the intersection that provides the resistance</param>
        ''' <param name="intersx">X-coordinate of the point where the line passing from the center of the nail intersects the specific surface(s)</param>
        '''<param name="intersz">Z-coordinate of the point where the line passing from the center of the nail intersects the specific surface(s)</param>
        '''<param name="isUnderRulingSurface">Denotes if the bond length of the nail is fully or partially under ruling slope</param>
        ''' <param name="SteelRe">Defines the reinforcement object</param>
        ''' <param name="SolutionID">Defines the tieback array element that has been used to create the nail</param>
        ''' <param name="Tieback">Defines the tieback array</param>
        Public Function ReturnNailCapTN(ByRef NailLayerIndex As Integer, ByRef DamageLimit As Integer, ByRef intersx As Double, ByRef intersz As Double, ByRef isUnderRulingSurface As Boolean, ByRef SteelRe As ProjectInfoHelper.ProjectInfo2, ByRef SolutionID As Double, ByRef Tieback As Calculations.Tieback()) As Double

            Dim n1 As Integer
            Dim Sum As Double
            Dim v2 As Double
            Dim FacingLoad As Double

            Dim rebarArea As Double = BinaryResources.GetDouble(9) / SteelRe.Offset
            Dim TruFY As Double
            ' The yield value depends on the unit system: a fixed value for one system, and
            ' SteelRe.Offset otherwise, rescaled for one further system.
            If SteelRe.UnitSystem = BinaryResources.GetInt(0) Then
                TruFY = BinaryResources.GetDouble(235)
            Else
                TruFY = SteelRe.Offset
                If SteelRe.UnitSystem = BinaryResources.GetInt(16) Then TruFY *= BinaryResources.GetDouble(236)
            End If

            ' n1 is the last node index. Segments run between consecutive nodes of LoadVector (x)
            ' and NodeYs (y).
            n1 = Me.LoadVector.GetUpperBound(BinaryResources.GetInt(1))
            If isUnderRulingSurface Then
                For i1 As Integer = BinaryResources.GetInt(2) To n1
                    ' DesignLoad is overwritten on every pass with the length of one node-to-node
                    ' segment. After this loop it holds the length of the last segment, not a bond
                    ' length.
                    Me.DesignLoad = Math.Sqrt(((Me.LoadVector(i1) - Me.LoadVector(i1 - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11)) + ((Me.NodeYs(i1) - Me.NodeYs(i1 - BinaryResources.GetInt(0))) ^ BinaryResources.GetDouble(11)))
                    ' Each segment contributes its length times the bond stresses at both end
                    ' nodes, taken from column NailLayerIndex, scaled by the tieback's Dfix, TruFY
                    ' and SteelRe.Scale.
                    Sum = Sum + BinaryResources.GetDouble(17) * Me.DesignLoad * (Me.BondStress(i1 - BinaryResources.GetInt(0), NailLayerIndex) + Me.BondStress(i1, NailLayerIndex)) * (Tieback(TiebackIndex).Dfix * BinaryResources.GetDouble(10) * TruFY / SteelRe.Scale)
                Next
            Else
                'Find pullout force with Root Finder
                n1 = Me.LoadVector.GetUpperBound(BinaryResources.GetInt(1))

                ' Reports whether a value was found at intersx and writes that value to v2.
                ' SolutionID is passed ByRef and may change.
                Dim PullOutSoilResisting As Boolean = GeometryHelpers.Find_VALatX(Me.LoadVector, Me.CumulativeForce, NailLayerIndex, intersx, v2, SolutionID)

                ' Sum stays zero when no value was found or SolutionID is below the floor value.
                If PullOutSoilResisting AndAlso Not (SolutionID < BinaryResources.GetDouble(8)) Then

                    ' External check. The resistance is either v2 itself or the stored
                    ' CumulativeForce entry minus v2. Which one applies flips with the nail
                    ' direction (AnchorX against EndX), so DamageLimit picks a side relative to
                    ' the nail head.
                    If Not ExamineInternal Then
                        If Me.AnchorX >= Me.EndX Then
                            ' Return Length Till Point of Sliding Surface Intersection 
                            If DamageLimit <= BinaryResources.GetInt(1) Then
                                Sum = v2
                            Else 'at larger indexes back pressure from lower nails needs to be taken into account
                                Sum = Me.CumulativeForce(BinaryResources.GetInt(1), NailLayerIndex) - v2
                            End If
                        ElseIf DamageLimit <= BinaryResources.GetInt(1) Then
                            Sum = Me.CumulativeForce(BinaryResources.GetInt(1), NailLayerIndex) - v2
                        Else
                            Sum = v2
                        End If
                    Else
                        ' FacingLoad stays zero for nails not connected to the facing, so only the
                        ' far side is then unaided.
                        If ConnectToFacing Then
                            FacingLoad = Me.FacingAnchors(NailLayerIndex)
                        End If
                        ' Internal check: the lesser of the two sides, with the facing load added
                        ' to the side away from v2, for either nail direction and any DamageLimit.
                        If Me.AnchorX >= Me.EndX Then
                            If DamageLimit <= BinaryResources.GetInt(1) Then
                                Sum = Math.Min(v2, FacingLoad + Me.CumulativeForce(BinaryResources.GetInt(1), NailLayerIndex) - v2)
                            Else
                                Sum = Math.Min(v2, FacingLoad + Me.CumulativeForce(BinaryResources.GetInt(1), NailLayerIndex) - v2)
                            End If
                        Else
                            Sum = Math.Min(v2, FacingLoad + Me.CumulativeForce(BinaryResources.GetInt(1), NailLayerIndex) - v2)
                        End If
                    End If

                End If
            End If
            Return Sum
        End Function
        ''' <summary>
        ''' Return Soil Nails Tension Capacity from the pull-out criteria
        ''' </summary>
        ''' <remarks></remarks>
        Function CAP_SoilNail_GEO_Shear(ByRef NailLayerIndex As Integer, ByRef MyNail As SoilNail, ByRef intersx As Double, ByRef Tieback() As Calculations.Tieback, ByRef SolutionID As Integer, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef FinSoil As SoilCodeDefaults.SoilCodeSet, ByRef SteelRe As ProjectInfoHelper.ProjectInfo2, ByRef StressMethod As Double, ByRef minsx As Double, ByRef iy As Integer, ByRef Hf As Double, ByRef isUnderRulingSurface As Boolean, ByRef IncludeShear As Boolean) As Double
            ' Tf and Ta come from PultSTR and AnchorCapacity, which CAP_SoilNail_Tension fills.
            ' Call that first for this layer.
            Dim Tf As Double = MyNail.PultSTR(NailLayerIndex)
            Dim Ta As Double = MyNail.AnchorCapacity(NailLayerIndex)
            Dim Ty As Double
            Dim Tc0 As Double
            Dim Tc2 As Double
            Dim Tc4 As Double
            Dim Tr As Double
            Dim Tp As Double
            Dim Tlimit As Double
            Dim MyDFix As Double = Tieback(MyNail.TiebackIndex).Dfix
            Dim MyPultimate As Double = Hf
            Dim MySoilGroutBondStrength As Double = MyNail.AnchorForce(iy, NailLayerIndex)
            ' Pult records the value actually used: the bond strength when the nail lies under the
            ' ruling surface, otherwise Hf.
            If isUnderRulingSurface Then MyPultimate = MySoilGroutBondStrength
            MyNail.Pult(NailLayerIndex) = MyPultimate
            Ty = MyNail.BondStresses(NailLayerIndex)
            Tr = MyNail.DampingMatrix(iy, NailLayerIndex)
            Tc0 = CriterionC2(MyDFix, Tr, MySoilGroutBondStrength, SteelRe)
            Tc2 = CriterionC3(intersx, Tf, Ta)
            Tc4 = CriterionC4(MySoilGroutBondStrength, MyPultimate, Ty, MyDFix, Tr, intersx, Tf, SteelRe)
            ' The governing pull-out value is the smallest of the three criteria.
            Tp = Math.Min(Tc0, Tc2)
            Tp = Math.Min(Tp, Tc4)
            ' The individual criteria are kept per layer in InfluenceMatrix for reporting. The row
            ' at GetInt(15) holds a default until the shear limit replaces it.
            MyNail.InfluenceMatrix(BinaryResources.GetInt(0), NailLayerIndex) = Tc0
            MyNail.InfluenceMatrix(BinaryResources.GetInt(3), NailLayerIndex) = Tc2
            MyNail.InfluenceMatrix(BinaryResources.GetInt(2), NailLayerIndex) = Tc4
            MyNail.InfluenceMatrix(BinaryResources.GetInt(15), NailLayerIndex) = BinaryResources.GetDouble(3)
            ' The shear limit can only lower Tp, never raise it.
            If IncludeShear Then
                Tlimit = ReturnNailTc2limitAnalysis(MySoilGroutBondStrength, Ty, MyDFix, intersx, Tf, SteelRe)
                MyNail.InfluenceMatrix(BinaryResources.GetInt(15), NailLayerIndex) = Tlimit
                Tp = Math.Min(Tlimit, Tp)
            End If


            Return Tp

        End Function
        ''' <summary>
        ''' Return Soil Nails Tension Capacity from the pull-out criteria, storing the criteria in the given array
        ''' </summary>
        ''' <remarks></remarks>
        Function CAP_SoilNail_GEO_Shear(ByRef NailLayerIndex As Integer, ByRef MyNail As SoilNail, ByRef intersx As Double, ByRef Tieback() As Calculations.Tieback, ByRef SolutionID As Integer, ByRef layers As List(Of EarthPressure.SoilLayer2), ByRef FinSoil As SoilCodeDefaults.SoilCodeSet, ByRef SteelRe As ProjectInfoHelper.ProjectInfo2, ByRef StressMethod As Double, ByRef minsx As Double, ByRef iy As Integer, ByRef Hf As Double, ByRef isUnderRulingSurface As Boolean, ByRef IncludeShear As Boolean, ByRef jaaj(,) As Double, ByRef NailId As Integer) As Double
            ' Same calculation as the overload above, but the criteria go into the caller's array
            ' jaaj at column NailId instead of InfluenceMatrix. Keep the two overloads in step.
            Dim Tf As Double = MyNail.PultSTR(NailLayerIndex)
            Dim Ta As Double = MyNail.AnchorCapacity(NailLayerIndex)
            Dim Ty As Double
            Dim Tc0 As Double
            Dim Tc2 As Double
            Dim Tc4 As Double
            Dim Tr As Double
            Dim Tp As Double
            Dim Tlimit As Double
            Dim MyDFix As Double = Tieback(MyNail.TiebackIndex).Dfix
            Dim MyPultimate As Double = Hf
            Dim MySoilGroutBondStrength As Double = MyNail.AnchorForce(iy, NailLayerIndex)
            If isUnderRulingSurface Then MyPultimate = MySoilGroutBondStrength
            MyNail.Pult(NailLayerIndex) = MyPultimate
            Ty = MyNail.BondStresses(NailLayerIndex)
            Tr = MyNail.DampingMatrix(iy, NailLayerIndex)
            Tc0 = CriterionC2(MyDFix, Tr, MySoilGroutBondStrength, SteelRe)
            Tc2 = CriterionC3(intersx, Tf, Ta)
            Tc4 = CriterionC4(MySoilGroutBondStrength, MyPultimate, Ty, MyDFix, Tr, intersx, Tf, SteelRe)
            Tp = Math.Min(Tc0, Tc2)
            Tp = Math.Min(Tp, Tc4)
            jaaj(BinaryResources.GetInt(0), NailId) = Tc0
            jaaj(BinaryResources.GetInt(3), NailId) = Tc2
            jaaj(BinaryResources.GetInt(2), NailId) = Tc4
            jaaj(BinaryResources.GetInt(15), NailId) = BinaryResources.GetDouble(3)
            If IncludeShear Then
                Tlimit = ReturnNailTc2limitAnalysis(MySoilGroutBondStrength, Ty, MyDFix, intersx, Tf, SteelRe)
                jaaj(BinaryResources.GetInt(15), NailId) = Tlimit
                Tp = Math.Min(Tlimit, Tp)
            End If


            Return Tp

        End Function
        ''' <summary>
        ''' Returns the Yielding of the reinforcement Capacity of Nail [kN]
        ''' </summary>
        ''' <param name="FY"></param>
        ''' <param name="Ixx"></param>
        ''' <param name="z"></param>
        ''' <param name="Dfix"></param>
        ''' <returns></returns>        
        Public Function ReturnNailTco(ByRef FY As Double, ByRef Ixx As Double, ByRef z As Double, ByRef Dfix As Double) As Double
            If If(z >= Dfix, 0, 1) = BinaryResources.GetInt(1) And Dfix > BinaryResources.GetDouble(8) Then
                ReturnNailTco = BinaryResources.GetDouble(8)
            Else
                ' With Dfix of zero the guard fails and z / Dfix becomes infinity or NaN, because
                ' Double division does not throw.
                ReturnNailTco = BinaryResources.GetDouble(1044) * (FY / Ixx) * (BinaryResources.GetDouble(9) - (z / Dfix) ^ BinaryResources.GetDouble(11))
            End If
        End Function

        ''' <summary>
        ''' Returns the Critical length (PLASTIFICATION Pressure) of the Nail per unit lenght for the function of pressure and deflection of the nail [kN/m^2]
        ''' </summary>
        ''' <param name="Exx"></param>
        ''' <param name="Ixx"></param>
        ''' <param name="FY"></param>
        ''' <param name="NailSteal"></param>
        ''' <returns></returns>
        Public Function ReturnNailPlastificationPressure_p0(ByRef Exx As Double, ByRef Ixx As Double, ByRef FY As Double, ByRef NailSteal As ProjectInfoHelper.ProjectInfo2) As Double
            ' When the guard fails, the function returns the Double default of zero.
            If Ixx > BinaryResources.GetDouble(8) And FY > BinaryResources.GetDouble(8) Then
                ReturnNailPlastificationPressure_p0 = BinaryResources.GetDouble(11) * Exx / (Ixx * NailSteal.Span * FY)
            End If
        End Function

        ''' <summary>
        ''' Define the Plastic Limit (Yielding Limit) of Nail Derived from Nail's Strength [kN\m]
        ''' </summary>
        ''' <param name="Dfix">Widest Bar/strand Radius</param>
        ''' <param name="FY">Steel Young Modulus [kN\m2]</param>
        ''' <param name="Exx">Stell Yield Strength [kN\m2]</param>
        ''' <param name="NailSteal"></param>
        ''' <returns></returns>
        Public Function ReturnNailTc0max(ByRef Dfix As Double, ByRef FY As Double, ByRef Exx As Double, ByRef NailSteal As ProjectInfoHelper.ProjectInfo2) As Double
            ReturnNailTc0max = Dfix * Exx * NailSteal.Span * FY / (BinaryResources.GetDouble(11))
        End Function
        ''' <summary>
        ''' Define the Ultimate Limit of Nail Derived from Nail's Strength [kN\m]
        ''' </summary>
        '''<param name="Ar">Reinforcement Cross Sectional Area [m2]</param>
        ''' <param name="z">Lateral Deflection of the Nail [m]</param>
        '''<param name="Dfix">Widest Strand/Bar radius</param>
        ''' <param name="FY">Steel Yielding Strength [kN\m2]</param>
        ''' <param name="FU">Steel Ultimate Strength [kN\m2]</param>
        '''<param name="Soil_Kp">Special Case Kp compatibility coefficient[m/kN]</param>
        '''<param name="NailSteal">The reinforcement steel of the nail</param>
        ''' <returns></returns>
        Public Function ReturnNailTc4max(ByRef Ar As Double, ByRef z As Double, ByRef Dfix As Double, ByRef FY As Double, ByRef FU As Double, ByRef Soil_Kp As Double, ByRef NailSteal As ProjectInfoHelper.ProjectInfo2) As Double
            ' Math.Max keeps the bracketed term from dropping below the floor value as FY
            ' approaches or exceeds FU.
            Return BinaryResources.GetDouble(3250) * (z / Dfix) * Math.Max(BinaryResources.GetDouble(9) - (FY / FU) ^ BinaryResources.GetDouble(11), BinaryResources.GetDouble(8)) + BinaryResources.GetDouble(709) * Ar * Soil_Kp * NailSteal.Span * Dfix
        End Function
        ''' <summary>
        ''' Define the Ultimate Limit of Nail Derived from Nail's Strength [kN\m]
        ''' </summary>
        ''' <param name="cohesion">Undrained Shear Strength [kN/m2]</param>
        ''' <param name="FY">Steel Yielding Strength [kN\m2]</param>
        ''' <param name="FU">Steel Ultimate Strength [kN\m2]</param>
        ''' <param name="DL">Pullout Bond Length (the length of the embedded cementitious nail body) [m]</param>
        ''' <param name="SigmaV">Vertical Stress [kN\m2]</param>
        '''<param name="NailSteal">The reinforcement nail which this method is parsed in</param>
        ''' <returns></returns>
        Public Function ReturnNailTc2limitAnalysis(ByRef cohesion As Double, ByRef FY As Double, ByRef FU As Double, ByRef DL As Double, ByRef SigmaV As Double, ByRef NailSteal As ProjectInfoHelper.ProjectInfo2) As Double

            ' Double division and Math.Sqrt return infinity or NaN rather than throwing, so the
            ' Catch does not cover a zero SigmaV. It does handle failures such as a missing
            ' NailSteal.
            Try
                Return System.Math.Sqrt(BinaryResources.GetDouble(11) * cohesion * FY * FU * NailSteal.Span) * Math.Sqrt(Math.Max(BinaryResources.GetDouble(9) - (DL / SigmaV) ^ BinaryResources.GetDouble(11), BinaryResources.GetDouble(8)))
            Catch ex As Exception
                Return BinaryResources.GetDouble(8)
            End Try
        End Function
        ''' <summary>
        ''' Returns Critirion of Pullout Resistance
        ''' </summary>
        ''' <param name="MyDFix">The Radius of the Strand which is examined for Tensile Strength</param>
        ''' <param name="MySoilGroutBondStrength">bond strength between the soil and the grout[kPa]</param>
        ''' <param name="SoilNailFinite">The reinforcement of the nail which is analyzed</param>
        Function CriterionC2(ByRef MyDFix As Double, ByRef MySoilGroutBondStrength As Double, ByRef MyZ2 As Double, ByRef SoilNailFinite As ProjectInfoHelper.ProjectInfo2) As Double
            CriterionC2 = ReturnNailTc0max(MyZ2, MySoilGroutBondStrength, MyDFix, SoilNailFinite)
        End Function

        ''' <summary>
        ''' Returns Critirion of Pullout Resistance
        ''' </summary>
        ''' <param name="z1">lateral deflection [m]</param>
        ''' <param name="SigmaV">vertical stress at the pullout plane [kN/m2]</param>
        ''' <param name="Hf">Pullout bond length (the length of the embedded cementitious nail body; GEOTECHNICAL UlTIMATE LIMIT STATE) [m] </param>
        ''' <remarks>Covers Cohesion Soils</remarks>
        Function CriterionC3(ByRef z1 As Double, ByRef SigmaV As Double, ByRef Hf As Double) As Double
            ' Below the floor value of SigmaV, nothing is assigned and the function returns zero.
            If SigmaV >= BinaryResources.GetDouble(8) Then
                CriterionC3 = Hf * Math.Sqrt(Math.Max(BinaryResources.GetDouble(9) - (z1 / SigmaV) ^ BinaryResources.GetDouble(11), BinaryResources.GetDouble(8)))
            End If
        End Function

        Function CriterionC4(ByRef MyK0 As Double, ByRef Mypultimate As Double, ByRef IntermediateNailAdhesion As Double, ByRef IntermediateSkinFriction As Double, ByRef SoilGroutBondStrength As Double, ByRef AxialDeflection As Double, ByRef SoilNailTensileStress As Double, ByRef SoilNailFinite As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Tc4 As Double = ReturnNailTco(IntermediateNailAdhesion, SoilGroutBondStrength, AxialDeflection, SoilNailTensileStress)
            Dim Tc4max As Double = ReturnNailTc4max(MyK0, IntermediateNailAdhesion, SoilGroutBondStrength, AxialDeflection, SoilNailTensileStress, IntermediateSkinFriction, SoilNailFinite)
            CriterionC4 = Math.Min(Tc4, Tc4max)
        End Function

        Sub ApplyExternalInternalAnalyis(ByRef MyNail As List(Of SoilNail), ByVal CmbInteralAnalsis As Boolean)
            ' Each of these subs applies one flag to every nail in the list. The Count check skips
            ' empty lists.
            If MyNail.Count <> 0 Then
                For i As Integer = BinaryResources.GetInt(1) To MyNail.Count - BinaryResources.GetInt(0)
                    MyNail(i).ExamineInternal = CmbInteralAnalsis
                Next
            End If
        End Sub

        Sub ApplyShearOption(ByRef MyNail As List(Of SoilNail), ByVal CmbExamineShear As Boolean)
            If MyNail.Count <> 0 Then
                For i As Integer = BinaryResources.GetInt(1) To MyNail.Count - BinaryResources.GetInt(0)
                    MyNail(i).IncludeShear = CmbExamineShear

                Next
            End If
        End Sub
        Sub ApplyActivate(ByRef MyNail As List(Of SoilNail), NailLayerIndex As Integer, CmbActive As Boolean)
            If MyNail.Count <> 0 Then
                For i As Integer = BinaryResources.GetInt(1) To MyNail.Count - BinaryResources.GetInt(0)
                    ' IsActive must be dimensioned to include NailLayerIndex for every nail, or
                    ' this throws IndexOutOfRangeException.
                    MyNail(i).IsActive(NailLayerIndex) = CmbActive
                Next
            End If
        End Sub

        ''' <summary>
        ''' Returns Moment of Inertia of a reduced cross-section  
        ''' </summary>
        ''' <param name="SteelRe">Defines the tieback object</param>
        ''' <param name="xLoss">The loss of thickness of the reinforcement circumference [m]</param>
        ''' <returns>Moment of Inertia for reduced cross-sectional area [m4]</returns>
        Function ReturnNailIxx(ByRef SteelRe As Calculations.Tieback, ByRef xLoss As Double) As Double
            ' A stored Ixx is used as given. Only when it is zero is the value computed from
            ' strand diameter and strand count.
            ReturnNailIxx = SteelRe.Ixx
            Dim tempNailDiameter As Double = SteelRe.Dstrand
            If SteelRe.Ixx = BinaryResources.GetDouble(8) Then
                ReturnNailIxx = BinaryResources.GetDouble(10) * tempNailDiameter ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244) * SteelRe.Nstrands
            End If
            If xLoss > BinaryResources.GetDouble(8) Then
                ' The reduced diameter is floored so that a loss larger than the bar gives zero
                ' stiffness rather than a negative diameter.
                Dim newSteelDiameter As Double = Math.Max(tempNailDiameter - BinaryResources.GetDouble(11) * xLoss, BinaryResources.GetDouble(8))
                Dim tempArea As Double
                Dim tempAreaLoss As Double
                tempArea = BinaryResources.GetDouble(10) * tempNailDiameter ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244) * SteelRe.Nstrands
                tempAreaLoss = BinaryResources.GetDouble(10) * newSteelDiameter ^ BinaryResources.GetDouble(15) / BinaryResources.GetDouble(244) * SteelRe.Nstrands
                ' Both a stored and a computed Ixx are scaled by the ratio of the reduced to the
                ' full-section value. A zero full-section value returns zero instead of dividing.
                If tempArea > BinaryResources.GetDouble(8) Then ReturnNailIxx = ReturnNailIxx * tempAreaLoss / tempArea Else ReturnNailIxx = BinaryResources.GetDouble(8)
            End If
        End Function
        ''' <summary>
        ''' Returns Section Modulus of a reduced cross-section   
        ''' </summary>
        ''' <param name="SteelRe">Defines the tieback object</param>
        ''' <param name="xLoss">The loss of thickness of the reinforcement circumference [m]</param>
        ''' <returns>Section Modulus for reduced cross-sectional area </returns>
        Function ReturnNailSxx(ByRef SteelRe As Calculations.Tieback, ByRef xLoss As Double) As Double
            ' Same pattern as ReturnNailIxx, using Sxx and its own exponent and divisor.
            ReturnNailSxx = SteelRe.Sxx
            Dim tempNailDiameter As Double = SteelRe.Dstrand
            If SteelRe.Sxx = BinaryResources.GetDouble(8) Then
                ReturnNailSxx = BinaryResources.GetDouble(10) * tempNailDiameter ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(135) * SteelRe.Nstrands
            End If
            If xLoss > BinaryResources.GetDouble(8) Then
                Dim newSteelDiameter As Double = Math.Max(tempNailDiameter - BinaryResources.GetDouble(11) * xLoss, BinaryResources.GetDouble(8))
                Dim tempArea As Double
                Dim tempAreaLoss As Double
                tempArea = BinaryResources.GetDouble(10) * tempNailDiameter ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(135) * SteelRe.Nstrands
                tempAreaLoss = BinaryResources.GetDouble(10) * newSteelDiameter ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(135) * SteelRe.Nstrands
                If tempArea > BinaryResources.GetDouble(8) Then ReturnNailSxx = ReturnNailSxx * tempAreaLoss / tempArea Else ReturnNailSxx = BinaryResources.GetDouble(8)
            End If
        End Function
        ''' <summary>
        ''' Calculates and returns the Transfer Rebar length thru bounding as per given loads and conditions
        ''' </summary>
        ''' <param name="Vin">the Amplitude of vibratoin [m]</param>
        ''' <param name="Mcap">the Young's Modulus of steel [kN/m2]</param>
        ''' <param name="FU">the Yielding stress [kN/m2] </param>
        ''' <param name="ToBondedSoil">the bonding shear strength per radius of the perfect bar [kN/m]</param>
        ''' <param name="SteelRe">The Properties of the Reinforcement Steel [m]</param>
        ''' <remarks></remarks>
        Function CalcTransferLength(ByRef Vin As Double, ByRef Mcap As Double, ByRef FU As Double, ByRef ToBondedSoil As Double, ByRef SteelRe As ProjectInfoHelper.ProjectInfo2) As Double
            Dim Ar As Double
            Dim FY As Double
            Dim Ixx As Double
            Ar = ToBondedSoil * SteelRe.Span
            FY = FU * SteelRe.Width
            Ixx = Vin * SteelRe.Span ^ BinaryResources.GetDouble(15)
            ' There is no guard: a zero Mcap, ToBondedSoil or SteelRe.Span gives an infinite or
            ' NaN length.
            CalcTransferLength = ((BinaryResources.GetDouble(15) * FY * Ixx) / (Mcap * Ar)) ^ BinaryResources.GetDouble(1)
        End Function

        ''' <summary>
        ''' Returns the moment of strength
        ''' </summary>
        '''<param name="FY">Steel Yielding Strength [kN\m2]</param>
        ''' <param name="ShearSteelSxx">plastic modulus [m3]</param>
        ''' <param name="SteelReINFORCEMENT">Defines the reinforcement object</param>
        ''' <returns>M:cap (bending resistance) [kN/m]</returns>
        Function ReturnMcap(ByRef FY As Double, ByRef ShearSteelSxx As Double, ByRef SteelReINFORCEMENT As ProjectInfoHelper.ProjectInfo2) As Double
            ReturnMcap = FY * ShearSteelSxx * SteelReINFORCEMENT.Span ^ BinaryResources.GetDouble(43) * SteelReINFORCEMENT.Width
        End Function
        ''' <summary>
        ''' Returns a thickness loss, either entered directly through Tcorroded or derived from the
        ''' percentage area loss. It is zero when capacity loss is off for this nail.
        ''' </summary>
        Public Function ReturnTloss(ByRef NailId As Integer, ByRef SteelRe As Calculations.Tieback) As Double
            ReturnTloss = BinaryResources.GetDouble(8)
            If UseCapacityLoss(NailId) Then
                If UsePercentageLoss Then
                    ReturnTloss = ReturnTlossFromPercentage(SteelRe, CapLoss(NailId))
                Else
                    ReturnTloss = Tcorroded(NailId)
                End If
            End If
        End Function
        Public Function CapacityWithLoss(ByRef Nailindex As Integer, ByRef TiebackIndex As Calculations.Tieback, ByRef Capacity As Double) As Double
            Dim LossPerc As Double = BinaryResources.GetDouble(8)
            ' A thickness loss is first converted to a percentage of area, so both input modes end
            ' up reducing capacity in proportion to area.
            If UsePercentageLoss = False Then
                LossPerc = CalculatePercentageLoss(TiebackIndex, Tcorroded(Nailindex))
            Else
                LossPerc = CapLoss(Nailindex)
            End If

            Return Capacity * (BinaryResources.GetDouble(9) - LossPerc / BinaryResources.GetDouble(88))
        End Function

        Public Function ReturnTlossFromPercentage(ByRef SteelRe As Calculations.Tieback, ByRef AreaLossPerc As Double) As Double
            Dim area = SteelRe.Afree / SteelRe.Nstrands
            ' firstTerm and secondTerm are the diameters of circles with the original and the
            ' reduced strand area. Their scaled difference is the thickness loss.
            Dim firstTerm As Double = Math.Sqrt(BinaryResources.GetDouble(15) * area / BinaryResources.GetDouble(10))
            Dim newArea As Double = area * (BinaryResources.GetDouble(9) - AreaLossPerc / BinaryResources.GetDouble(88))
            ' The floor stops a loss above the full percentage from producing the square root of a
            ' negative area.
            newArea = Math.Max(newArea, BinaryResources.GetDouble(8))
            Dim secondTerm As Double = Math.Sqrt(BinaryResources.GetDouble(15) * newArea / BinaryResources.GetDouble(10))
            Return BinaryResources.GetDouble(17) * (firstTerm - secondTerm)

        End Function

        Function CalculatePercentageLoss(ByRef SteelRe As Calculations.Tieback, ByRef DiameterLoss As Double) As Double
            Dim r2 = SteelRe.Dstrand
            Dim r1 As Double = r2 - BinaryResources.GetDouble(11) * DiameterLoss
            ' The reduced diameter is floored at zero, which caps the loss at the full percentage.
            r1 = Math.Max(BinaryResources.GetDouble(8), r1)

            Dim tempFirst As Double = r2 ^ BinaryResources.GetDouble(11)
            Dim tempSecond As Double = r1 ^ BinaryResources.GetDouble(11)
            Dim tempThird As Double
            ' With a zero Dstrand nothing is assigned and the loss is zero, avoiding a division by
            ' zero.
            If tempFirst <> BinaryResources.GetDouble(8) Then
                tempThird = tempSecond / tempFirst
                CalculatePercentageLoss = (BinaryResources.GetDouble(9) - tempThird) * BinaryResources.GetDouble(88)
            End If
        End Function

    End Class
End Module
