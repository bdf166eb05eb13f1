Imports System.Math

Partial Module SlopeStability
#Region "Paratie_Analysis"

    ''' <summary>
    ''' Derives one factor per soil layer from the elevation–inclination table in myLEMiSeismicLoads
    ''' and uses it to rescale column index of several arrays in place. For each layer, the
    ''' elevation span is clipped to the active wall range and the table is read at chosen
    ''' elevations through GeometryHelpers.Find_VALatX. A factor of -1 marks a layer with no usable
    ''' value. Layers are indexed from 1 to Nlayers.
    ''' </summary>
    Public Sub Paratie_AdjustUphill_For3D(ByRef index As Integer, ByVal WorkSoilProfile As BoringHelpers.Boring, ByRef WorkSM As List(Of EarthPressure.SoilLayer2), ByRef Wtemp As StageListHelpers.StageSettings, ByRef actStage As WallAnalysis.WallSolver, ByRef actPhase As Integer, ByRef clsTXT As ProjectInfoHelper.ProjectInfo2,
                                   ByRef WRKGEOL As SummaryTableBuilder.DesignSection, ByRef KL_Betas As Double(,), ByRef LiquefiedK0 As Boolean(), ByRef Beams As Double(,), ByRef Zq As Double(,), ByRef ESoE As Double(,), ByRef User_Q_Backfill As String(,),
                                   ByRef Req_S_Backfill As String(,), ByRef Req_dH_Backfill As String(,), ByRef eqvb_Backfill As String(,), ByRef eqvh_Backfill As String(,), ByRef Req_d_Backfill As String(,), ByRef Total_Stages As Integer, ByRef Total_Phases As Integer, ByRef shanlineExists As Boolean,
                                   ByRef Req_Qbackfill As Double(,), ByRef bsSeism_Backfill As Double(,), ByRef bsWater_Backfill As Double(,), ByRef bsLoad_Backfill As Double(,), ByRef SoilChange_Backfill As String, ByRef Kv0_Backfill As String, ByRef iPH As FormulaFormatting.FractionBuilder, ByRef myLEMiSeismicLoads As WallAnalysis2.ArchingRatios)
        ' The reference top is the first right-surface point. When there are no phases, the last
        ' left-surface point is used instead.
        Dim WTop As Double = Wtemp.RightSurface(0).Y
        If Total_Phases <= 0 Then
            WTop = Wtemp.LeftSurface(Wtemp.LeftSurface.GetUpperBound(0)).Y
        End If
        Dim Nlayers_FS As Integer = WorkSoilProfile.Nlayers
        ' Sized Nlayers+1 so that layers use indices 1 to Nlayers. Slot 0 of fos_ini is set to -1
        ' and is never read by the scaling loop.
        Dim MAX_SIG_ini(Nlayers_FS) As Double
        Dim fos_ini(Nlayers_FS) As Double
        Dim i As Integer
        Dim j As Integer
        Dim iYw, iYr As Double
        ' This is the upper clip for every layer span: the lower of the active wall top and the
        ' reference surface.
        Dim WTop_max As Double = Min(Wtemp.WallTopActive, WTop)
        Dim IntEL As Integer = myLEMiSeismicLoads.Elevations.GetUpperBound(0)
        Dim Yi(IntEL) As Double
        Dim Xi(IntEL) As Double
        Dim temp_K As Double
        For i = 0 To IntEL
            Xi(i) = myLEMiSeismicLoads.Elevations(i)
            Yi(i) = myLEMiSeismicLoads.Inclinations(i)
        Next
        ' Both arrays are reversed together, so each elevation stays paired with its inclination
        ' while the lookup sees them in the opposite order to the source.
        Array.Reverse(Yi)
        Array.Reverse(Xi)
        fos_ini(0) = -1
        Dim e_indx As Integer
        Dim sum_fos As Double
        Dim n_fos As Integer
        If WorkSoilProfile.Nlayers = 1 Then
            ' A single layer takes the midpoint between WTop_max and the active wall bottom. For
            ' example, top 10 and bottom -6 give 2.
            MAX_SIG_ini(1) = 0.5 * (Min(Wtemp.WallTopActive, WTop) + Wtemp.WallBottomActive)
            e_indx = 0
            ' e_indx is reset to 0 before each lookup. A successful lookup is clamped to at least
            ' 0, and a failed one stores -1. A clamped 0 is also skipped later, because scaling
            ' needs a factor above 0.
            If GeometryHelpers.Find_VALatX(Xi, Yi, MAX_SIG_ini(1), temp_K, e_indx) Then
                fos_ini(1) = Max(temp_K, 0)
            Else
                fos_ini(1) = -1
            End If
        Else
            'caso multi-stratificato
            For j = 1 To WorkSoilProfile.Nlayers - 1
                ' Layer j spans from its own EL down to the next layer's EL, with both ends
                ' clipped into [WallBottomActive, WTop_max]. For example, EL 5, next EL 2,
                ' WTop_max 4 and bottom 0 give iYw 4, iYr 2 and a midpoint of 3.
                iYw = WorkSoilProfile.Layers(j).EL
                iYw = Min(iYw, WTop_max)
                iYw = Max(iYw, Wtemp.WallBottomActive)
                iYr = Min(WorkSoilProfile.Layers(j + 1).EL, WTop_max)
                iYr = Max(iYr, Wtemp.WallBottomActive)
                ' A layer wholly above or below the active wall collapses to zero thickness here
                ' and gets -1, so it is not scaled.
                If iYw > iYr Then
                    MAX_SIG_ini(j) = 0.5 * (iYw + iYr)
                    e_indx = 0
                    If GeometryHelpers.Find_VALatX(Xi, Yi, MAX_SIG_ini(j), temp_K, e_indx) Then
                        fos_ini(j) = Max(temp_K, 0)
                    Else
                        fos_ini(j) = -1
                    End If
                Else
                    MAX_SIG_ini(j) = iYw
                    fos_ini(j) = -1
                End If
            Next
            ' The last layer has no layer below it, so it extends down to the active wall bottom.
            j = Nlayers_FS
            iYw = WorkSoilProfile.Layers(j).EL
            iYw = Min(iYw, WTop_max)
            iYw = Max(iYw, Wtemp.WallBottomActive)
            iYr = Wtemp.WallBottomActive
            If iYw > iYr Then
                MAX_SIG_ini(j) = 0.5 * (iYw + iYr)
                ' For the last layer, three samples are taken: the top in slot 0, the midpoint in
                ' slot 1 and the bottom in slot 2.
                Dim fos_3(2) As Double
                e_indx = 0
                If GeometryHelpers.Find_VALatX(Xi, Yi, iYw, temp_K, e_indx) Then
                    fos_3(0) = Max(temp_K, 0)
                Else
                    fos_3(0) = -1
                End If
                e_indx = 0
                If GeometryHelpers.Find_VALatX(Xi, Yi, iYr, temp_K, e_indx) Then
                    fos_3(2) = Max(temp_K, 0)
                Else
                    fos_3(2) = -1
                End If
                e_indx = 0
                If GeometryHelpers.Find_VALatX(Xi, Yi, MAX_SIG_ini(j), temp_K, e_indx) Then
                    fos_3(1) = Max(temp_K, 0)
                Else
                    fos_3(1) = -1
                End If
                ' Only positive samples are averaged. For example, 0.8, -1 and 1.2 give
                ' (0.8+1.2)/2 = 1.0. sum_fos and n_fos start at 0 and are used only in this
                ' branch.
                For k3 As Integer = 0 To 2
                    If fos_3(k3) > 0 Then
                        sum_fos += fos_3(k3)
                        n_fos += 1
                    End If
                Next
                ' A sum above 0 means at least one sample was counted, so n_fos is never 0 in the
                ' division.
                If sum_fos > 0 Then
                    fos_ini(j) = sum_fos / n_fos
                Else
                    fos_ini(j) = -1
                End If
            Else
                MAX_SIG_ini(j) = iYw
                fos_ini(j) = -1
            End If
        End If

        ' Each layer with a factor f above 0 is rescaled in column index. KL_Betas is multiplied
        ' by √f; ESoE, bsSeism_Backfill and bsLoad_Backfill by f; and Beams, Zq, Req_Qbackfill and
        ' bsWater_Backfill by 1/f. With f = 4, KL_Betas doubles, ESoE quadruples and Beams drops
        ' to a quarter. Each array needs at least Nlayers rows.
        For j = 1 To Nlayers_FS
            If fos_ini(j) > 0 Then
                KL_Betas(j, index) *= Sqrt(fos_ini(j))
                Beams(j, index) *= (1 / fos_ini(j))
                Zq(j, index) *= (1 / fos_ini(j))
                ESoE(j, index) *= fos_ini(j)
                Req_Qbackfill(j, index) *= (1 / fos_ini(j))
                bsSeism_Backfill(j, index) *= fos_ini(j)
                bsWater_Backfill(j, index) *= (1 / fos_ini(j))
                bsLoad_Backfill(j, index) *= fos_ini(j)
            End If
        Next
    End Sub


    ''' <summary>
    ''' Returns the highest of ThL and, for each stage, the last left-surface Y and the first
    ''' right-surface Y. An empty list returns ThL. Any exception is swallowed, and the maximum
    ''' reached so far is returned.
    ''' </summary>
    Public Function PAR_GetTopSurfaceEL(ByRef landside As List(Of StageListHelpers.StageSettings), ByRef ThL As Double) As Double
        Dim i, e As Integer
        PAR_GetTopSurfaceEL = ThL
        Try
            For i = 0 To landside.Count - 1
                e = landside(i).LeftSurface.GetUpperBound(0)
                PAR_GetTopSurfaceEL = Max(PAR_GetTopSurfaceEL, landside(i).LeftSurface(e).Y)
                PAR_GetTopSurfaceEL = Max(PAR_GetTopSurfaceEL, landside(i).RightSurface(0).Y)
            Next
        Catch ex As Exception
        End Try

    End Function
    ''' <summary>
    ''' For every soil zone, builds soil-change commands at two x positions of stage 0 of the given
    ''' wall. The first is the value from GetSurfaceELleftX, with sign -1; the second is the first
    ''' right-surface point, with sign +1. Results are appended per zone, left side first.
    ''' </summary>
    Public Function PAR_GenSoilChangesZoneCommandsForWall(ByRef ActiveConstructionPhase As BoringHelpers.Boring,
                                                  ByRef WRKGEOL As SummaryTableBuilder.DesignSection,
                                                  ByRef index As Integer, ByRef landside As List(Of EarthPressure.SoilLayer2)) As List(Of AnalysisOptions)
        Dim myECSz As New List(Of AnalysisOptions)
        Dim sx2D As Double = WRKGEOL.Walls(index).Stages(0).GetSurfaceELleftX
        Dim dx2D As Double = WRKGEOL.Walls(index).Stages(0).RightSurface(0).X
        ' This value is passed on and used as an inclusive upper stage index.
        Dim MaxSTnum As Integer = WRKGEOL.GetNumberOfStages
        For Each cSz As SoilModel.SoilZone In WRKGEOL.SoilZones
            Dim myECSz1, myECSz2 As List(Of AnalysisOptions)
            myECSz1 = PAR_GenSoilChangeZoneCommands(ActiveConstructionPhase, cSz, sx2D, landside, MaxSTnum, WRKGEOL.ProjectInfo.Bottom, -1)
            myECSz2 = PAR_GenSoilChangeZoneCommands(ActiveConstructionPhase, cSz, dx2D, landside, MaxSTnum, WRKGEOL.ProjectInfo.Bottom, 1)
            myECSz.AddRange(myECSz1)
            myECSz.AddRange(myECSz2)
        Next
        Return myECSz
    End Function

    ''' <summary>
    ''' Emits an AnalysisOptions for each stage at which the zone switches the soil away from the
    ''' current soil of a construction layer. Layers are walked from 1 to Layers.Count-1. Because
    ''' IsIntersected depends only on X0, either every layer is processed or none is.
    ''' </summary>
    Public Function PAR_GenSoilChangeZoneCommands(ByRef ActiveConstructionPhase As BoringHelpers.Boring, ByRef cv As SoilModel.SoilZone, ByRef X0 As Double,
                                                  ByRef landside As List(Of EarthPressure.SoilLayer2),
                                                  ByRef MaxStageNumber As Integer,
                                              ByRef MyWrongDepth As Double, ByRef SignForEndXdomain As Integer) As List(Of AnalysisOptions)

        Dim myECSz As New List(Of AnalysisOptions)
        Dim i, ie, loSPid, loSPid0 As Integer
        ie = ActiveConstructionPhase.Layers.Count - 1
        For i = 1 To ie
            If i = ie Then
                ActiveConstructionPhase.EL(i)
            Else
                ActiveConstructionPhase.EL(i)
                ActiveConstructionPhase.EL(i + 1)
            End If
            If cv.IsIntersected(X0) Then
                loSPid = ActiveConstructionPhase.Layers(i).SoilTypeIndex
                loSPid0 = loSPid
                ' Stages run from 0 to MaxStageNumber inclusive. Inactive stages are skipped
                ' without changing the current soil.
                For j As Integer = 0 To MaxStageNumber
                    If cv.GetActiveState(j) Then
                        Dim tmpz_C0 As Double = 1
                        Dim tempz_id As Integer = cv.GetSoilIndexAtStage(j, tmpz_C0)
                        If tempz_id <> loSPid Then
                            Dim mySC As New AnalysisOptions()
                            With mySC
                                .Mode = SignForEndXdomain
                                ' The zone name must convert to an integer, or CInt throws.
                                .Iterations = CInt(cv.Name)
                                ' The ratio is always taken against the layer's original soil
                                ' loSPid0, not the previous stage's soil. For example, original E
                                ' 20000 and zone E 50000 give 2.5. A zero original modulus yields
                                ' an infinite or NaN Double rather than an exception.
                                .Tolerance = landside(tempz_id).ElasticModulus / landside(loSPid0).ElasticModulus
                                .Kz = landside(tempz_id).ShearStiffnessZ
                                .Flags = tempz_id
                                .Factor = landside(tempz_id).ElasticModulus
                                ' Updating the current soil stops later stages with the same zone
                                ' soil from emitting again. A later switch to a different soil
                                ' emits a new command.
                                loSPid = tempz_id
                                myECSz.Add(mySC)
                            End With
                        End If
                    End If
                Next
            End If
        Next
        Return myECSz
    End Function

    ''' <summary>
    ''' Rebuilds both arrays with indices 0 to Nlayers and fills indices 1 to Nlayers from the soil
    ''' table entry selected by each layer's SoilTypeIndex. Index 0 stays 0.
    ''' </summary>
    Public Sub PAR_GenerateEbase(ByRef ConstructionPhase_active As BoringHelpers.Boring, ByRef Landside As List(Of EarthPressure.SoilLayer2), ByRef Eact() As Double, ByRef Kzact() As Double)
        ReDim Eact(0 To ConstructionPhase_active.Nlayers)
        ReDim Kzact(0 To ConstructionPhase_active.Nlayers)
        For i As Integer = 1 To ConstructionPhase_active.Nlayers
            Eact(i) = Landside(ConstructionPhase_active.Layers(i).SoilTypeIndex).ElasticModulus
            Kzact(i) = Landside(ConstructionPhase_active.Layers(i).SoilTypeIndex).ShearStiffnessZ
        Next
    End Sub
    Public Function AdjustPoissonRatioAxisym() As Double
    End Function
    ''' <summary>
    ''' Returns True when the effective axisymmetric thickness is 0 or less, computed with the 1-D
    ''' beam reduction and bStage.L. txt is filled with the description as a side effect, while the
    ''' returned modulus is discarded.
    ''' </summary>
    Public Function WallTypeNotApplicableForAxisym(ByRef currentWall As WallDesign.Wall, ByRef txt As String, ByRef bStage As WallAnalysis.RetainingWall, ByRef clsTXT As ProjectInfoHelper.ProjectInfo2) As Boolean
        WallTypeNotApplicableForAxisym = False
        Dim Es As Double
        Dim Aw As Double = ReturnEffectiveWallAxisymThick(currentWall, Es, True, bStage.L, txt, bStage, clsTXT)
        If Aw <= 0 Then
            Return True
        End If
    End Function
    ''' <summary>
    ''' Returns an equivalent wall thickness for axisymmetric analysis according to wall type, sets
    ''' Es to the matching modulus and builds a description in txt. Unlisted wall types leave the
    ''' result at 0 with no type text. Type 6 leaves Es as passed in.
    ''' </summary>
    Public Function ReturnEffectiveWallAxisymThick(ByRef currentWall As WallDesign.Wall, ByRef Es As Double, ByVal beam1D As Boolean, ByRef L As Double, ByRef txt As String, ByRef bStage As WallAnalysis.RetainingWall, ByRef clsTXT As ProjectInfoHelper.ProjectInfo2) As Double
        ReturnEffectiveWallAxisymThick = 0
        Select Case currentWall.WallType
            Case 1
                ReturnEffectiveWallAxisymThick = Min(currentWall.Sheet.Tf, currentWall.Sheet.Tw) * clsTXT.Span
                Es = currentWall.Esteel
                txt = "" & ReturnEffectiveWallAxisymThick & clsTXT.Panel
            Case 2
                If currentWall.Width * 2 > currentWall.S Then
                    Dim W As Double = currentWall.Width
                    ' W·sin(acos(S/2W)) equals √(W² − (S/2)²), and the guard 2W > S keeps the acos
                    ' argument below 1. For example, W 0.5 and S 0.8 give Alpha = acos(0.8), sin
                    ' 0.6 and a thickness of 0.3.
                    Dim Alpha As Double = Acos(0.5 * currentWall.S / W)
                    ReturnEffectiveWallAxisymThick = 0.5 * W * Sin(Alpha) * 2
                    txt = "r = " & Round(W, 3) & "; Interaxis " & Round(Alpha * 180 / PI, 3) & " °; Effective diameter = " & Round(ReturnEffectiveWallAxisymThick, 5) & clsTXT.Panel
                Else
                    txt = "NOT APPLICABLE FOR AXISYMMETRICAL ANALYSIS!"
                End If
                Es = currentWall.Econc
            Case 3
                If currentWall.Width > currentWall.S Then
                    Dim W As Double = currentWall.Width
                    Dim S As Double = currentWall.S
                    Dim Winternal As Double

                    ' Reached only when W > S. For example, W 1.0 and S 0.6 give 0.8. Otherwise
                    ' the thickness stays 0 and this type adds no text.
                    Winternal = Math.Sqrt(W ^ 2 - S ^ 2)
                    ReturnEffectiveWallAxisymThick = Winternal
                    txt = "Effective diameter = " & Round(ReturnEffectiveWallAxisymThick, 5) & clsTXT.Panel
                End If
                Es = currentWall.Econc
            Case 4
                ReturnEffectiveWallAxisymThick = currentWall.Diaphragm(0).Height * clsTXT.Span
                txt = "" & Round(ReturnEffectiveWallAxisymThick, 5) & clsTXT.Panel
                Es = currentWall.Econc
            Case 5
                ReturnEffectiveWallAxisymThick = currentWall.Width
                txt = "" & Round(ReturnEffectiveWallAxisymThick, 5) & clsTXT.Panel
                Es = currentWall.Econc
            Case 6
                ReturnEffectiveWallAxisymThick = currentWall.UserBeams(0).Thickness
                txt = "" & Round(ReturnEffectiveWallAxisymThick, 5) & clsTXT.Panel
            Case 12
                ' The effective area is scaled by percent, span and scale. For example, area 100
                ' at 60% gives 60·Span/Scale.
                ReturnEffectiveWallAxisymThick = currentWall.CorrugatedSheet.Area * currentWall.CorrugatedSheet.PercentEffective / 100 * clsTXT.Span / clsTXT.Scale
                Es = currentWall.CorrugatedSheet.ElasticModulus
                txt = "" & ReturnEffectiveWallAxisymThick & clsTXT.Panel
        End Select
        ' The separator and line break are added only when some description was produced.
        If txt <> "" Then
            txt = txt & "; " & vbCrLf
        End If
        ' The reduction applies only for a 1-D beam and for wall types other than 1 and 12. The
        ' subtracted amount is L·Anchorage.Elevation/100, raised to at least
        ' Anchorage.Pressure·Span. For example, L 10 and Elevation 5 give 0.5, or 0.8 if
        ' Pressure·Span is 0.8. This can take the result to 0 or below.
        If beam1D = True And (currentWall.WallType = 1) = False And (currentWall.WallType = 12) = False Then
            Dim Residual_Rigidity As Double = L * bStage.Anchorage.Elevation / 100
            Residual_Rigidity = Max(Residual_Rigidity, bStage.Anchorage.Pressure * clsTXT.Span)
            txt = txt & "Note: For Walltype : Sheet Pile & Corrugated Sheet-Pile, the effective width not only depends on the steel web Properties(Tw,Tf)," & vbCrLf &
                "but also a conventional Rigidity is taken into account for check uniqueness of the local equilibrium." & vbCrLf &
                "A 1-D beam is, in actual fact, not comparable neither in the horizontal nor the vertical direction with the global equilibrium along the remaining part of the retained domain." & vbCrLf &
                "(in this case a 2D modified empirical formula has been used to calculate the reduced thick) for: " & bStage.Anchorage.Pressure & clsTXT.Finish &
                "." & vbCrLf & "Residual Rigidity input (% of BEAM's PLAN MAJOR Section Modulus in axisimmetric condition): " & Round(bStage.Anchorage.Elevation, 5) & " " & Round(L, 3) & clsTXT.Panel & "; " & vbCrLf
            ReturnEffectiveWallAxisymThick -= Residual_Rigidity
        End If
    End Function
    ''' <summary>
    ''' Splits the RT wall at its distinct node levels at or above rt.NodeY(0) into beam segments.
    ''' Each segment uses the wall width averaged just outside its two ends, and the function
    ''' returns the concatenated PAR_GEN_BEAM text.
    ''' </summary>
    Public Function PAR_GENERATE_RTWall(ByRef Wtemp As WallDesign.Wall, ByRef myWaterProfile As String, ByVal myY As Double, ByVal cmdSLwlines As String, ByVal L As Integer, ByRef rt As WallStressCalculator.WallData) As String
        Dim i As Integer
        Dim y_base, y_top As Double
        Dim QwTotal As Double
        Dim cmdPe_El, cmdLdbeams As String
        Dim cmdBeam As String
        Dim strCheck As String = ""
        Dim myCmdSL As String
        Dim wPasY_coordinates2 As Double() = Nothing
        GeometryHelpers.Array_Copy(rt.NodeY, wPasY_coordinates2, -1)
        GeometryHelpers.Array_Sort(wPasY_coordinates2, True)
        Dim myY0 As Double = rt.NodeY(0)
        ' Walking backwards keeps the indices of unvisited entries valid while items are removed.
        For i = wPasY_coordinates2.GetUpperBound(0) To 0 Step -1
            If wPasY_coordinates2(i) < myY0 Then
                GeometryHelpers.Array_RemoveItem(wPasY_coordinates2, i)
            End If
        Next
        GeometryHelpers.Array_removeDuplicate(wPasY_coordinates2)
        Dim ie As Integer = wPasY_coordinates2.GetUpperBound(0)
        cmdPe_El = ""
        cmdLdbeams = ""
        myCmdSL = myWaterProfile
        Dim myVa As Double, myVb As Double, myVc As Double, myVd As Double
        ' At least two distinct levels are needed. Each consecutive pair makes one segment, named
        ' with " M" and its index.
        For i = 0 To (ie - 1) Step 1
            y_base = wPasY_coordinates2(i)
            y_top = wPasY_coordinates2(i + 1)
            ' The ±0.001 offsets sample the X limits just beyond each end. QwTotal is the mean of
            ' the two widths, so 2.0 and 1.6 give 1.8.
            Call WallStressCalculator.Find_RT_Xlimits_AtEL(rt, y_base - 0.001, myVa, myVb)
            Call WallStressCalculator.Find_RT_Xlimits_AtEL(rt, y_top + 0.001, myVc, myVd)
            QwTotal = 0.5 * (myVb - myVa + (myVd - myVc))
            cmdBeam = PAR_GEN_BEAM(cmdSLwlines & " M" & i, cmdSLwlines, y_top, y_base, myCmdSL, QwTotal, cmdPe_El, cmdLdbeams, False)
            strCheck &= cmdBeam
        Next
        ' The result is assigned only when some segment produced text.
        If strCheck <> "" Then
            PAR_GENERATE_RTWall = strCheck
        End If
    End Function
    ''' <summary>
    ''' With L0 fixed at 1000 and La at 10000, mychk_a and mychk_b both stay 1 and tmpA equals L0,
    ''' so the zero checks never change the output. The string joins these values with clsTXT texts,
    ''' CLAname, mychk2 and myRTa.
    ''' </summary>
    Public Function PAR_GEN_CELA_RTbaseROT(ByVal CLAname As String, ByVal mychk2 As String, ByRef clsTXT As ProjectInfoHelper.ProjectInfo2, ByRef myRTa As Double) As String
        PAR_GEN_CELA_RTbaseROT = ""
        Dim L0 As Double = 1000
        Dim La As Double = 10000
        Dim mychk_a As Double = 1
        Dim mychk_b As Double = 1
        If La = 0 Then
            mychk_a = 0
        End If
        If L0 = 0 Then
            mychk_b = 0
        End If
        If L0 = 0 And La = 0 Then
            mychk_b = 1
        End If
        Dim tmpA As Double = L0
        If (mychk_b = 0) = False Or Round(Abs(mychk_b), 3) < 1 Then
            tmpA = L0 * Abs(mychk_b)
        End If
        PAR_GEN_CELA_RTbaseROT = ""
        PAR_GEN_CELA_RTbaseROT = PAR_GEN_CELA_RTbaseROT & "" & L0 & "" & clsTXT.Material & "" & clsTXT.Finish & "" & L0 & "" & Round(Abs(mychk_b), 3) & "" & Round(tmpA, 5) & "" & clsTXT.Material & "" & clsTXT.Panel & ""
        Dim strCheck As String = ""
        PAR_GEN_CELA_RTbaseROT = PAR_GEN_CELA_RTbaseROT & "" & CLAname & "" & mychk2 & "" & myRTa & "" & tmpA & "" & La & "" & mychk_a & "" & mychk_b & strCheck & ""
    End Function
    ''' <summary>
    ''' Turns on conventional analysis only when springs are used, conventional analysis is still
    ''' off, and the required-check finds a reason.
    ''' </summary>
    Public Sub PAR_EnableLEMiRequired(ByRef WRKGEOL As SummaryTableBuilder.DesignSection)
        If WRKGEOL.UseSprings = True And WRKGEOL.UseConventional = False Then
            If PAR_LimitEquilibriumAnalysisRequired(WRKGEOL) Then
                WRKGEOL.UseConventional = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True when any wall uses an RT wall, or any stage has ak, at or ConsiderArching in
    ''' its factor set. The first match returns at once.
    ''' </summary>
    Public Function PAR_LimitEquilibriumAnalysisRequired(ByRef WRKGEOL As SummaryTableBuilder.DesignSection) As Boolean
        PAR_LimitEquilibriumAnalysisRequired = False
        Dim i As Integer
        For i = 0 To WRKGEOL.Walls.Count - 1
            If WRKGEOL.Walls(i).MyWall.UseRT_Wall Then
                Return True
            End If
        Next
        ' These loops run to GetNumberOfWalls and GetNumberOfStages inclusive, so both must return
        ' last valid indices, and every wall must have that many stages.
        For myG As Integer = 0 To WRKGEOL.GetNumberOfWalls
            For i = 0 To WRKGEOL.GetNumberOfStages
                If WRKGEOL.Walls(myG).Stages(i).ak Or WRKGEOL.Walls(myG).Stages(i).at Then
                    Return True
                End If
                If WRKGEOL.Walls(myG).Stages(i).FactorSet.ConsiderArching Then
                    Return True
                End If
            Next
        Next
    End Function

#End Region
End Module
