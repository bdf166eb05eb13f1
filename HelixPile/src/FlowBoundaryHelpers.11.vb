' Computes seepage flows, slab uplift pressures and sampled field values from a flow-net grid of
' FlowNode values indexed (column, row), with row 0 at the top of each column.
' Solve_FiniteDifferenceFlow builds and solves that grid into CurSoil.ReferenceFactors and sets
' CurSoil.ck as its success flag. FlowQuantity and FlowQuantityX then sum Darcy-style flows across
' chosen node strips, and SVE_FlowNetXYZ and SVE_SectionPoints read the Shear field back at
' arbitrary points. Pass_LiningBooleansOnModel copies each stage's UseLining into the fm and fn
' face flags. Check_LiningFieldStresses and Slab_CalculateUbottom read those flags to decide which
' wall faces are examined.
Partial Module FlowBoundaryHelpers
    ' Support.Type code of a slab (3, as SummaryTableBuilder's St.Slab and SoilReinforcement's WallEnum.SLAB): a slab is taken as a plug where TreatSlabAsPlug is set.
    Private Enum view_type
        plug = 3
    End Enum


    ''' <summary>
    ''' Sums vertical flow through the top strip of the grid, one term for each adjacent column pair
    ''' from LeftColumn to RightColumn - 1. HighestFlowTops(i) gives the top flowing row of column
    ''' i. That row and the row below it form the strip. The function name serves as the accumulator
    ''' and starts at 0. If RightColumn &lt;= LeftColumn the loop does not run and 0 is returned.
    ''' </summary>
    Public Function FlowQuantity(ByRef n_Nodes(,) As FlowNode, ByRef LeftColumn As Integer, ByRef RightColumn As Integer, ByVal HighestFlowTops As Integer()) As Double
        'Derived From Freeze Streaamfunction Equtions From DeepEx


        Try


            Dim k1 As Double


            ' Each pass pairs column i with column i + 1. Both columns are read at their own top
            ' row, so the tops may sit at different rows.
            For i = LeftColumn To RightColumn - 1
                Dim iplus As Integer = i + 1
                Dim dH1 As Double
                Dim dH2 As Double

                ' The head drop is H(below) - H(top). It is positive when head rises downward
                ' through the strip. Top H 10.0 with H 10.2 below gives dH1 = 0.2.
                dH1 = -(n_Nodes(i, HighestFlowTops(i)).H - n_Nodes(i, HighestFlowTops(i) + 1).H)
                dH2 = -(n_Nodes(iplus, HighestFlowTops(iplus)).H - n_Nodes(iplus, HighestFlowTops(iplus) + 1).H)

                ' This is the mean head drop of the two columns. With dH1 = 0.2 and dH2 = 0.4, dS
                ' = 0.3.
                Dim dS As Double = 0.5 * (dH1 + dH2)

                Dim dx1 As Double
                Dim dx2 As Double

                ' These are the true node distances between the top node and the one below, taken
                ' with Pythagoras so that sloping grids are measured correctly. dS2, their mean,
                ' is the flow path length.
                dx1 = Math.Sqrt((n_Nodes(i, HighestFlowTops(i)).X - n_Nodes(i, HighestFlowTops(i) + 1).X) ^ 2 + (n_Nodes(i, HighestFlowTops(i)).Y - n_Nodes(i, HighestFlowTops(i) + 1).Y) ^ 2)
                dx2 = Math.Sqrt((n_Nodes(iplus, HighestFlowTops(iplus)).X - n_Nodes(iplus, HighestFlowTops(iplus) + 1).X) ^ 2 + (n_Nodes(iplus, HighestFlowTops(iplus)).Y - n_Nodes(iplus, HighestFlowTops(iplus) + 1).Y) ^ 2)

                Dim dS2 As Double = 0.5 * (dx1 + dx2)
                ' dx3 and dx4 are the spans between the two columns along the top row and the row
                ' below. Their mean dx5 is the width the flow crosses.
                Dim dx3 As Double = Math.Sqrt((n_Nodes(i, HighestFlowTops(i)).X - n_Nodes(iplus, HighestFlowTops(iplus)).X) ^ 2 + (n_Nodes(i, HighestFlowTops(i)).Y - n_Nodes(iplus, HighestFlowTops(iplus)).Y) ^ 2)
                Dim dx4 As Double = Math.Sqrt((n_Nodes(i, HighestFlowTops(i) + 1).X - n_Nodes(iplus, HighestFlowTops(iplus) + 1).X) ^ 2 + (n_Nodes(i, HighestFlowTops(i) + 1).Y - n_Nodes(iplus, HighestFlowTops(iplus) + 1).Y) ^ 2)

                Dim dx5 As Double = 0.5 * (dx3 + dx4)
                ' Vertical permeability ky is averaged over the two nodes of each column, and then
                ' over both columns in k1.
                Dim Avg_a1 As Double = 0.5 * (n_Nodes(i, HighestFlowTops(i)).ky + n_Nodes(i, HighestFlowTops(i) + 1).ky)
                Dim Avg_a2 As Double = 0.5 * (n_Nodes(iplus, HighestFlowTops(iplus)).ky + n_Nodes(iplus, HighestFlowTops(iplus) + 1).ky)


                ' k1 is permeability times gradient (dS / dS2) times width dx5. With ky 1e-5, dS
                ' 0.3, dS2 1 and dx5 2, k1 = 1e-5 * 0.3 * 2 / 1 = 6e-6, which is added to the
                ' total.
                k1 = 0.5 * (Avg_a1 + Avg_a2) * dS * dx5 / dS2
                FlowQuantity += k1

            Next


        Catch

            ' Any exception, such as HighestFlowTops(i) + 1 running past the grid's row bound,
            ' discards the partial sum and returns 0.
            FlowQuantity = 0
        End Try
    End Function

    ''' <summary>
    ''' Sums horizontal flow between Column1 and Column2 over the row strips FirstJ to LastJ - 1. It
    ''' uses the same product of averaged permeability, averaged head difference and averaged width
    ''' over path length as FlowQuantity, but with kx instead of ky. An empty row range returns 0.
    ''' </summary>
    Public Function FlowQuantityX(ByRef n_Nodes(,) As FlowNode, ByRef Column1 As Integer, ByRef Column2 As Integer, ByVal HighestFlowTops() As Integer, ByRef FirstJ As Integer, ByRef LastJ As Integer) As Double

        Try

            Dim k1 As Double
            Dim FlowQua As Double


            Dim H_l, H_l_plus_1, ds, ki_minus, ki_plus, H_inc, dx1, dx2, dxt, Wi As Double
            ' Each pass covers the band between row j and row j + 1.
            For j = FirstJ To LastJ - 1
                Dim J_plus As Integer = j + 1
                ' The head difference is H(Column2) - H(Column1) on one row. It is positive when
                ' head is higher in Column2, so the sign of the total follows the order the two
                ' columns are passed.
                H_l = -(n_Nodes(Column1, j).H - n_Nodes(Column2, j).H)
                H_l_plus_1 = -(n_Nodes(Column1, J_plus).H - n_Nodes(Column2, J_plus).H)

                H_inc = 0.5 * (H_l + H_l_plus_1)


                ' kx is averaged across the two columns on each row, then over both rows in k1.
                ki_minus = 0.5 * (n_Nodes(Column1, j).kx + n_Nodes(Column2, j).kx)
                ki_plus = 0.5 * (n_Nodes(Column1, J_plus).kx + n_Nodes(Column2, J_plus).kx)

                ' dx1 and dx2 are the column spacings on the two rows. Their mean ds is the
                ' horizontal path length.
                dx1 = Math.Sqrt((n_Nodes(Column1, j).X - n_Nodes(Column2, j).X) ^ 2 + (n_Nodes(Column1, j).Y - n_Nodes(Column2, j).Y) ^ 2)
                dx2 = Math.Sqrt((n_Nodes(Column1, J_plus).X - n_Nodes(Column2, J_plus).X) ^ 2 + (n_Nodes(Column1, J_plus).Y - n_Nodes(Column2, J_plus).Y) ^ 2)
                ds = 0.5 * (dx1 + dx2)

                ' Wi and Wi_plus are the band heights in each column. Their mean dxt is the face
                ' the flow crosses. For example, H_inc 0.5, kx 2e-4, dxt 1.5 and ds 3 give k1 =
                ' 2e-4 * 0.5 * 1.5 / 3 = 5e-5.
                Wi = Math.Sqrt((n_Nodes(Column1, j).X - n_Nodes(Column1, J_plus).X) ^ 2 + (n_Nodes(Column1, j).Y - n_Nodes(Column1, J_plus).Y) ^ 2)
                Dim Wi_plus As Double = Math.Sqrt((n_Nodes(Column2, j).X - n_Nodes(Column2, J_plus).X) ^ 2 + (n_Nodes(Column2, j).Y - n_Nodes(Column2, J_plus).Y) ^ 2)
                dxt = 0.5 * (Wi + Wi_plus)
                k1 = 0.5 * (ki_minus + ki_plus) * H_inc * dxt / ds

                FlowQua = k1 + FlowQua

            Next


            Return FlowQua


        Catch ex As Exception
            ' Any exception returns 0 and drops the rows already summed.
            Return 0

        End Try

    End Function

    ''' <summary>
    ''' 'Passes Liner Booleans For all consturction Stages
    ''' </summary>
    Public Sub Pass_LininingBooleansOnModeL(ByRef myOpenPitLinersWithBoolSheets As SummaryTableBuilder.DesignSection)

        ' The loop runs from 0 through GetNumberOfStages inclusive.
        For i = 0 To myOpenPitLinersWithBoolSheets.GetNumberOfStages

            ' Each stage gets its own Try, so one stage that throws does not stop the later stages
            ' from being set.
            Try
                Pass_LiningBooleansOnModel(myOpenPitLinersWithBoolSheets, i)

            Catch ex As Exception

            End Try

        Next

    End Sub


    ''' <summary>
    ''' Passes the stage's lining choice (WaterData.UseLining) onto the faces of every wall of the
    ''' model: the left (fm) and right (fn) face flags that the lining checks and the flow net read.
    ''' </summary>
    Public Sub Pass_LiningBooleansOnModel(ByRef myOpenPit As SummaryTableBuilder.DesignSection, ByVal iStage As Integer)
        ' Every wall from 0 through GetNumberOfWalls inclusive gets the same stage's flags. Both
        ' faces receive the one UseLining value, so fm and fn always agree after this call.
        For j As Integer = 0 To myOpenPit.GetNumberOfWalls
            With myOpenPit.Walls(j).Stages(iStage)
                .fm = .WaterData.UseLining
                .fn = .WaterData.UseLining
            End With
        Next
    End Sub

#Region "LinerCheckAndRecommend"

    ''' <summary>
    ''' Checks Liner at Connection Spots Betwwen Slab And walls
    ''' If Head If Not Retsaining  Slab To Be Treated As Plug
    ''' If Head is high Append a plug on the upstresam side of wall and dont append a plug on the downstream side of Wall
    ''' if we have lined on the upstream and not lined on the down stream append a plug
    ''' If head is retained by a plug assume a plug only on the slab downstream side
    ''' </summary>
    Public Sub Check_LiningFieldStresses(ByRef SlabI As Integer, ByRef myOpenPit As SummaryTableBuilder.DesignSection, ByRef myFEMMODEL As CountryLookup.ProjectModel)

        ' There are fifteen slots, but only 0 to 3 are used. Slots 0 and 1 are the left wall's
        ' left-surface end and right-surface start. Slots 2 and 3 are the same points on the right
        ' wall.
        Dim SigmaV_Slab_Above As Double() = New Double(14) {}
        Dim Slab_QfieldSurcharges As Double() = New Double(14) {}
        Dim SigmaV_Slab_Below As Double() = New Double(14) {}
        Dim H_Slab As Integer() = New Integer(14) {}
        Dim EL_Slab As Double() = New Double(14) {}
        Dim X_Slab As Double() = New Double(14) {}
        Dim EL_Slab_Bottom As Double() = New Double(14) {}
        Dim Stresses() As Double = New Double(14) {}
        Dim RtWlUBound As Integer
        Dim iZero As Integer
        ' ABC is the product of the left wall's GroundWater.Height and ProjectInfo.v, rounded to
        ' an integer by CInt. It scales every head difference below.
        Dim ABC As Integer = CInt(myOpenPit.Walls(0).GroundWater.Height * myOpenPit.ProjectInfo.v)


        ' The left point is the last vertex of LeftSurface and the right point is the first vertex
        ' of RightSurface, which are the two surface points meeting the wall.
        X_Slab(0) = myOpenPit.Walls(0).Stages(SlabI).LeftSurface(myOpenPit.Walls(0).Stages(SlabI).LeftSurface.GetUpperBound(0)).X
        X_Slab(1) = myOpenPit.Walls(0).Stages(SlabI).RightSurface(0).X


        ' Without a right wall, slots 2 and 3 stay 0 and RtWlUBound stays 0.
        If myOpenPit.UseRightWall Then
            X_Slab(2) = myOpenPit.Walls(1).Stages(SlabI).LeftSurface(myOpenPit.Walls(1).Stages(SlabI).LeftSurface.GetUpperBound(0)).X
            X_Slab(3) = myOpenPit.Walls(1).Stages(SlabI).RightSurface(0).X
        End If

        EL_Slab(0) = myOpenPit.Walls(0).Stages(SlabI).LeftSurface(myOpenPit.Walls(0).Stages(SlabI).LeftSurface.GetUpperBound(0)).Y
        EL_Slab(1) = myOpenPit.Walls(0).Stages(SlabI).RightSurface(0).Y


        If myOpenPit.UseRightWall Then
            EL_Slab(2) = myOpenPit.Walls(1).Stages(SlabI).LeftSurface(myOpenPit.Walls(1).Stages(SlabI).LeftSurface.GetUpperBound(0)).Y
            EL_Slab(3) = myOpenPit.Walls(1).Stages(SlabI).RightSurface(0).Y
            RtWlUBound = 3
        End If


        ' Without a water line, the bottom levels come straight from WaterData.Z for the left face
        ' and PrimaryValue for the right face of each wall.
        If myOpenPit.Walls(0).Stages(SlabI).WaterData.UseWaterLine = False Then
            EL_Slab_Bottom(0) = myOpenPit.Walls(0).Stages(SlabI).WaterData.Z
            EL_Slab_Bottom(1) = myOpenPit.Walls(0).Stages(SlabI).WaterData.PrimaryValue
            If myOpenPit.UseRightWall Then
                EL_Slab_Bottom(2) = myOpenPit.Walls(1).Stages(SlabI).WaterData.Z
                EL_Slab_Bottom(3) = myOpenPit.Walls(1).Stages(SlabI).WaterData.PrimaryValue
            End If

        Else


            X_Slab(0) = myOpenPit.Walls(0).Stages(SlabI).LeftSurface(myOpenPit.Walls(0).Stages(SlabI).LeftSurface.GetUpperBound(0)).X
            X_Slab(1) = myOpenPit.Walls(0).Stages(SlabI).RightSurface(0).X
            If myOpenPit.UseRightWall Then
                X_Slab(2) = myOpenPit.Walls(1).Stages(SlabI).LeftSurface(myOpenPit.Walls(1).Stages(SlabI).LeftSurface.GetUpperBound(0)).X
                X_Slab(3) = myOpenPit.Walls(1).Stages(SlabI).RightSurface(0).X
            End If


            ' Only slot 0 is filled when there is no right wall, since RtWlUBound is 0. Every slot
            ' reads the left wall's custom water surface at its own X.
            For iZero = 0 To RtWlUBound

                EL_Slab_Bottom(iZero) = myOpenPit.Walls(0).Stages(SlabI).WaterData.CustomSurface.Y_Surface(X_Slab(iZero))

            Next iZero
        End If


        ' Each face is only examined when its lining flag is set, so unflagged faces keep zero
        ' stresses.
        If myOpenPit.Walls(0).Stages(SlabI).fm Then
            SigmaV_Slab_Above(0) = SummaryTableBuilder.Slab_VerticalStressAtXZ(SlabI, X_Slab(0), EL_Slab(0), myOpenPit, SoilCodeDefaults.Columns(0), myFEMMODEL.Slabs)
            Slab_QfieldSurcharges(0) = SoilSpringSetup.QfieldSuchargesAtX(SlabI, X_Slab(0), myOpenPit.Surcharges)

            ' Both faces of a wall use the higher of that wall's two bottom levels.
            SigmaV_Slab_Below(0) = Math.Max(EL_Slab_Bottom(0), EL_Slab_Bottom(1))
            ' A negative head above the slab point is clamped to 0. With water at 12, the slab
            ' point at 10 and ABC 62, the stress is (12 - 10) * 62 = 124. With water at 9 it is 0.
            Stresses(0) = Math.Max((SigmaV_Slab_Below(0) - EL_Slab(0)) * ABC, 0)
        End If

        If myOpenPit.Walls(0).Stages(SlabI).fn = True Then

            SigmaV_Slab_Above(1) = SummaryTableBuilder.Slab_VerticalStressAtXZ(SlabI, X_Slab(1), EL_Slab(1), myOpenPit, SoilCodeDefaults.Columns(0), myFEMMODEL.Slabs)
            Slab_QfieldSurcharges(1) = SoilSpringSetup.QfieldSuchargesAtX(SlabI, X_Slab(1), myOpenPit.Surcharges)

            SigmaV_Slab_Below(1) = Math.Max(EL_Slab_Bottom(0), EL_Slab_Bottom(1))
            Stresses(1) = Math.Max((SigmaV_Slab_Below(1) - EL_Slab(1)) * ABC, 0)
        End If

        If myOpenPit.UseRightWall Then

            If myOpenPit.Walls(1).Stages(SlabI).fm Then

                SigmaV_Slab_Above(2) = SummaryTableBuilder.Slab_VerticalStressAtXZ(SlabI, X_Slab(2), EL_Slab(2), myOpenPit, SoilCodeDefaults.Columns(0), myFEMMODEL.Slabs)
                Slab_QfieldSurcharges(2) = SoilSpringSetup.QfieldSuchargesAtX(SlabI, X_Slab(2), myOpenPit.Surcharges)

                SigmaV_Slab_Below(2) = Math.Max(EL_Slab_Bottom(2), EL_Slab_Bottom(3))
                Stresses(2) = Math.Max((SigmaV_Slab_Below(2) - EL_Slab(2)) * ABC, 0)
            End If


            If myOpenPit.Walls(1).Stages(SlabI).fn = True Then
                SigmaV_Slab_Above(3) = SummaryTableBuilder.Slab_VerticalStressAtXZ(SlabI, X_Slab(3), EL_Slab(3), myOpenPit, SoilCodeDefaults.Columns(0), myFEMMODEL.Slabs)
                Slab_QfieldSurcharges(3) = SoilSpringSetup.QfieldSuchargesAtX(SlabI, X_Slab(3), myOpenPit.Surcharges)
                SigmaV_Slab_Below(3) = Math.Max(EL_Slab_Bottom(2), EL_Slab_Bottom(3))
                Stresses(3) = Math.Max((SigmaV_Slab_Below(3) - EL_Slab(3)) * ABC, 0)

            End If
        End If


    End Sub

    ''' <summary>
    ''' 'Checks Liner at Connection Spots Betwwen Slab And walls
    ''' 'if we have lined on the upstream and not lined on the down stream append a plug
    ''' 'If head is retained by a plug assume a plug only on the slab downstream side
    ''' </summary>
    Public Function Liner_ExamineRecommend(ByRef i As Double, ByRef j As Double, ByVal WaterEL As Double, ByRef SlabEL As Double, ByRef Suggest_Plug_WallEnd As Integer, ByRef Suggest_Plug_SlabEnd As Integer, ByRef MyOpenPit As SummaryTableBuilder.DesignSection, ByRef WallEnd As Integer) As Integer
        ' WallEnd is reset to -1 on every call before the head test.
        WallEnd = -1

        ' The head test compares i against j times the sum of the water and slab elevations. With
        ' j = 1, WaterEL 3 and SlabEL 5, i must be at least 8.
        If i >= j * (WaterEL + SlabEL) Then
            If MyOpenPit.UseRightWall = False Then
                Select Case Suggest_Plug_SlabEnd
                    Case -1 ' No Suggested Plug
                    Case 1 'Plug On
                End Select
            Else


                Select Case Suggest_Plug_WallEnd
                    Case -1

                    Case 0

                    Case 1

                End Select


                Select Case Suggest_Plug_SlabEnd
                    Case -1 ' No Suggested Plug, Assume Upstream only is flooded
                    Case 1 ' RetainingWall Upstream is Flooded
                End Select



            End If
        End If
    End Function


#End Region


    ''' <summary>
    ''' Calculate U below the passed Slab
    ''' 1. Find EL at which U is to be estimated from
    ''' Case 1 with Wall:
    ''' Case 1 No Wall
    ''' </summary>
    Public Function Slab_CalculateUbottom(ByRef SlabI As Integer, ByRef CurSlab As SoilReinforcement.Support, ByRef myPitModel As SummaryTableBuilder.DesignSection, ByRef myFemModel As CountryLookup.ProjectModel) As Double

        ' This stays 0 on every path where no wall face both has its flag set and meets the
        ' elevation test.
        Dim U_Below_Slab_Plug As Double

        ' Uplift is only computed for an active plug-type slab treated as a plug under a lined
        ' stage. Any other slab returns 0 at once.
        If myPitModel.Walls(0).Stages(SlabI).WaterData.UseLining = False OrElse CurSlab.IsActive(SlabI) = False OrElse CurSlab.Type <> view_type.plug OrElse CurSlab.TreatSlabAsPlug(SlabI) = False Then
            Return 0
        End If
        ' This is the level used to look up wall water pressure: the slab elevation minus half its
        ' height scaled by Geometry.x. Elevation 10, Height 2 and x 1 give 9.
        Dim ElFindingPlug As Double = CurSlab.Elevation - (myFemModel.Slabs(CurSlab.Index).Height * myPitModel.Geometry.x / 2)
        ' The cosine is positive only while |Angle| < 90, repeating every 360. That case takes the
        ' fm side (LeftSurface, b.o); otherwise the fn side (RightSurface, b.p) is tried.
        Dim AngleCOS As Double = Math.Cos(CurSlab.Angle * Math.PI / 180)

        ' One wall, or a slab with no second wall end, takes the single-wall branch. There the
        ' slab's own WallIndex picks which wall supplies the pressure.
        If myPitModel.UseRightWall = False Or CurSlab.WallIndexEnd < 0 Then
            ' We Need to check if Head is Retained
            Dim RetainingWallEnd As Integer
            Dim RetainingWallEL As Double
            Select Case CurSlab.WallIndex
                Case 0
                    Dim RetainingiSectionWallU As Integer
                    If AngleCOS > 0 Then
                        If myPitModel.Walls(0).Stages(SlabI).fm = True Then

                            ' Water_EL is given the wall index variable ByRef. The pressure lookup
                            ' below overwrites it only when the elevation test passes.
                            Dim RtHeadWall As Double = Water_EL(SlabI, myPitModel.Walls(0).MyWall.X, myPitModel, RetainingiSectionWallU, myPitModel.Walls(0).Stages(SlabI))
                            RetainingWallEL = myPitModel.Walls(0).Stages(SlabI).LeftSurface(myPitModel.Walls(0).Stages(SlabI).LeftSurface.GetUpperBound(0)).Y
                            ' The wall surface level must lie between ElFindingPlug and the slab
                            ' elevation. With the slab at 10 and ElFindingPlug at 9, a surface at
                            ' 9.5 passes and one at 8 does not.
                            If ElFindingPlug <= RetainingWallEL And CurSlab.Elevation >= RetainingWallEL Then
                                RetainingiSectionWallU = WallDesign.Find_iAtEL(myPitModel.Walls(0).Settings, ElFindingPlug)
                                ' The fm side reads WaterPressureO, at the pressure row Find_iAtEL
                                ' returns for ElFindingPlug in this stage.
                                U_Below_Slab_Plug = myPitModel.Walls(0).Settings.WaterPressureO(RetainingiSectionWallU, SlabI)
                            End If

                        End If
                    ElseIf myPitModel.Walls(0).Stages(SlabI).fn = True Then

                        Dim RtHeadWall As Double = Water_EL(SlabI, myPitModel.Walls(0).Stages(SlabI).RightSurface(0).X, myPitModel, RetainingiSectionWallU, myPitModel.Walls(0).Stages(SlabI))
                        RetainingWallEL = myPitModel.Walls(0).Stages(SlabI).RightSurface(0).Y
                        If ElFindingPlug <= RetainingWallEL And CurSlab.Elevation >= RetainingWallEL Then
                            RetainingiSectionWallU = WallDesign.Find_iAtEL(myPitModel.Walls(0).Settings, ElFindingPlug)
                            ' The fn side reads WaterPressureP instead.
                            U_Below_Slab_Plug = myPitModel.Walls(0).Settings.WaterPressureP(RetainingiSectionWallU, SlabI)
                        End If

                    End If

                Case 1
                    If AngleCOS > 0 Then

                        If myPitModel.Walls(1).Stages(SlabI).fm = True Then
                            Dim LtHeadWall As Double = Water_EL(SlabI, myPitModel.Walls(1).MyWall.X, myPitModel, RetainingWallEnd, myPitModel.Walls(0).Stages(SlabI))
                            RetainingWallEL = myPitModel.Walls(1).Stages(SlabI).LeftSurface(myPitModel.Walls(1).Stages(SlabI).LeftSurface.GetUpperBound(0)).Y

                            If ElFindingPlug <= RetainingWallEL And CurSlab.Elevation >= RetainingWallEL Then

                                RetainingWallEnd = WallDesign.Find_iAtEL(myPitModel.Walls(1).Settings, ElFindingPlug)

                                ' This is the same fm-side lookup as Case 0, but on wall 1's
                                ' settings and surfaces.
                                U_Below_Slab_Plug = myPitModel.Walls(1).Settings.WaterPressureO(RetainingWallEnd, SlabI)
                            End If
                        End If

                    ElseIf myPitModel.Walls(1).Stages(SlabI).fn = True Then
                        Dim LtHeadWall As Double = Water_EL(SlabI, myPitModel.Walls(1).Stages(SlabI).RightSurface(0).X, myPitModel, RetainingWallEnd, myPitModel.Walls(0).Stages(SlabI))
                        RetainingWallEL = myPitModel.Walls(1).Stages(SlabI).RightSurface(0).Y
                        If ElFindingPlug <= RetainingWallEL And CurSlab.Elevation >= RetainingWallEL Then
                            RetainingWallEnd = WallDesign.Find_iAtEL(myPitModel.Walls(1).Settings, ElFindingPlug)
                            U_Below_Slab_Plug = myPitModel.Walls(1).Settings.WaterPressureP(RetainingWallEnd, SlabI)
                        End If
                    End If
            End Select
        ElseIf myPitModel.Walls(0).Stages(SlabI).fn = True Then
            ' This branch is taken for a slab spanning both walls when wall 0's fn face is
            ' flagged. It averages the inner face of each wall.
            Dim RtWallIndex As Integer
            Dim RtHeadWall As Double = Water_EL(SlabI, myPitModel.Walls(0).Stages(SlabI).RightSurface(0).X, myPitModel, RtWallIndex, myPitModel.Walls(0).Stages(SlabI))
            Dim RetainingWallEL As Double = myPitModel.Walls(0).Stages(SlabI).RightSurface(0).Y
            Dim U_Below_Slab_Plug_Rt As Double
            Dim U_Below_Slab_Plug_Lt As Double
            Dim LtWallIndex As Integer
            ' Each side runs the same elevation test on its own surface level. A side that fails
            ' keeps 0.
            If ElFindingPlug <= RetainingWallEL And CurSlab.Elevation >= RetainingWallEL Then
                RtWallIndex = WallDesign.Find_iAtEL(myPitModel.Walls(0).Settings, ElFindingPlug)
                U_Below_Slab_Plug_Rt = myPitModel.Walls(0).Settings.WaterPressureP(RtWallIndex, SlabI)
            End If
            Dim LtHeadWall As Double = Water_EL(SlabI, myPitModel.Walls(1).MyWall.X, myPitModel, RtWallIndex, myPitModel.Walls(0).Stages(SlabI))
            RetainingWallEL = myPitModel.Walls(1).Stages(SlabI).LeftSurface(myPitModel.Walls(1).Stages(SlabI).LeftSurface.GetUpperBound(0)).Y
            If ElFindingPlug <= RetainingWallEL And CurSlab.Elevation >= RetainingWallEL Then
                LtWallIndex = WallDesign.Find_iAtEL(myPitModel.Walls(1).Settings, ElFindingPlug)
                U_Below_Slab_Plug_Lt = myPitModel.Walls(1).Settings.WaterPressureO(LtWallIndex, SlabI)
            End If
            ' A failed side still counts in the average. For example, 40 on the right and 0 on the
            ' left give 20.
            U_Below_Slab_Plug = 0.5 * (U_Below_Slab_Plug_Rt + U_Below_Slab_Plug_Lt)
        End If
        Return U_Below_Slab_Plug

    End Function

    ''' <summary>
    ''' Returns the Shear value of the grid at (XIn, ZIn), using Find_VALinBetweenX along rows and
    ''' then down the column. Points above the top row, below the bottom row, or outside the grid's
    ''' column range return 0. The parameter w is not read.
    ''' </summary>
    Public Function SVE_FlowNetXYZ(ByVal w As Integer, ByRef n_Nodes(,) As FlowNode, ByRef XIn As Double, ByRef ZIn As Double) As Double
        Dim i As Integer
        Dim j As Integer
        Dim ZximinusDZ As Double
        Dim iUBound As Integer = n_Nodes.GetUpperBound(0)

        Dim jUBound As Integer = n_Nodes.GetUpperBound(1)
        Dim IMinus As Double
        Dim ZximinusDZ2 As Double
        Dim ZximinusDZ1 As Double
        Dim HxiMinus As Double
        Dim factmp As Double = 0


        ' This is the strict interior in X. Points on or beyond the first or last column's top X
        ' go to the edge branches below.
        If XIn > n_Nodes(0, 0).X And XIn < n_Nodes(iUBound, 0).X Then

            For i = 0 To iUBound - 1

                ' This finds the first column pair whose top-row X values bracket XIn.
                If XIn >= n_Nodes(i, 0).X And XIn <= n_Nodes(i + 1, 0).X Then
                    ' This is the ground level at XIn between the two top nodes. Points above it
                    ' fall through and return 0.
                    ZximinusDZ = GeometryHelpers.Find_VALinBetweenX(XIn, n_Nodes(i, 0).X, n_Nodes(i, 0).Y, n_Nodes(i + 1, 0).X, n_Nodes(i + 1, 0).Y)

                    ' The bottom check uses only column i's bottom node, not a value between the
                    ' two columns.
                    If ZIn <= ZximinusDZ And ZIn >= n_Nodes(i, jUBound).Y Then

                        ' This searches down the rows for the band whose two row levels at XIn
                        ' bracket ZIn.
                        For j = 0 To jUBound - 1

                            ZximinusDZ1 = GeometryHelpers.Find_VALinBetweenX(XIn, n_Nodes(i, j).X, n_Nodes(i, j).Y, n_Nodes(i + 1, j).X, n_Nodes(i + 1, j).Y)
                            ZximinusDZ2 = GeometryHelpers.Find_VALinBetweenX(XIn, n_Nodes(i, j + 1).X, n_Nodes(i, j + 1).Y, n_Nodes(i + 1, j + 1).X, n_Nodes(i + 1, j + 1).Y)

                            If ZIn <= ZximinusDZ1 And ZIn >= ZximinusDZ2 Then
                                ' Shear is evaluated at XIn on the upper and lower row of the
                                ' band. It is then taken between them by ZIn.
                                IMinus = GeometryHelpers.Find_VALinBetweenX(XIn, n_Nodes(i, j).X, n_Nodes(i, j).Shear, n_Nodes(i + 1, j).X, n_Nodes(i + 1, j).Shear)
                                HxiMinus = GeometryHelpers.Find_VALinBetweenX(XIn, n_Nodes(i, j + 1).X, n_Nodes(i, j + 1).Shear, n_Nodes(i + 1, j + 1).X, n_Nodes(i + 1, j + 1).Shear)

                                Try
                                    ' If that last step throws, for example on a band of zero
                                    ' height, the result is 0.
                                    factmp = GeometryHelpers.Find_VALinBetweenX(ZIn, ZximinusDZ1, IMinus, ZximinusDZ2, HxiMinus)

                                Catch ex As Exception
                                    factmp = 0
                                End Try

                                ' This returns from the first matching band. If no band matches,
                                ' the loop ends and 0 is returned.
                                Return factmp
                            End If

                        Next

                    End If

                End If
            Next

        ElseIf XIn <= n_Nodes(0, 0).X Then

            ' Left of the grid, only the first column is used, with no horizontal step.
            If ZIn <= n_Nodes(0, 0).Y And ZIn >= n_Nodes(0, jUBound).Y Then

                For j = 0 To jUBound - 1

                    ' The band's upper bound is inclusive and its lower bound is strict, so a
                    ' point exactly on a node level belongs to the band below that node.
                    If ZIn <= n_Nodes(0, j).Y And ZIn > n_Nodes(0, j + 1).Y Then

                        ' Both nodes of the band must be active, otherwise the result is 0.
                        If n_Nodes(0, j).IsActive = True And n_Nodes(0, j + 1).IsActive = True Then

                            factmp = GeometryHelpers.Find_VALinBetweenX(ZIn, n_Nodes(0, j).Y, n_Nodes(0, j).Shear, n_Nodes(0, j + 1).Y, n_Nodes(0, j + 1).Shear)
                            Exit For
                        End If
                        factmp = 0
                        Exit For
                    End If
                Next

            ElseIf ZIn > n_Nodes(0, 0).Y Then
                ' Points above the first column's top return 0.
                factmp = 0
            ElseIf ZIn < n_Nodes(0, jUBound).Y Then
                ' Below the first column's bottom, HxiMinus is set to the bottom head, but the
                ' returned value is still 0.
                HxiMinus = n_Nodes(0, jUBound).H
                factmp = 0
            End If

        ElseIf XIn >= n_Nodes(iUBound, 0).X Then

            ' Right of the grid, the last column is used the same way as the first column on the
            ' left.
            If ZIn <= n_Nodes(iUBound, 0).Y And ZIn >= n_Nodes(iUBound, jUBound).Y Then

                For j = 0 To jUBound - 1

                    If ZIn <= n_Nodes(iUBound, j).Y And ZIn > n_Nodes(iUBound, j + 1).Y Then

                        If n_Nodes(iUBound, j).IsActive = True And n_Nodes(iUBound, j + 1).IsActive = True Then
                            factmp = GeometryHelpers.Find_VALinBetweenX(ZIn, n_Nodes(iUBound, j).Y, n_Nodes(iUBound, j).Shear, n_Nodes(iUBound, j + 1).Y, n_Nodes(iUBound, j + 1).Shear)
                            Exit For

                        End If
                        factmp = 0
                        Exit For

                    End If

                Next

            ElseIf ZIn > n_Nodes(iUBound, 0).Y Then
                factmp = 0

            ElseIf ZIn < n_Nodes(iUBound, jUBound).Y Then
                factmp = 0

            End If
        End If

        ' This is reached by every path except a matched interior band. It returns whatever the
        ' edge branches set, or 0.
        Return factmp


    End Function

    Public Sub SVE_SectionPoints(ByRef SoilI As Integer, ByRef myPitModel As SummaryTableBuilder.DesignSection, ByRef X1 As Double, ByRef dx As Double, ByRef ZMINUSDZ() As Double, ByRef FlowQuantiy() As Double, ByRef FEMMODEL As CountryLookup.ProjectModel)
        ' This samples the Shear field down a vertical line at X1 from the ground surface to
        ' ProjectInfo.Bottom. The levels are written to ZMINUSDZ and the values to FlowQuantiy,
        ' and both arrays are re-created.
        Dim Ytop As Double = SurfaceCalculations.Y_SurfaceGeneral(SoilI, X1, myPitModel, FEMMODEL)
        Dim Ybottom As Double = myPitModel.ProjectInfo.Bottom
        ' One inch in the project's length unit: feet, or metres when UnitSystem > 1.
        Dim MyOneInch As Double = 1.0# / 12.0#
        If myPitModel.ProjectInfo.UnitSystem > 1 Then MyOneInch = 0.0254
        Dim number As Integer
        ' The count of steps is the depth over dx, converted to Integer with rounding. Ytop 10,
        ' Ybottom -20 and dx 1 give 30.
        number = (Ytop - Ybottom) / dx
        ReDim ZMINUSDZ(number)
        ReDim FlowQuantiy(number)
        ' The first sample sits one inch below the surface, so that it falls inside the grid's top
        ' row rather than on or above it.
        ZMINUSDZ(0) = Ytop - MyOneInch
        For i = 1 To number
            ' The later samples are evenly spaced down to the bottom. With 30 steps over 30 units,
            ' ZMINUSDZ(1) is 9 and ZMINUSDZ(30) is -20.
            ZMINUSDZ(i) = Ytop - (Ytop - Ybottom) * i / number
        Next

        For i = 0 To number
            ' This reads the left wall's stage grid at each level. Points outside it give 0.
            FlowQuantiy(i) = SVE_FlowNetXYZ(SoilI, myPitModel.Walls(0).Stages(SoilI).ReferenceFactors, X1, ZMINUSDZ(i))

        Next

    End Sub

    Public Function WaterFlowSuggestedIterations(ByRef selSoil As BoringHelpers.Boring, ByRef liMat As List(Of EarthPressure.SoilLayer2), ByRef EL As Double) As Integer
        ' Returns a suggested iteration count for the flow solve. It uses the spread of
        ' ShearStiffnessZ among the layers from EL downward. Two or fewer layers, or a level in
        ' the last layer, keep the default 41.
        Dim SuggestedIt As Integer = 41
        Dim BoundaryKz As New Double
        Dim Useless As Double = 86

        If selSoil.Layers.Count <= 2 Then
            Return SuggestedIt
        End If

        BoundaryKz = Useless


        ' im is the layer containing EL. Only that layer and those below it are compared.
        Dim im As Integer = SurfaceLineModule.LayerIndexAtEL(selSoil, EL)

        If im = selSoil.Layers.Count - 1 Then
            Return SuggestedIt
        End If


        Dim SubSoil As New List(Of Double)

        ' Each layer's stiffness comes from liMat, indexed by the layer's SoilTypeIndex.
        For i = im To selSoil.Layers.Count - 1
            SubSoil.Add(liMat(selSoil.Layers(i).SoilTypeIndex).ShearStiffnessZ)
        Next


        Dim MaxKz As Double = GeometryHelpers.List_FindMAX(SubSoil)
        Dim MinKz As Double = GeometryHelpers.List_FindMIN(SubSoil)

        ' A zero minimum returns BoundaryKz (86) instead of dividing by zero.
        If MinKz = 0 Then
            Return BoundaryKz
        Else
            ' The stiffness ratio decides the count. A ratio of 314 or less keeps 41.
            Dim KzConstant As Double = MaxKz / MinKz

            If KzConstant > 314 Then
                ' For example, a ratio of 10000 gives Sqrt 100 / 43 = 2.33, which CInt rounds to
                ' 2. The floor then raises it to 720.
                SuggestedIt = CInt(Math.Sqrt(KzConstant) / 43)

                ' This floor means any ratio above 314 yields at least 720 iterations.
                If SuggestedIt < 720 Then
                    SuggestedIt = 720

                End If
            End If

            Return SuggestedIt

        End If



    End Function

    '''<summary>Solve_FiniteDifferenceFlow
    ''' 'To Begin with solving the lining issue we are allowing for a full flow net over a given slice in contrast to traditional Th and Phi defaults
    ''' 'Also Important To Allow Multilayered flow nets to be calculated
    ''' </summary>
    Public Sub Solve_FiniteDifferenceFlow(ByVal SoilI As Integer, ByVal numIt As Integer, ByRef ucOptions As WallAnalysis.WallSolver, ByRef CurSoil As StageListHelpers.StageSettings, ByRef DeepInput As AnalysisOptions, ByRef myOpenPit As GraphDrawing2.GraphSettings, ByRef Stage As Integer, ByRef LIMATZ As List(Of EarthPressure.SoilLayer2), ByRef myFEMMODEL As SoilCodeDefaults.SoilCodeSet, ByRef RecurseLater As SummaryTableBuilder.DesignSection, ByRef RightWall As Integer, InstalledWalls As BoringHelpers.Boring, ByRef RecursiveFlowFieldSolution As Boolean, ByRef RibPoint As WallAnalysis.RetainingWall, ByVal UseFEM As Boolean, ByRef myFEMModel2 As CountryLookup.ProjectModel)


        ' Any exception in the steps below lands in the Catch, which marks the stage unsolved.
        Try
            Dim LeftP As Integer
            Dim RightP As Integer
            Dim LeftC As Integer
            Dim FirstNode() As Integer
            Dim FieldDeepWallIndex As Integer
            ' Grid resolutions handed to Set_GroundWaterGrid; left at 0 the grid keeps its own step.
            Dim MinimumThicknessButtom As Double
            Dim MinimumThicknessTop As Double
            ' Straight walls and inclined walls build the grid with different routines. Both fill
            ' FirstNode, LeftP, RightP and LeftC, which every later step reads.
            Select Case RibPoint.WallIsInclined
                Case Is = False
                    Set_GroundWaterGrid(SoilI, RibPoint, CurSoil, CurSoil.ReferenceFactors, DeepInput, myOpenPit, FirstNode, LeftP, RightP, LeftC, LIMATZ, myFEMMODEL, RecurseLater, RightWall, InstalledWalls, RecursiveFlowFieldSolution, CType(RecurseLater.GetWallSection(RightWall, myFEMModel2), WallDesign.Wall), myFEMModel2, CDbl(MinimumThicknessButtom), CDbl(MinimumThicknessTop))
                Case Else

                    Set_GroundWaterGrid_InclinedWall(SoilI, RibPoint, CurSoil, CurSoil.ReferenceFactors, DeepInput, myOpenPit, FirstNode, LeftP, RightP, LeftC, LIMATZ, myFEMMODEL, RecurseLater, RightWall, InstalledWalls, RecursiveFlowFieldSolution, CType(RecurseLater.GetWallSection(RightWall, myFEMModel2), WallDesign.Wall), myFEMModel2)

            End Select

            ' Node properties are set on the grid just built, so this call must follow the grid
            ' set-up.
            Set_FullFlowNodes(SoilI, ucOptions, CurSoil.ReferenceFactors, DeepInput, FirstNode, LeftP, RightP, LeftC, CurSoil.fb)

            ' Boundary heads come from the selected wall's GroundWater settings.
            Set_DefaultFlowBoundaries(SoilI, ucOptions, CurSoil, CurSoil.ReferenceFactors, DeepInput, LeftP, RightP, LeftC, CurSoil.fb, RecurseLater.Walls(RightWall).GroundWater)

            'Our Starting Point is Top Right
            CurSoil.ReferenceFactors(RightP, FirstNode(RightP)).IsTop = True
            ' The top node of the LeftP column and of the last grid column are marked as tops in
            ' the same way as the RightP column.
            CurSoil.ReferenceFactors(LeftP, FirstNode(LeftP)).IsTop = True
            FieldDeepWallIndex = CurSoil.ReferenceFactors.GetUpperBound(0)
            CurSoil.ReferenceFactors(FieldDeepWallIndex, FirstNode(FieldDeepWallIndex)).IsTop = True
            ' The FEM mode solves from the design section. Any other mode iterates the
            ' finite-difference grid numIt times from the FirstNode tops.
            If CurSoil.WaterData.Mode = ucOptions.FlowMode.Finite_Element_Method Then
                Perform_FiniteDifferenceFlowIterationsFEM(RecurseLater, SoilI, CurSoil.ReferenceFactors)
            Else
                Perform_FiniteDifferenceFlowIterations(CurSoil.ReferenceFactors, numIt, FirstNode)
            End If

            ' ck is set as soon as heads are solved, before pore pressures are placed.
            CurSoil.ck = True

            ' Pore pressures are placed from the solved heads for this Stage.
            PlaceU_FiniteDifferenceFlow(CurSoil.ReferenceFactors, Stage, RecurseLater.ProjectInfo, RecurseLater.Walls(RightWall).GroundWater)

            ' Wall pressures from the flow net are only placed when UseFEM is set.
            If UseFEM = True Then
                U_Wall_FlowNet(SoilI, CurSoil.ReferenceFactors, DeepInput, ucOptions, Stage, RecurseLater, RightWall, RibPoint, RecurseLater.Walls(RightWall).GroundWater, myFEMModel2)
            End If

            ' Flows and the velocity field are computed last, since both read the solved heads.
            CalculateWaterFlows(SoilI, CurSoil.ReferenceFactors, DeepInput, FirstNode, LeftP, RightP, LeftC, , , , RecurseLater)

            Call GroundWaterSolver.SeepageSolver.CalculateVelocityField(CurSoil.ReferenceFactors)

            ' ck is set True again once every step has finished.
            CurSoil.ck = True



        Catch y As Exception

            ' ck stays False for a stage whose solve threw at any step, even after heads were
            ' placed.
            CurSoil.ck = False

        End Try


    End Sub


End Module
