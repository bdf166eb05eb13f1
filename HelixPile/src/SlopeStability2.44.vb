Partial Module SlopeStability2
    Partial Public Class SlopeAnalysis

        ''' <summary>
        ''' Calculates soil resistance thrus from Vertical sides of a segment toward +X. 
        ''' </summary>
        Public Function Tvertical_EndSlice(
                       ByRef i As Integer, ByRef Mysoil As StageListHelpers.StageSettings,
                       ByVal j As Integer, ByRef EL1 As Double, ByRef EL2 As Double,
                       ByRef EL3 As Double,
                       ByRef vertical_n As Integer,
                       ByRef GW As FlowBoundaryHelpers.AnalysisOptions,
                       ByVal contain As BoringHelpers.Boring,
                       ByRef loads As WallAnalysis.RetainingWall, ByRef upwall As Integer,
                       ByRef MYLATERAL As List(Of EarthPressure.SoilLayer2),
                       ByRef mESF As SoilCodeDefaults.SoilCodeSet,
                       ByRef designSection As SummaryTableBuilder.DesignSection,
                       ByRef IsElement As Boolean, ByRef UseSoilMass As Boolean,
                       ByRef myMsg As WallAnalysis.WallSolver,
                       ByRef Slab As CountryLookup.ProjectModel) As Double

            ' Integrates forces on a vertical face at the X position EL1 between elevations EL2
            ' and EL3. It samples soil properties, Water_UatXYZ pore values and SVE at vertical_n
            ' + 1 evenly spaced points and sums pairs of neighbouring points. Tvertical_EndSlice
            ' integrates Kp·SVE·tan φ plus cohesion, FLATvertical_EndSlice integrates Kp·SVE plus
            ' the Water_UatXYZ values, and FLATvertical_EndSliceSoil integrates Kp·SVE alone; the
            ' mode argument i decides how Kp is obtained. WallTranferLength derives an elevation
            ' from per-node lengths given by CalcTransferLengthGeneral, and the two Integrate
            ' methods total per-slice quantities over Slices. When IsElement is set, each face
            ' integrator first regenerates an equivalent boring at EL1, before any soil lookup
            ' reads contain.
            If IsElement Then
                designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(
                     j, EL1, designSection, contain, MYLATERAL, Slab)
            End If
            Dim deltaE(0 To vertical_n) As Double
            Dim Fi(0 To vertical_n) As Double
            Dim coh(0 To vertical_n) As Double
            Dim l(0 To vertical_n) As Double
            Dim i2, ii, ii2 As Integer
            Dim DE As Double
            Dim myWaterEL As Double
            Dim V As Double
            Dim Kp(0 To vertical_n), ZW As Double
            Dim nLayer As Integer
            Dim DepthPM As Double = BinaryResources.GetDouble(86)
            Dim UseMass As Boolean
            Dim _Mysoil As EarthPressure.SoilLayer2

            ' The cohesion divisor keeps GetDouble(86) for upwall 1 or below; upwall 2 or more
            ' uses GetDouble(9) divided by ProjectInfo.Offset.
            Select Case upwall
                Case 1
                    DepthPM = BinaryResources.GetDouble(86)
                Case Is >= 2
                    DepthPM = BinaryResources.GetDouble(9) / designSection.ProjectInfo.Offset
            End Select

            ' Step between sample elevations. Example: EL3 10, EL2 4 and vertical_n 3 give DE 2
            ' and samples at 10, 8, 6 and 4. A vertical_n of zero makes DE infinite or NaN and
            ' gives an integration loop that never runs.
            DE = (EL3 - EL2) / vertical_n
            ' The water level is computed once for the face, at stage j of wall 0, and passed to
            ' every SVE call.
            myWaterEL = FlowBoundaryHelpers.Water_EL(j, GW, EL1, loads.X, designSection.Walls(0).Stages(j))
            deltaE(0) = EL3
            For ii = 0 To vertical_n
                deltaE(ii) = EL3 - DE * ii
            Next ii
            ' Evaluated once from EL1 and EL2 and applied to every sample point.
            UseMass = UseSoilMassParameters(EL1, EL2)
            For ii = 0 To vertical_n
                ' Calculate the Force on the end of the slice in terms of the soil below the soil surface
                _Mysoil = UnitConversions.SoilAt_XYZ(j, EL1, deltaE(ii), Mysoil, contain, loads, MYLATERAL, mESF,
                                                     False, designSection, False, UseSoilMass, UseMass, Slab.Slabs, Slab, 0)
                ' The friction angle is scaled by GetDouble(10) over GetDouble(90) before it is
                ' used in the sin and tan terms.
                Fi(ii) = _Mysoil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                coh(ii) = _Mysoil.Cohesion / DepthPM
                ' Here V feeds only SVE; this integrator has no separate water term.
                V = FlowBoundaryHelpers.Water_UatXYZ(j, GW, loads, Mysoil, Mysoil, EL1,
                                                     deltaE(ii), 0, upwall, designSection.ProjectInfo,
                                                     designSection, myMsg, Slab)

                l(ii) = SurfaceCalculations.SVE(
                          Slab.Slabs, j, EL1, deltaE(ii), myWaterEL, V, Mysoil, contain, loads,
                          True, upwall, MYLATERAL, designSection, False, designSection.UseCustomLineMode,
                          mESF, True, Slab)
                ' Mode 0 reads Ko from the boring layer at the point; modes 1 and 2 build Kp from
                ' sin φ, with the signs in the numerator and denominator swapped. Any other i
                ' leaves Kp(ii) at zero, so only cohesion contributes.
                Select Case i

                    Case Is = 0 ' Auto Calculation of K0
                        nLayer = UnitConversions.LayerAt_XYZ(j, EL1, deltaE(ii),
                                                    Mysoil, contain, loads,
                                                    designSection, False, Slab.Sleeves, Slab)
                        ' A layer index of zero or below skips the point but keeps its Fi, coh and
                        ' l, so the point still adds its cohesion with a zero Kp.
                        If (nLayer > 0) Then
                            Kp(ii) = contain.Layers(nLayer).Ko
                        Else
                            Continue For
                        End If


                    Case Is = 1

                        Kp(ii) = (BinaryResources.GetDouble(9) - Math.Sin(Fi(ii))) / (BinaryResources.GetDouble(9) + Math.Sin(Fi(ii)))

                    Case Is = 2 ' Code Entry of Kp

                        Kp(ii) = (BinaryResources.GetDouble(9) + Math.Sin(Fi(ii))) / (BinaryResources.GetDouble(9) - Math.Sin(Fi(ii)))

                End Select

            Next ii
            ZW = 0
            i2 = vertical_n - 1
            ' Pairs neighbouring samples: each step adds DE times the sum of the two end values,
            ' divided by GetDouble(11), for both the friction and cohesion terms. For example, DE
            ' 2 with friction integrands 3 and 5 adds 16 / GetDouble(11).
            For ii = 0 To i2
                ii2 = ii + 1
                ' integrate over depth
                Dim DeltaDepth As Double = DE
                ' If EL3 were below EL2, DE and every step would be negative.
                Dim DeltaForce As Double = Kp(ii) * l(ii) * Math.Tan(Fi(ii)) + Kp(ii2) * l(ii2) * Math.Tan(Fi(ii2))
                ZW = ZW + ((DeltaDepth * DeltaForce) / BinaryResources.GetDouble(11)) + (DeltaDepth * (coh(ii) + coh(ii2)) / BinaryResources.GetDouble(11))
            Next ii

            Tvertical_EndSlice = ZW
        End Function

        ''' <summary>
        ''' Calculates soil resistance thrus from Vertical sides of a segment toward +X.
        ''' </summary>
        Public Function FLATvertical_EndSlice(
                       ByRef i As Integer, ByRef Mysoil As StageListHelpers.StageSettings,
                       ByVal j As Integer, ByRef EL1 As Double, ByRef EL2 As Double,
                       ByRef EL3 As Double,
                       ByRef vertical_n As Integer,
                       ByRef GW As FlowBoundaryHelpers.AnalysisOptions,
                       ByVal contain As BoringHelpers.Boring,
                       ByRef loads As WallAnalysis.RetainingWall, ByRef upwall As Integer,
                       ByRef MYLATERAL As List(Of EarthPressure.SoilLayer2),
                       ByRef mESF As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection,
                       ByRef IsElement As Boolean,
                       ByRef UseSoilMass As Boolean,
                       ByRef myMsg As WallAnalysis.WallSolver,
                       ByRef slab As CountryLookup.ProjectModel) As Double

            If IsElement Then
                designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(
                    j, EL1, designSection, contain, MYLATERAL, slab)
            End If

            Dim deltaE(0 To vertical_n) As Double
            Dim Fi(0 To vertical_n) As Double
            Dim l(0 To vertical_n) As Double
            Dim V(0 To vertical_n) As Double
            Dim Kp(0 To vertical_n), ZW As Double
            Dim nLayer As Integer
            Dim coh(0 To vertical_n) As Double
            Dim UseMass As Boolean
            Dim _Mysoil As EarthPressure.SoilLayer2

            ' The cohesion divisor follows the same upwall rule as Tvertical_EndSlice.
            Dim DEFAULTOU As Double = BinaryResources.GetDouble(86)

            Select Case upwall
                Case 1
                    DEFAULTOU = BinaryResources.GetDouble(86)
                Case Is >= 2
                    DEFAULTOU = BinaryResources.GetDouble(9) / designSection.ProjectInfo.Offset
            End Select

            Dim DE As Double = (EL3 - EL2) / vertical_n
            Dim myWaterEL As Double = FlowBoundaryHelpers.Water_EL(j, GW, EL1, loads.X, designSection.Walls(0).Stages(j))
            deltaE(0) = EL3
            For ii = 0 To vertical_n
                deltaE(ii) = EL3 - DE * ii
            Next ii
            UseMass = UseSoilMassParameters(EL1, EL2)
            For ii = 0 To vertical_n

                _Mysoil = UnitConversions.SoilAt_XYZ(j, EL1, deltaE(ii), Mysoil, contain, loads, MYLATERAL, mESF,
                                                     False, designSection, False, UseSoilMass, UseMass, slab.Slabs, slab, 0)
                Fi(ii) = _Mysoil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                coh(ii) = _Mysoil.Cohesion / DEFAULTOU
                ' Each point's water value is kept in V(ii) because this integrator sums it
                ' separately from the Kp·SVE term.
                V(ii) = FlowBoundaryHelpers.Water_UatXYZ(j, GW, loads, Mysoil, Mysoil, EL1, deltaE(ii), 0,
                    upwall, designSection.ProjectInfo, designSection,
                     myMsg, slab)
                ' Compared with FLATvertical_EndSliceSoil, this call passes
                ' SoilCodeDefaults.Columns(0) instead of mESF and False as its last flag;
                ' Tvertical_EndSlice also passes False for the flag after designSection.
                l(ii) = SurfaceCalculations.SVE(
                    slab.Slabs, j, EL1, deltaE(ii), myWaterEL, V(ii), Mysoil, contain, loads,
                      True, upwall, MYLATERAL, designSection, True, designSection.UseCustomLineMode,
                      SoilCodeDefaults.Columns(0), False, slab)

                ' The Kp modes match Tvertical_EndSlice. A point skipped by Continue For keeps its
                ' l and V values, so it adds its water term but no Kp·SVE term.
                Select Case i
                    Case 0 ' Auto Calculation of K0
                        nLayer = UnitConversions.LayerAt_XYZ(j, EL1, deltaE(ii),
                                                    Mysoil, contain, loads, designSection,
                                                    False, slab.Sleeves, slab)
                        If (nLayer > 0) Then
                            Kp(ii) = contain.Layers(nLayer).Ko
                        Else : Continue For
                        End If
                    Case 1
                        Kp(ii) = (BinaryResources.GetDouble(9) - Math.Sin(Fi(ii))) / (BinaryResources.GetDouble(9) + Math.Sin(Fi(ii)))
                    Case 2 ' Code Entry of Kp
                        Kp(ii) = (BinaryResources.GetDouble(9) + Math.Sin(Fi(ii))) / (BinaryResources.GetDouble(9) - Math.Sin(Fi(ii)))
                End Select
            Next ii

            ZW = 0

            Dim i2 As Integer = vertical_n - 1
            For ii = 0 To i2
                Dim ii2 As Integer = ii + 1
                'integrate over depth
                Dim deltadepth As Double = DE
                ' No tan φ and no cohesion here: the integrand is Kp·SVE alone.
                Dim deltaforce As Double = Kp(ii) * l(ii) + Kp(ii2) * l(ii2)
                ZW = ZW + deltadepth * deltaforce / BinaryResources.GetDouble(11)
                ' Water values are integrated with the same pairing; for example, DE 2 with V of
                ' 10 and 14 at the ends adds 48 / GetDouble(11).
                ZW = ZW + deltadepth * (V(ii) + V(ii2)) / BinaryResources.GetDouble(11)
            Next ii


            FLATvertical_EndSlice = ZW
        End Function


        ''' <summary>
        ''' Uses the same sampling and Kp rules as FLATvertical_EndSlice but sums only Kp·SVE, with
        ''' mESF and a True last flag in the SVE call; Calc_Tvertical_EndSlice uses it for each
        ''' end's soil force.
        ''' </summary>
        Public Function FLATvertical_EndSliceSoil(
                       ByRef i As Integer,
                       ByRef Mysoil As StageListHelpers.StageSettings,
                       ByVal j As Integer, ByRef EL1 As Double,
                       ByRef EL2 As Double, ByRef EL3 As Double,
                       ByRef vertical_n As Integer,
                       ByRef GW As FlowBoundaryHelpers.AnalysisOptions,
                       ByVal contain As BoringHelpers.Boring,
                       ByRef loads As WallAnalysis.RetainingWall, ByRef upwall As Integer,
                       ByRef MYLATERAL As List(Of EarthPressure.SoilLayer2),
                       ByRef mESF As SoilCodeDefaults.SoilCodeSet, ByRef designSection As SummaryTableBuilder.DesignSection,
                       ByRef IsElement As Boolean, ByRef UseSoilMass As Boolean,
                       ByRef myMsg As WallAnalysis.WallSolver,
                       ByRef Slab As CountryLookup.ProjectModel) As Double

            If IsElement Then
                designSection.SurfaceLines(0).GenerateEquivalentBoringAtX(
                     j, EL1, designSection, contain, MYLATERAL, Slab)
            End If

            Dim deltaE(0 To vertical_n) As Double
            Dim Fi(0 To vertical_n) As Double
            Dim l(0 To vertical_n) As Double
            Dim V(0 To vertical_n) As Double
            Dim Kp(0 To vertical_n), ZW As Double
            Dim nLayer As Integer
            Dim coh(0 To vertical_n) As Double
            Dim UseMass As Boolean
            Dim _Mysoil As EarthPressure.SoilLayer2


            Dim DEFAULTOU As Double = BinaryResources.GetDouble(86)
            Select Case upwall
                Case 1
                    DEFAULTOU = BinaryResources.GetDouble(86)
                Case Is >= 2
                    DEFAULTOU = BinaryResources.GetDouble(9) / designSection.ProjectInfo.Offset
            End Select

            Dim DE As Double = (EL3 - EL2) / vertical_n
            Dim myWaterEL As Double = FlowBoundaryHelpers.Water_EL(j, GW, EL1, loads.X, designSection.Walls(0).Stages(j))
            deltaE(0) = EL3
            For ii = 0 To vertical_n
                deltaE(ii) = EL3 - DE * ii
            Next ii
            UseMass = UseSoilMassParameters(EL1, EL2)
            For ii = 0 To vertical_n

                _Mysoil = UnitConversions.SoilAt_XYZ(j, EL1, deltaE(ii), Mysoil, contain, loads, MYLATERAL, mESF,
                                                     False, designSection, False, UseSoilMass, UseMass, Slab.Slabs, Slab, 0)
                Fi(ii) = _Mysoil.FrictionAngle * BinaryResources.GetDouble(10) / BinaryResources.GetDouble(90)
                coh(ii) = _Mysoil.Cohesion / DEFAULTOU

                ' V(ii) still matters here because it is the water input to SVE, even though this
                ' integrator does not sum it.
                V(ii) = FlowBoundaryHelpers.Water_UatXYZ(j, GW, loads, Mysoil, Mysoil, EL1, deltaE(ii), 0,
                    upwall, designSection.ProjectInfo, designSection,
                    myMsg, Slab)
                l(ii) = SurfaceCalculations.SVE(
                  Slab.Slabs, j, EL1, deltaE(ii), myWaterEL, V(ii), Mysoil, contain, loads,
                       True, upwall, MYLATERAL, designSection, True, designSection.UseCustomLineMode,
                       mESF, True, Slab)

                Select Case i
                    Case Is = 0 ' Auto Calculation of K0
                        nLayer = UnitConversions.LayerAt_XYZ(j, EL1, deltaE(ii),
                                                    Mysoil, contain, loads, designSection,
                                                    False, Slab.Sleeves, Slab)
                        If (nLayer > 0) Then
                            Kp(ii) = contain.Layers(nLayer).Ko
                        Else : Continue For
                        End If
                    Case Is = 1
                        Kp(ii) = (BinaryResources.GetDouble(9) - Math.Sin(Fi(ii))) / (BinaryResources.GetDouble(9) + Math.Sin(Fi(ii)))
                    Case Is = 2 ' Code Entry of Kp
                        Kp(ii) = (BinaryResources.GetDouble(9) + Math.Sin(Fi(ii))) / (BinaryResources.GetDouble(9) - Math.Sin(Fi(ii)))
                End Select

            Next ii
            ZW = 0

            Dim i2 As Integer = vertical_n - 1
            For ii = 0 To i2
                Dim ii2 As Integer = ii + 1
                'integrate over depth
                Dim deltadepth As Double = DE
                ' Only the Kp·SVE term is summed, so a point skipped for having no layer
                ' contributes nothing.
                Dim deltaforce As Double = Kp(ii) * l(ii) + Kp(ii2) * l(ii2)
                ZW = ZW + deltadepth * deltaforce / BinaryResources.GetDouble(11)
            Next ii

            FLATvertical_EndSliceSoil = ZW
        End Function


        ''' <summary>
        ''' Returns an elevation for wall j at stage i. If EL3 is at or below iTop, it returns iTop,
        ''' which is the stage's WallBottomActive. Otherwise it takes the highest value found by
        ''' subtracting a per-node length from each node elevation above iTop. That value is then
        ''' capped by iBottom minus bl minus that node's length, and floored at iTop.
        ''' </summary>
        Public Function WallTranferLength(ByRef i As Integer, ByRef designSection As SummaryTableBuilder.DesignSection,
                                        ByRef j As Integer, ByRef EL3 As Double, ByRef contain As BoringHelpers.Boring,
                                        ByRef MYLATERAL As List(Of EarthPressure.SoilLayer2), ByRef mESF As SoilCodeDefaults.SoilCodeSet, ByRef UseSoilMassParameters As Boolean,
                                        ByRef myMsg As FileUtilities.LogFile, ByRef IsElement As Boolean, ByRef mywall() As WallDesign.Wall, ByRef Slab As CountryLookup.ProjectModel)

            Dim iGradient As Double = designSection.Walls(j).Stages(i).WallTopActive
            Dim iTop = designSection.Walls(j).Stages(i).WallBottomActive
            ' iBottom is the lower of the last left-surface point and the first right-surface
            ' point; node elevations are clipped to it before a length is subtracted.
            Dim iBottom As Double = Math.Min(designSection.Walls(j).Stages(i).LeftSurface(designSection.Walls(j).Stages(i).LeftSurface.GetUpperBound(0)).Y, designSection.Walls(j).Stages(i).RightSurface(0).Y)
            Dim iMsg As String
            Dim iT As Double = iTop
            Dim Wall_nk, TxA, WCs, StiffRatio, iSpacing As Double
            Dim ii, kk As Integer
            Dim iTempEL As Double
            ' When EL3 is at or below iTop, the method returns without any wall or soil work.
            If EL3 <= iTop Then
                iT = iTop
            Else
                Dim iBoringTempData As New WallAnalysis.WallSolver
                iBoringTempData = designSection.Walls(j).Settings
                Dim iWall As New WallDesign.Wall
                iWall = designSection.GetWallSection(j, Slab)
                SlopeStability.WINPARA_SetDefaultWallMaterial(iWall, j, Nothing, TxA,
                                Slab.Concrete, Slab.Steel, 0, Slab.StructuralMaterials, Slab.RebarSteel)
                Dim iWallSection As WallDesign.Wall = designSection.GetWallSection(j, Slab)
                Wall_nk = SlopeStability.PAR_GEN_WALL_TH(iWallSection, TxA, designSection.ProjectInfo.UnitSystem, designSection.ProjectInfo, iMsg,
                                TextDecoder.Decode("", 60794), False, 0, designSection.Walls(j).MyWall, Slab, False)
                ' The base-wall value is raised to GetDouble(43) and divided by GetDouble(95); it
                ' is assigned into EL_Tr at the nodes it covers, and anchor values are added on
                ' top afterwards.
                Wall_nk = (Wall_nk ^ BinaryResources.GetDouble(43) / BinaryResources.GetDouble(95))
                iSpacing = designSection.Walls(j).MyWall.WallSpacing()
                ' Assume all usefull nodes are Between top and bottom of the wall
                ' based on the first input data
                Dim nodeTop, nodeBottom As Integer
                ' The node scan starts at RES.bb(i); if EL3 lies below that node's elevation and
                ' above iTop, Find_iAtEL moves the start to EL3's node.
                nodeTop = iBoringTempData.RES.bb(i)
                ' If wall Top is between EL nodes
                If EL3 < iBoringTempData.RES.EL(nodeTop) And EL3 > iTop Then
                    nodeTop = WallDesign.Find_iAtEL(iBoringTempData, EL3)
                End If
                ' EL bottom
                nodeBottom = iBoringTempData.RES.EL.GetUpperBound(0)
                ' The arrays cover every node up to the last one, but only nodeTop through
                ' nodeBottom are ever filled; untouched entries stay zero.
                Dim EL_Tr() As Double = New Double(nodeBottom) {}
                Dim X_Tr() As Double = New Double(nodeBottom) {}
                Dim LTR() As Double = New Double(nodeBottom) {}
                Dim iSoil As EarthPressure.SoilLayer2 = Nothing
                Dim Ks() As Double = New Double(nodeBottom) {}
                ' Calculate the active effect of Base, developed at the first step
                If designSection.BaseWallIsActive(j, i) Then
                    Dim iActiveWallTop As Double = designSection.Walls(j).MyWall.Top - designSection.Walls(j).MyWall.L
                    For ii = nodeTop To nodeBottom
                        ' if EL is between top and height
                        If iBoringTempData.RES.EL(ii) <= iBoringTempData.RES.Top And
                      iBoringTempData.RES.EL(ii) >= iActiveWallTop Then
                            EL_Tr(ii) = Wall_nk
                        End If
                    Next
                End If
                ' Wall type sets StiffRatio and the width WCs. Types 0, 2 and 3 use S over
                ' GetDouble(43)·WCs, capped at GetDouble(9), and type 0 switches WCs to
                ' Beam.D·Span when unreinforced. Types 1 and 4 to 9 use GetDouble(429) with WCs =
                ' S. Any other type leaves both at zero.
                Select Case iWall.WallType
                    Case 0
                        WCs = iWall.Width
                        If Not (iWall.UseReinforcement) Then WCs = iWall.Beam.D * designSection.ProjectInfo.Span
                        StiffRatio = iWall.S / (BinaryResources.GetDouble(43) * WCs)
                        StiffRatio = Math.Min(StiffRatio, BinaryResources.GetDouble(9))
                    Case 1, 4, 5, 6, 7, 8, 9
                        StiffRatio = BinaryResources.GetDouble(429)
                        WCs = iWall.S
                    Case 2, 3
                        WCs = iWall.Width
                        StiffRatio = iWall.S / (BinaryResources.GetDouble(43) * WCs)
                        StiffRatio = Math.Min(StiffRatio, BinaryResources.GetDouble(9))
                End Select
                ' Only anchors active in stage i and attached to wall j add to EL_Tr, each over
                ' the nodes between its Top and Bottom inclusive; where anchors overlap, their
                ' terms add.
                If designSection.Anchors.Count <> 0 Then
                    Dim nAnchor As Integer = designSection.Anchors.Count - 1
                    Dim TLAnchor() As Double = New Double(nAnchor) {}
                    Dim TLxA() As Double = New Double(nAnchor) {}
                    Dim TxAAnchor() As Double = New Double(nAnchor) {}
                    Dim Active() As Boolean = New Boolean(nAnchor) {}
                    Dim T() As Double = New Double(nAnchor) {}
                    Dim B() As Double = New Double(nAnchor) {}
                    Dim StrMsg() As String = New String(nAnchor) {}
                    ' calculate the Wall effect of DoubleAnchor which effects on wall, developed at the second step
                    For iAnchor = 0 To nAnchor
                        If designSection.Anchors(iAnchor).IsActive(i) = True And
                            designSection.Anchors(iAnchor).WallIndex = j Then
                            Active(iAnchor) = True
                            T(iAnchor) = designSection.Anchors(iAnchor).Top
                            B(iAnchor) = designSection.Anchors(iAnchor).Bottom
                            SlopeStability.WINPARA_SetDefaultWallMaterial(
                            mywall(designSection.Anchors(iAnchor).WallProperty(i)), j, StrMsg(iAnchor), TLAnchor(iAnchor),
                                                Slab.Concrete, Slab.Steel, 0, Slab.StructuralMaterials, Slab.RebarSteel)
                            TLxA(iAnchor) = SlopeStability.PAR_GEN_WALL_TH(mywall(designSection.Anchors(iAnchor).WallProperty(i)),
                                                          TLAnchor(iAnchor), designSection.ProjectInfo.UnitSystem, designSection.ProjectInfo, iMsg,
                                                          TextDecoder.Decode("", 60794), False, 0, designSection.Walls(j).MyWall, Slab, False)
                            ' The anchor term is TLxA raised to GetDouble(43), times TLAnchor,
                            ' over GetDouble(95)·TxA, where TxA is the base wall's value.
                            TxAAnchor(iAnchor) = TLxA(iAnchor) ^ BinaryResources.GetDouble(43) *
                            TLAnchor(iAnchor) / (BinaryResources.GetDouble(95) * TxA)
                            For ii = nodeTop To nodeBottom
                                ' if EL is between top and height
                                If iBoringTempData.RES.EL(ii) <= designSection.Anchors(iAnchor).Top And
                                    iBoringTempData.RES.EL(ii) >= designSection.Anchors(iAnchor).Bottom Then
                                    EL_Tr(ii) += TxAAnchor(iAnchor)
                                End If
                            Next
                        End If
                    Next
                End If
                kk = -1
                iT = iTop
                ' WCs is scaled once here, after the type selection; each node's EL_Tr is scaled
                ' inside the loop below.
                WCs = WCs * designSection.ProjectInfo.Scale
                For ii = nodeTop To nodeBottom
                    ' Nodes at or below iTop are skipped, so their LTR and X_Tr stay zero and
                    ' cannot become kk.
                    If iBoringTempData.RES.EL(ii) > iTop Then
                        iSoil = UnitConversions.SoilAt_XYZ_DS(i,
                                designSection.Walls(j).MyWall.X, iBoringTempData.RES.EL(ii), designSection, contain,
                                                       MYLATERAL, mESF, True, designSection.UseCustomLineMode, UseSoilMassParameters, False, Slab.Slabs, Slab, 0)
                        Ks(ii) = iSoil.Ks_Nails
                        ' A Ks_Nails of zero or less falls back to the elastic modulus before the
                        ' StiffRatio / F_EksB scaling.
                        If Ks(ii) <= 0 Then Ks(ii) = iSoil.ElasticModulus
                        Ks(ii) *= (StiffRatio / mESF.Cases(0).F_EksB)
                        ' EL_Tr is scaled in place, so the value later printed for node kk is the
                        ' scaled one.
                        EL_Tr(ii) *= iSpacing
                        EL_Tr(ii) *= (designSection.ProjectInfo.Scale ^ BinaryResources.GetDouble(15))  ' Effect of Wall Modulus of Elasticity
                        LTR(ii) = CalcTransferLengthGeneral(EL_Tr(ii), Ks(ii), TxA, WCs, designSection.ProjectInfo)
                        ' Example: iTop 2 and iBottom 8, with a node at 9 and LTR 3, give X_Tr 5
                        ' and raise iT to 5; a following node at 7 with LTR 4 gives 3 and is
                        ' ignored.
                        X_Tr(ii) = Math.Min(iBoringTempData.RES.EL(ii), iBottom) - LTR(ii)
                        ' iT starts at iTop and only grows, so kk ends at the first node with the
                        ' highest X_Tr, or stays -1 if no node rises above iTop.
                        If X_Tr(ii) > iT Then
                            iT = Math.Max(iT, X_Tr(ii))
                            kk = ii
                        End If
                    End If
                Next ii
                If kk >= 0 Then
                    ii = kk
                    iMsg = "<br> User's Wall Transfer length at L " & CStr(j) & " at El " & CStr(Math.Round(iT, 3)) & " " & designSection.ProjectInfo.Panel & "<br>"
                    iMsg &= " is calculated based on Kw at El. " & CStr(Math.Round(EL_Tr(ii), 4)) & designSection.ProjectInfo.Primer & "<br>"
                    iMsg &= " is calculated based on Kw remaining in EL." & CStr(Math.Round(Ks(ii), 2)) & designSection.ProjectInfo.Material & TextDecoder.Decode("", 62897) & designSection.ProjectInfo.Panel & "<hr width=" & Chr(34) & "20%" & Chr(34) & " align=" & Chr(34) & "left" & Chr(34) & ">"
                    iMsg &= "<br> the user's wall transfer length=" & CStr(mESF.Cases(0).F_EksB) & "<br>"
                    iMsg &= "<br> similar transfer length at El " & CStr(Math.Round(LTR(ii), 3)) & designSection.ProjectInfo.Panel & "<br>"
                    ' The message is always built but is written only when a log object is
                    ' supplied.
                    If Not myMsg Is Nothing Then
                        myMsg.WriteMSG(iMsg)
                    End If
                    ' Continuing the example with bl 1: 8 − 1 − 3 = 4, so iT becomes min(5, 4) =
                    ' 4, and max(4, 2) keeps 4.
                    iTempEL = iBottom - designSection.Walls(j).Stages(i).bl - LTR(kk)
                    iT = Math.Min(iT, iTempEL)
                    iT = Math.Max(iT, iTop)
                End If
            End If

            Return iT

        End Function
        ''' <summary>
        ''' Computes (GetDouble(15)·TxA·Width·EI / (ks·WCs·Span)) raised to GetDouble(1), where EI
        ''' is EL_Tr scaled by Span to the GetDouble(15) power.
        ''' </summary>
        Public Function CalcTransferLengthGeneral(ByRef EL_Tr As Double, ByRef ks As Double,
                                          ByRef TxA As Double, ByRef WCs As Double, ByRef Predefined_SMU As ProjectInfoHelper.ProjectInfo2) As Double
            Dim KsA, txKs, EI As Double
            KsA = WCs * Predefined_SMU.Span
            txKs = TxA * Predefined_SMU.Width
            ' Measured
            EI = EL_Tr * (Predefined_SMU.Span ^ BinaryResources.GetDouble(15))  ' Effect of Wall Modulus of Elasticity
            ' A zero ks or WCs makes the denominator zero, giving Infinity or NaN under Double
            ' division rather than an exception.
            Return (BinaryResources.GetDouble(15) * txKs * EI / (ks * KsA)) ^ BinaryResources.GetDouble(1)
        End Function
        ''' <summary>
        ''' Intigral of Side resistance, developed for: 1)Global Stability.
        ''' </summary>
        ''' <param name="Break">Check if break is over</param>
        ''' <param name="P">P>0 break will be always check</param>
        ''' <param name="normal_stress">Total Normal stress at the bottom of the sllice</param>
        ''' <param name="c_anchor">Effect of Anchor Force</param>
        ''' <param name="TotalForceAlongSide">Total Resistance force along side of the slice</param>
        ''' <param name="SideRes_normal">Resistance along side divided by Number of segment</param>
        Public Function IntegrateSideResistance(ByRef Break As Boolean, ByRef P As Double, ByRef normal_stress As Double,
                                      ByRef c_anchor As Boolean,
                                      ByRef TotalForceAlongSide As Double,
                                      ByRef SideRes_normal As Double) As Double
            ' Outputs are zeroed before the Try, so a failure on the first slice still returns
            ' zeros.
            TotalForceAlongSide = 0
            SideRes_normal = 0
            Dim ZW As Double 'tf
            Try
                Dim PF As Double
                ' Each slice gets Break, P and normal_stress plus fresh PF and Tsides outputs; its
                ' return value adds to ZW and its two outputs add to the running totals.
                For I = 0 To Slices.GetUpperBound(0)
                    Dim Tsides As Double = 0
                    PF = 0
                    ZW += Slices(I).IntegrateSideResistance(Break, P, normal_stress, PF, Tsides)

                    TotalForceAlongSide += Tsides
                    SideRes_normal += PF
                Next
                ' c_anchor scales all three totals by the same GetDouble(11).
                If c_anchor Then
                    ZW = ZW * BinaryResources.GetDouble(11)
                    TotalForceAlongSide = TotalForceAlongSide * BinaryResources.GetDouble(11)
                    SideRes_normal = SideRes_normal * BinaryResources.GetDouble(11)
                End If
            Catch ex As Exception
            End Try
            ' A caught exception ends the loop silently: the totals hold only the slices summed
            ' before it, and the c_anchor scaling is skipped; Slices being Nothing gives zero.
            Return ZW
        End Function
        ''' <summary>
        ''' Sums each slice's base length, DeltaX over |cos BaseAngle|, times Cohesion2, then
        ''' multiplies the total by DX. For example, DeltaX 2 at a BaseAngle of π/3 gives length 4,
        ''' and Cohesion2 10 adds 40. Abs makes the angle's sign irrelevant, and an exception keeps
        ''' the partial sum, which is still multiplied by DX.
        ''' </summary>
        Public Function IntegrateBaseCohesion(ByRef DX As Double) As Double
            Dim iSegment As Integer
            Dim ZW As Double
            Try
                For iSegment = 0 To Slices.GetUpperBound(0)
                    ZW += Slices(iSegment).DeltaX / Math.Abs(Math.Cos(Slices(iSegment).BaseAngle)) * Slices(iSegment).Cohesion2
                Next
            Catch ex As Exception
            End Try
            Return ZW * DX
        End Function
    End Class
End Module
