Partial Module SoilSpringSetup
    ' Support.Type of a strut from one wall face to another (WallIndexEnd beyond WallIndex): the strut (1)
    ' and the horizontal strut (2) of the support list (RedesignHelpers' SupportEnum), taken for the single
    ' and the back-to-back walls in this order (a guess).
    Private Enum HorizontoalWallType
        ''' <summary>
        ''' Compared against Face.Type in Anch_FreeEarth to decide whether a support at or below the
        ''' excavation level is left without a support reaction.
        ''' </summary>
        eSingle = 1
        eBackToBack = 2
    End Enum

    ''' <summary>
    ''' FixedEarth is turned into FreeEarth, so the free earth solver is the only one run here. When
    ''' neither flag is set, nothing is solved, but Wall.cf is still set to 1.
    ''' </summary>
    Public Sub Anch_Conventional(iStage As Integer, ByRef Model As WallAnalysis.WallSolver, ByRef Face As SoilReinforcement.Support, ByRef Wall As StageListHelpers.StageSettings, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef BoringData As BoringHelpers.Boring, ByVal WallStartProgress As Integer, EndProgress As Integer, ByRef TotalFEM_Completed As Integer, TotalFEM_Needed As Integer, ByRef Anch As SummaryTableBuilder.DesignSection, ByRef SelSoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef iCase As Integer, ByRef InsertedSupport As Boolean, ByRef FS As Double, ByRef SoilCode As String, ByRef ProjectCode As String, ByRef CreateReport As Boolean, ByRef Report As FormulaFormatting.FractionBuilder, MultiStageTotalSlope_DY1 As Double, ByRef TWS As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)

        If Wall.FixedEarth Then Wall.FreeEarth = True

        If Wall.FreeEarth Then
            Anch_FreeEarth(iStage, Model, Face, Wall, Options, BoringData, WallStartProgress, EndProgress, TotalFEM_Completed, TotalFEM_Needed, Anch, SelSoilCodes, iCase, InsertedSupport, FS, SoilCode, ProjectCode, CreateReport, Report, MultiStageTotalSlope_DY1, TWS, Project)
        End If

        Wall.cf = 1

    End Sub

    ''' <summary>
    ''' Solve Anchored Walls with free earth support
    ''' </summary>
    Public Sub Anch_FreeEarth(iStage As Integer, ByRef Model As WallAnalysis.WallSolver, ByRef Face As SoilReinforcement.Support, ByRef Wall As StageListHelpers.StageSettings, ByRef Options As FlowBoundaryHelpers.AnalysisOptions, ByRef BoringData As BoringHelpers.Boring, ByVal WallStartProgress As Integer, EndProgress As Integer, ByRef TotalFEM_Completed As Integer, TotalFEM_Needed As Integer, ByRef Anch As SummaryTableBuilder.DesignSection, ByRef SelSoilCodes As SoilCodeDefaults.SoilCodeSet, ByRef iCase As Integer, ByRef InsertedSupport As Boolean, ByRef FS As Double, ByRef SoilCode As String, ByRef ProjectCode As String, ByRef CreateReport As Boolean, ByRef Report As FormulaFormatting.FractionBuilder, MultiStageTotalSlope_DY1 As Double, ByRef TWS As WallAnalysis.RetainingWall, ByRef Project As CountryLookup.ProjectModel)
        ' The solve runs in this order: line loads, total pressures, a first shear and moment
        ' pass, and a search for the bottom node where the moment changes sign. Next come
        ' subtracting the support reaction at the support node, a second shear and moment pass,
        ' and trimming below the bottom node. The factor of safety follows, then stiffness, slope
        ' and deflection, and finally the results are stored in column iStage.
        Dim Nd As Integer = Model.NodeCount()
        Dim DY1(Nd), DY2(Nd), TotalPA(Nd), TotalPP(Nd), VA(Nd), VC(Nd) As Double
        Dim EL_Top As Double, TotalSoilWaterForce As Double
        Dim j As Integer, VTIP As Integer, iAt_EW As Integer, MT As Integer, i_Bot As Integer
        Dim VPA As Double
        Dim M1(Nd), DY3(Nd), DY4(Nd), DYinit(Nd) As Double
        Dim HST As Double, QT As Double
        Dim SearchCount As Integer = 0
        Dim UseNet_Water As Boolean, AtStage1 As Boolean
        Dim EuroCodesLoadFactorUngFavorable As Double, EuroCodesWaterFactorUngFavorable As Double, EuroCodesKpLoadFactor As Double, Resisting_IgnorePointForFHWAwater As Integer
        Dim isOnBotton As Boolean = False

        UseNet_Water = StageArrayUtils.UseNetWaterMethod(Wall, SelSoilCodes.Cases(iCase))

        ' DYinit is the starting deflection handed to Place_CantDeflections, and VC is the second
        ' shear load array; both begin at zero.
        For j = 0 To Nd
            DYinit(j) = 0
            VC(j) = 0
        Next

        VTIP = (Wall.LeftSurface.GetUpperBound(0))
        ' Same top-level rule as in CalculateNetLoadOnWall: the lower of the two surface end
        ' points, capped by ELpass.
        EL_Top = Math.Min(Wall.LeftSurface(VTIP).Y, Wall.RightSurface(0).Y)

        If TWS.UseElPass Then EL_Top = Math.Min(EL_Top, TWS.ELpass)

        iAt_EW = WallDesign.Find_iAtEL(Model, Face.Elevation)

        ' iAt_EW is the support node and MT is the stage node; the moment search and the reaction
        ' placement both work from these two.
        MT = Model.RES.bb(iStage)

        Place_LineLoadQ(iStage, VA, Model, Wall, Options, BoringData, EL_Top, WallStartProgress, TotalFEM_Needed, Anch, SelSoilCodes, iCase, InsertedSupport, FS, SoilCode, ProjectCode)

        ' Copied before the support reaction is subtracted from VA(iAt_EW), so the stored row
        ' holds only the applied loads.
        GeometryHelpers.Array_TransferSingleRowToDoubleArray(VA, Model.ShearLoadQl, iStage)

        If Wall.UndrainedAnalysis = 2 Then
            AtStage1 = True
        End If
        Dim F_WaterDR As Double = 1

        'Eurocodes
        EuroCodesLoadFactorUngFavorable = SelSoilCodes.Cases(iCase).ReturnWaveFactorUnfavorable(Wall.WaterData.UseInitialHead, Wall.FloodSettings.IsCoastal())
        EuroCodesWaterFactorUngFavorable = SelSoilCodes.Cases(iCase).ReturnFloodWallFactor(Wall.FloodSettings.IsCoastal(), Wall.WaterData.UseBoundaryCondition)
        ' F_WaterDR is capped at 1; a factor of 1.35 leaves it at 1.
        F_WaterDR = Math.Min(EuroCodesLoadFactorUngFavorable, F_WaterDR)

        EuroCodesKpLoadFactor = SelSoilCodes.Cases(iCase).ReturnFloodWallFactorResisting(Wall.FloodSettings.IsCoastal(), Wall.WaterData.UseBoundaryCondition)

        Resisting_IgnorePointForFHWAwater = ReturnIgnorePointForFHWAwater(Wall, Model, iStage)

        Place_TotalPres(iStage, Model, TotalPA, TotalPP, EL_Top, WallStartProgress, SelSoilCodes.Cases(iCase).F_WaterDR, SelSoilCodes.Cases(iCase).F_WaterRES, UseNet_Water, AtStage1, EuroCodesLoadFactorUngFavorable, F_WaterDR, EuroCodesWaterFactorUngFavorable, EuroCodesKpLoadFactor, Resisting_IgnorePointForFHWAwater)
        ' Pressures are written into the nodal stress column iStage, and shear and moment are then
        ' integrated from the same arrays.
        Pass_WL_ToWall(Model, iStage, TotalPA, TotalPP)
        Place_Shear(iStage, Model, DY1, DY2, TotalPA, TotalPP, VA, VC, TWS)
        Place_Moment(iStage, Model, M1, DY1, DY2, TotalPA, TotalPP, VA, TWS)

        ' HST is the moment at the support node from the first pass, before any reaction. It is
        ' the start moment of the search and, negated, is passed to FS_Toe_MULTI.
        HST = M1(iAt_EW)

        If CreateReport Then
            Report.Add_SimpleText("")
            Report.Add_SimpleText("-" & Wall.Name)
            Report.Add_SimpleEqual("EL.", "=", CStr(Math.Round(Face.Elevation, 2)), Project.GeneralInfo.Panel)
            Report.Add_SimpleEqual("H", "=", CStr(Math.Round(HST, Project.GeneralInfo.Flags)), Project.GeneralInfo.Packaging & vbTab & vbTab)
        End If

        If SearchCount = 0 Then
            'search for the point below where the moment changes sign
            i_Bot = i_MBot(iAt_EW, MT, Model, VA, TotalPA, TotalPP, HST, WallStartProgress)
            SearchCount += 1

        End If

        Dim ExcavationLevel As Double

        'get excavation contrain 
        If (Face.Type = HorizontoalWallType.eSingle Or (Face.Type = HorizontoalWallType.eBackToBack And Anch.UseRightWall)) AndAlso Face.WallIndexEnd > Face.WallIndex Then
            ExcavationLevel = Wall.GetExcavationLevel()

            If Face.Elevation <= ExcavationLevel Then isOnBotton = True

        End If

        ' No sign change was found: bk is set to True, the reaction is the shear at the last node,
        ' and bl takes the resource value GetDouble(3).
        If i_Bot < 0 Then

            Wall.bk = True
            QT = DY1(Model.NodeCount())
            Wall.bl = BinaryResources.GetDouble(3)

            VA(iAt_EW) = VA(iAt_EW) - QT

            If CreateReport Then
                Report.Add_SimpleText("Support reuqired at the embedded toe.")
            End If
            If Not isOnBotton Then Place_SupportReaction(iStage, Face, Model.Spacing, QT, WallStartProgress, TotalFEM_Needed, CreateReport, Report, MultiStageTotalSlope_DY1, TWS, Anch.ProjectInfo)

        Else

            Wall.bk = False
            ' A sign change was found: the reaction is the shear at i_Bot, and bl is the depth of
            ' i_Bot below the stage node. Example: stage node at EL 5 and i_Bot at EL 1.8 gives bl
            ' = 3.2.
            QT = DY1(i_Bot)
            VA(iAt_EW) = VA(iAt_EW) - QT
            Wall.bl = Model.RES.EL(Model.RES.bb(iStage)) - Model.RES.EL(i_Bot)
            If CreateReport Then
                Report.Add_SimpleEqual("El.", "=", CStr(Math.Round(Model.RES.EL(i_Bot), 2)), Project.GeneralInfo.Panel & "")
                Report.Add_TwoParameterAdd("Dy1,abot", "=", "El.", "-", "El.", "=", CStr(Math.Round(Wall.bl, 2)), Project.GeneralInfo.Panel)
            End If

            If Not isOnBotton Then Place_SupportReaction(iStage, Face, Model.Spacing, QT, WallStartProgress, TotalFEM_Needed, CreateReport, Report, MultiStageTotalSlope_DY1, TWS, Anch.ProjectInfo)

        End If

        ' Second pass with the reduced VA, so shear and moment now include the support reaction.
        Place_Shear(iStage, Model, DY1, DY2, TotalPA, TotalPP, VA, VC, TWS)
        Place_Moment(iStage, Model, M1, DY1, DY2, TotalPA, TotalPP, VA, TWS)

        If Wall.bk = False Then Recorrect_Fixed_FEM_M(M1, Model, iAt_EW, i_Bot, -M1(iAt_EW), 0.0)

        ' Moment and both shear arrays are cleared below i_Bot. DY1(i_Bot) is saved in VPA and
        ' written back, so the bottom shear is kept.
        If Wall.bk = False Then
            Set_Value(0.0, i_Bot, Model.NodeCount(), M1)
            Set_Value(0.0, i_Bot, Model.NodeCount(), DY2)
            VPA = DY1(i_Bot)
            Set_Value(0.0, i_Bot, Model.NodeCount(), DY1)
            DY1(i_Bot) = VPA
        End If

        If Wall.bk = False Then

            ' Moments below the stage node are clipped to one sign: with -1, positive values go to
            ' zero; with 1, negative values go to zero. Any other value leaves them unchanged.
            If WallStartProgress = -1 Then

                For j = Model.RES.bb(iStage) + 1 To Model.NodeCount()
                    If M1(j) > 0 Then M1(j) = 0
                Next j

            End If

            If WallStartProgress = 1 Then

                For j = Model.RES.bb(iStage) + 1 To Model.NodeCount()
                    If M1(j) < 0 Then M1(j) = 0
                Next j

            End If

        End If

        ' Pressures below i_Bot, and the passive value at i_Bot, are cleared so the factor of
        ' safety and the deflections see only the embedded length down to i_Bot.
        If Wall.bk = False AndAlso i_Bot + 1 < Model.NodeCount() Then
            TotalPP(i_Bot) = 0

            For j = i_Bot + 1 To Model.NodeCount()
                TotalPA(j) = 0
                TotalPP(j) = 0
            Next j

        End If

        Try
            Wall.Use_FS_PAS = True
            Wall.Use_FS_ROT = False
            ' When the call succeeds, bl is overwritten with TotalSoilWaterForce, replacing the
            ' depth stored above, and bn copies bm.
            Wall.bm = FS_Toe_MULTI(iStage, Model, Wall, WallStartProgress, iAt_EW, VA, Model.RES.EL(Model.RES.bb(iStage)), TotalSoilWaterForce, SelSoilCodes.Cases(iCase).F_WaterDR, SelSoilCodes.Cases(iCase).F_WaterRES, UseNet_Water, Wall.bo, Wall.bp, -HST, SoilCode, ProjectCode, CreateReport, Report, AtStage1, TWS, Anch.ProjectInfo, 0.0)
            Wall.bl = TotalSoilWaterForce
            Wall.bn = Wall.bm
            Wall.bq = 1

        Catch ex As Exception

        End Try

        ' Stiffness is set for the stage first; slope is then integrated from the moments, and
        ' deflection from the slope.
        WallDesign.SetUpWallEI(Model, iStage, M1, TotalFEM_Completed, Anch, Anch.GetWallSection(TotalFEM_Needed, Project), Anch.UseRT_Wall(TotalFEM_Needed), TotalFEM_Needed, Project)
        Place_CantSlope(iStage, Model, DY3, M1, DY1, DY2, TotalPA, TotalPP, VA, Anch.ProjectInfo, TWS)

        Place_CantDeflections(iStage, Model, DY4, DYinit, DY3, M1, DY1, DY2, TotalPA, TotalPP, VA, Anch.ProjectInfo, TWS)

        ' Deflections are made relative to the support. With a bottom node below the support,
        ' Reallign_DX adjusts between the two nodes. Without a bottom node, DY4(iAt_EW) is
        ' subtracted everywhere: 0.02 there shifts all values by 0.02, so the support reads 0.
        If Wall.bk = False Then

            If iAt_EW < i_Bot Then
                Reallign_DX(iStage, Model, i_Bot, iAt_EW, DY4, 0.0, 0.0, True, False, True)
            End If

        Else
            Dim DY_EW As Double = DY4(iAt_EW)
            For j = 0 To Model.NodeCount()
                DY4(j) = DY4(j) - DY_EW
            Next j

        End If


        For j = 0 To Model.NodeCount()

            Model.RES.Moment(j, iStage) = M1(j)
            Model.RES.ShearI(j, iStage) = DY1(j)
            Model.RES.ShearJ(j, iStage) = DY2(j)

            Model.SoilStressAn(j, iStage) = DY3(j)
            Model.DisplacementDx(j, iStage) = DY4(j)

        Next j

        If Wall.bk = False Then
            ' The adjustment runs only when a bottom node was found and the wedge setting e is on.
            If Wall.WedgeSettings.e Then WallDesign.CALTRANS_AdjustAnchWallDisplacements(Wall, Model, WallStartProgress, iAt_EW, iStage)
        End If


    End Sub

    ''' <summary>
    ''' Returns -1 unless DriveMethod equals resource integer GetInt(17) and ShearCheckFlag is set.
    ''' In that case it returns the node at the higher of the excavation level and the active wall
    ''' bottom; for example, 3.0 and 2.5 give the node at 3.0.
    ''' </summary>
    Public Function ReturnIgnorePointForFHWAwater(ByRef Wall As StageListHelpers.StageSettings, ByRef Model As WallAnalysis.WallSolver, ByRef iStage As Integer) As Integer
        Dim iPoint As Integer

        If Wall.DriveMethod <> BinaryResources.GetInt(17) Then
            iPoint = -1
        ElseIf Not Wall.ShearCheckFlag Then
            iPoint = -1
        Else
            iPoint = WallDesign.Find_iAtEL(Model.RES.EL, Math.Max(Wall.GetExcavationLevel(), Wall.WallBottomActive))
        End If

        Return iPoint
    End Function

    ''' <summary>
    ''' Walks down from node iEW carrying a moment Mi that starts at M0, and returns the node where
    ''' the moment changes sign below iMT, or -1. Each element j subtracts a rectangle PP(j)*dZ at
    ''' lever Zi+dZ/2, a triangle 0.5*(PA(j+1)-PP(j))*dZ at Zi+2dZ/3, and the point load Q(j+1) at
    ''' Zi+dZ. Zi is the depth of node j below iEW.
    ''' </summary>
    Public Function i_MBot(iEW As Integer, iMT As Integer, ByRef Model As WallAnalysis.WallSolver, ByRef Q() As Double, ByRef PA() As Double, PP() As Double, M0 As Double, iDir As Integer) As Integer
        Dim j As Integer, iUB As Integer
        Dim Mi As Double, Mprev As Double, Zi As Double, dZ As Double
        Dim iFound As Integer = -1

        iUB = PA.GetUpperBound(0)
        Mi = M0

        ' A start at the last node has no element below it, so no sign change can exist.
        If iEW = Model.RES.EL.GetUpperBound(0) Then
            iFound = -1
        Else
            Dim Mstart As Double
            Dim Crossed As Boolean

            ' Moments are accumulated down to the stage node without any test; Mstart is the
            ' moment there.
            For j = iEW To Math.Max(iMT - 1, iEW)
                Zi = Model.RES.EL(iEW) - Model.RES.EL(j)
                dZ = Model.RES.EL(j) - Model.RES.EL(j + 1)
                Mprev = Mi
                Mi -= PP(j) * dZ * (Zi + dZ / 2) + 0.5 * (PA(j + 1) - PP(j)) * dZ * (Zi + 2 * dZ / 3)
                Mi -= Q(j + 1) * (Zi + dZ)
            Next j

            Mstart = Mi
            Crossed = False
            ' Crossed becomes true once the moment reaches the iDir sign (≤0 for -1, ≥0 for 1);
            ' only after that does a change to the other sign count.
            If iDir = -1 Then
                If Mstart <= 0 Then Crossed = True
            ElseIf Mstart >= 0 Then
                Crossed = True
            End If

            For j = Math.Max(iMT, iEW) To iUB - 1
                Zi = Model.RES.EL(iEW) - Model.RES.EL(j)
                dZ = Model.RES.EL(j) - Model.RES.EL(j + 1)
                Mprev = Mi
                Mi -= PP(j) * dZ * (Zi + dZ / 2) + 0.5 * (PA(j + 1) - PP(j)) * dZ * (Zi + 2 * dZ / 3)
                Mi -= Q(j + 1) * (Zi + dZ)

                If Crossed Then
                    If j > iMT Then
                        If iDir = -1 AndAlso Mi >= 0 Then
                            ' The node returned is the end of the element with the smaller moment
                            ' magnitude. Example: Mprev=-2 and Mi=5 give j, while Mprev=-6 and
                            ' Mi=1 give j+1.
                            If Math.Abs(Mprev) < Math.Abs(Mi) Then
                                iFound = j
                            Else
                                iFound = j + 1
                            End If
                            Return iFound
                        ElseIf iDir = 1 AndAlso Mi <= 0 Then
                            If Math.Abs(Mprev) < Math.Abs(Mi) Then
                                iFound = j
                            Else
                                iFound = j + 1
                            End If
                            Return iFound
                        End If
                    End If
                Else
                    If iDir = -1 Then
                        If Mi <= 0 Then Crossed = True
                    ElseIf Mi >= 0 Then
                        Crossed = True
                    End If
                End If
            Next j

            ' Fallback when the directed search returned nothing. The walk restarts from M0 at iEW
            ' without requiring a crossing, and returns j+1 at the first element beyond iMT where
            ' Mi reaches ≥0 for iDir -1 or ≤0 for iDir 1.
            iUB = PA.GetUpperBound(0)
            Mi = M0

            For j = iEW To iUB - 1
                Zi = Model.RES.EL(iEW) - Model.RES.EL(j)
                dZ = Model.RES.EL(j) - Model.RES.EL(j + 1)
                Mprev = Mi
                Mi -= PP(j) * dZ * (Zi + dZ / 2) + 0.5 * (PA(j + 1) - PP(j)) * dZ * (Zi + 2 * dZ / 3)
                Mi -= Q(j + 1) * (Zi + dZ)

                If j > iMT Then
                    If iDir = -1 AndAlso Mi >= 0 Then
                        If Math.Abs(Mprev) < Math.Abs(Mi) Then
                            iFound = j + 1
                        Else
                            iFound = j + 1
                        End If
                        Exit For
                    End If
                    If iDir = 1 AndAlso Mi <= 0 Then
                        If Math.Abs(Mprev) < Math.Abs(Mi) Then
                            iFound = j + 1
                        Else
                            iFound = j + 1
                        End If
                        Exit For
                    End If
                End If
            Next j
        End If

        Return iFound
    End Function

    ''' <summary>
    ''' Sums, from M0, the moment about node iRef of the loads on elements iTop to iRef-1, where Zi
    ''' is the height of node j above iRef. Each element adds a rectangle PP(j)*dZ at lever Zi-dZ/2,
    ''' a triangle of PA(j+1)-PP(j) at Zi-2dZ/3, and Q(j)*Zi. Example: EL(j)=4, EL(j+1)=3,
    ''' EL(iRef)=0, PP(j)=2 and PA(j+1)=5 give 7+5, so dM=12.
    ''' </summary>
    Public Function Mtop_about_i(iRef As Integer, iTop As Integer, ByRef Model As WallAnalysis.WallSolver, ByRef Q() As Double, ByRef PA() As Double, PP() As Double, M0 As Double, iDir As Integer, ByRef TWS As WallAnalysis.RetainingWall) As Double
        Dim j As Integer
        Dim Msum As Double = M0
        Dim dM As Double, Zi As Double, dZ As Double

        If TWS.WallIsInclined Then
            ' On an inclined wall, every elevation difference is divided by
            ' ReturnWallInclinedCosSine(TWS), giving lengths along the wall.
            Dim fInc As Double = 1 / ReturnWallInclinedCosSine(TWS)
            For j = iTop To iRef - 1
                Zi = (Model.RES.EL(j) - Model.RES.EL(iRef)) * fInc
                dZ = (Model.RES.EL(j) - Model.RES.EL(j + 1)) * fInc
                dM = dZ * PP(j) * (Zi - dZ / 2) + 0.5 * (PA(j + 1) - PP(j)) * dZ * (Zi - 2 * dZ / 3)
                Msum += dM
                Msum += Q(j) * Zi
            Next j
        Else
            For j = iTop To iRef - 1
                Zi = Model.RES.EL(j) - Model.RES.EL(iRef)
                dZ = Model.RES.EL(j) - Model.RES.EL(j + 1)
                dM = dZ * PP(j) * (Zi - dZ / 2) + 0.5 * (PA(j + 1) - PP(j)) * dZ * (Zi - 2 * dZ / 3)
                Msum += dM
                Msum += Q(j) * Zi
            Next j
        End If

        Return Msum
    End Function

    ''' <summary>
    ''' Uses the same element moment as Mtop_about_i, summed over iRef to iBot-1. Here Zi =
    ''' EL(j)-EL(iRef) is zero or negative, so loads below the reference turn the sum the opposite
    ''' way to loads above it.
    ''' </summary>
    Public Function Mbot_about_i(iRef As Integer, iBot As Integer, ByRef Model As WallAnalysis.WallSolver, ByRef Q() As Double, ByRef PA() As Double, PP() As Double, M0 As Double, iDir As Integer, ByRef TWS As WallAnalysis.RetainingWall) As Double
        Dim j As Integer
        Dim Msum As Double = M0
        Dim Zi As Double, dZ As Double

        If TWS.WallIsInclined Then
            Dim fInc As Double = 1 / ReturnWallInclinedCosSine(TWS)
            For j = iRef To iBot - 1
                Zi = fInc * (Model.RES.EL(j) - Model.RES.EL(iRef))
                dZ = fInc * (Model.RES.EL(j) - Model.RES.EL(j + 1))
                Msum += PP(j) * dZ * (Zi - dZ / 2) + (PA(j + 1) - PP(j)) * dZ / 2 * (Zi - 2 * dZ / 3)
                Msum += Q(j) * Zi
            Next j
        Else
            For j = iRef To iBot - 1
                Zi = Model.RES.EL(j) - Model.RES.EL(iRef)
                dZ = Model.RES.EL(j) - Model.RES.EL(j + 1)
                Msum += PP(j) * dZ * (Zi - dZ / 2) + (PA(j + 1) - PP(j)) * dZ / 2 * (Zi - 2 * dZ / 3)
                Msum += Q(j) * Zi
            Next j
        End If

        Return Msum
    End Function

    ''' <summary>
    ''' The reaction is divided by cos(BetaWall), with BetaWall converted from degrees. Example: 100
    ''' at 10 degrees gives about 101.5. The result goes to Place_SupportReaction_BASE, which does
    ''' not receive TWS.
    ''' </summary>
    Public Sub Place_SupportReaction(iStage As Integer, ByRef Face As SoilReinforcement.Support, Spacing As Double, Reaction As Double, WallStartProgress As Integer, TotalFEM_Needed As Integer, ByRef CreateReport As Boolean, ByRef Report As FormulaFormatting.FractionBuilder, MultiStageTotalSlope_DY1 As Double, ByRef TWS As WallAnalysis.RetainingWall, ByRef ProjectInfo As ProjectInfoHelper.ProjectInfo2)
        Dim QT As Double = Reaction

        If TWS.WallIsInclined AndAlso TWS.WallIsInclined Then
            QT *= 1 / Math.Cos(GeometryHelpers.ToRadians(TWS.BetaWall))
        End If

        Place_SupportReaction_BASE(iStage, Face, Spacing, QT, WallStartProgress, TotalFEM_Needed, CreateReport, Report, MultiStageTotalSlope_DY1, ProjectInfo)
    End Sub

End Module
