' Computes the lateral and vertical soil pressures that line loads induce on a retaining wall.
' Calculate_LineSurchargeOnlyHorizontalBase takes one line load, derives its offset, cut elevation
' and depth data, evaluates SH_LineLoad at every solver node, and adds the factored results into
' the solver's per-stage surcharge arrays while writing report and log text.
' Calculate_SZ_LineLoads_AtPoint and Calculate_SH_LineLoads_AtPoint instead sum factored
' contributions from a whole list of loads at a single point and return the total. SH_LineLoad is
' the shared kernel: it chooses a closed-form expression for the vertical component from the
' elasticity equation case and then adds a horizontal-component term.
Partial Module SoilSpringSetup
    Public Sub Calculate_LineSurchargeOnlyHorizontalBase(ByVal StageIndex As Integer, _
                                                         ByRef Solver As WallAnalysis.WallSolver, _
                                                         ByVal StageData As StageListHelpers.StageSettings, _
                                                         ByVal WallNumber As Integer, _
                                                         ByRef Design As SummaryTableBuilder.DesignSection, _
                                                         ByRef SoilCodes As SoilCodeDefaults.SoilCodeSet, _
                                                         ByRef LoadCaseIndex As Integer, _
                                                         ByRef AddText As String, _
                                                         ByRef phase As Integer, _
                                                         ByRef Calculate_K0_Surface As Boolean, _
                                                         ByRef q_val As Double, _
                                                         ByRef IsSupported As Boolean, _
                                                         ByRef Report As FormulaFormatting.FractionBuilder, _
                                                         ByRef OutputMode As Integer, _
                                                         ByRef BoringData As BoringHelpers.Boring, _
                                                         ByRef SoilLayers As List(Of EarthPressure.SoilLayer2), _
                                                         ByRef RetainingWallData As WallAnalysis.RetainingWall, _
                                                         ByRef Wall As WallDesign.Wall, _
                                                         ByRef lineload As LineLoads.LineLoad, _
                                                         ByRef LineLoadNumber As Integer, _
                                                         ByVal GlobalLoadFactor As Double, _
                                                         Optional ByRef Writer As FileUtilities.LogFile = Nothing, _
                                                         Optional ByRef Project As CountryLookup.ProjectModel = Nothing)

        ' These locals are declared without initial values. When the load is inactive, off this
        ' wall or on the wall, they keep their language defaults, and the OutputMode report block
        ' further down still prints them.
        Dim section_length, pa_nqu_Y, x_intern, Pxq, K0_val_max_local As Double
        Dim Is_Surface_local As Boolean
        Dim K0_Surface_y_max_local, y_K0_surface_used As Double
        Dim Pz_LS_max_loc_using_num As Integer
        Dim Pz_LS_max_loc As Double
        Dim Pz_LS_max_loc_Pz As Boolean
        Dim Using_num, Using_nqu_local As Integer
        Dim y_prime_local, Pxq_Local_end, Pz_local_v As Double

        ' alpha_local is given a start value here, but the node loop replaces it with PressureAu
        ' or PressureAv before each SH_LineLoad call.
        Dim alpha_local As Double = BinaryResources.GetDouble(1)
        Dim boundary As Double = BinaryResources.GetDouble(9)

        ' This is the height of the last left-surface point above the active wall bottom. It
        ' becomes the influence height for loads on the left side. The next line takes the first
        ' right-surface point for loads on the right side.
        Dim y_K0_surface_max As Double = StageData.LeftSurface(StageData.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y - StageData.WallBottomActive
        Dim y_K0_surface_min As Double = StageData.RightSurface(BinaryResources.GetInt(1)).Y - StageData.WallBottomActive
        ' Heights at or below the threshold resource are replaced by the fallback resource value.
        ' SH_LineLoad applies the same clamp to MaxInfluenceLevel before dividing by it.
        If y_K0_surface_max <= BinaryResources.GetDouble(8) Then y_K0_surface_max = BinaryResources.GetDouble(9)
        If y_K0_surface_min <= BinaryResources.GetDouble(8) Then y_K0_surface_min = BinaryResources.GetDouble(9)

        Dim str_holder As String
        ' preText is put in front of every message sent to Writer, so each log line from this
        ' method carries the same prefix.
        Dim preText As String = TextDecoder.Decode("", 58491)
        ' boundary is reset to the fallback value. If the load is never processed, the report
        ' block compares against this value and skips the factored-result line.
        boundary = BinaryResources.GetDouble(9)

        ' Only loads active in this stage and present at a location where this wall number is
        ' listed contribute anything.
        If lineload.IsActive(StageIndex) Then
            If Design.ListOfWallsAtX(lineload.XPosition, BinaryResources.GetInt(1)).Contains(WallNumber) Then

                str_holder = ""
                ' LoadFactor_LineLoad returns the factor for this load. It also fills str_holder
                ' with its explanation text, which is appended to AddText so the caller sees every
                ' load's reasoning in one string.
                boundary = FootingLoadFactors.LoadFactor_LineLoad(StageIndex, lineload, LineLoadNumber, Design, StageData, SoilCodes, LoadCaseIndex, str_holder, phase, Calculate_K0_Surface, q_val, preText)
                AddText = String.Concat(AddText, str_holder)
                If Not Writer Is Nothing Then
                    Writer.WriteMSG(String.Concat(preText, str_holder))
                End If

                If Not Writer Is Nothing Then
                    Writer.WriteMSG(String.Concat(preText, TextDecoder.Decode("", 60290), CStr(boundary)))
                End If
                ' Adds a report line with the load number, name, stage index and the factor
                ' rounded to the resource number of decimals.
                Report.Add_SimpleText(TextDecoder.Decode(" ", 57654) & LineLoadNumber & TextDecoder.Decode(" ", 57348) & lineload.name & _
                                      TextDecoder.Decode(") ", 60805) & StageIndex & TextDecoder.Decode(") = ", 60908) & _
                                      Math.Round(boundary, BinaryResources.GetInt(2)))

                ' Loads flagged as on the wall are skipped here. Only off-wall loads are
                ' distributed over the solver nodes by this method.
                If Not lineload.IsOnWall Then

                    Dim ConstPhi_z_max_loc As Integer

                    ' For a load at or left of RES.x, the horizontal offset is measured from
                    ' RES.x. The cut elevation is the last left-surface point, and the left-side
                    ' influence height is used.
                    If lineload.XPosition <= Solver.RES.x Then
                        section_length = Solver.RES.x - lineload.XPosition

                        Using_nqu_local = StageData.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))

                        pa_nqu_Y = StageData.LeftSurface(Using_nqu_local).Y
                        x_intern = BinaryResources.GetDouble(9)
                        y_K0_surface_used = y_K0_surface_max
                    ElseIf lineload.XPosition >= RetainingWallData.X + RetainingWallData.WallWidth() Then

                        section_length = lineload.XPosition - (RetainingWallData.X + RetainingWallData.WallWidth())

                        Using_nqu_local = BinaryResources.GetInt(1)
                        pa_nqu_Y = StageData.RightSurface(BinaryResources.GetInt(1)).Y
                        x_intern = BinaryResources.GetDouble(3)
                        y_K0_surface_used = y_K0_surface_min
                    End If

                    ' Pxq is this stage's horizontal load value. It is passed to SH_LineLoad as
                    ' its Px argument, so the horizontal term is added whenever Pxq differs from
                    ' the threshold resource.
                    Pxq = lineload.PxLoads(StageIndex)

                    K0_val_max_local = BinaryResources.GetDouble(8)
                    ' ConstPhi_z_max_loc carries the load's own elasticity equation into
                    ' SH_LineLoad unless the OutputMode override below replaces it.
                    ConstPhi_z_max_loc = lineload.ElasticityEquation

                    Dim SkipLineLoad As Boolean
                    ' One OutputMode value forces a fixed equation case. In the other higher
                    ' modes, a load whose Pxq equals the threshold resource is skipped entirely.
                    ' The And here is not short-circuit, so both comparisons are always evaluated.
                    If OutputMode = BinaryResources.GetInt(19) Then
                        ConstPhi_z_max_loc = BinaryResources.GetInt(15)
                    Else
                        If OutputMode > BinaryResources.GetInt(1) Then
                            K0_val_max_local = BinaryResources.GetDouble(8)
                        End If
                        SkipLineLoad = OutputMode > BinaryResources.GetInt(1) And Pxq = BinaryResources.GetDouble(8)
                    End If

                    If Not SkipLineLoad Then
                        Is_Surface_local = lineload.IsSurface
                        K0_Surface_y_max_local = BinaryResources.GetDouble(8)
                        ' For a buried load, K0_Surface_y_max_local is the ground-surface
                        ' elevation at the load's x minus the load's elevation, which is the
                        ' load's depth below ground. For surface loads it stays at the threshold
                        ' resource.
                        If Not lineload.IsSurface Then
                            K0_Surface_y_max_local = SurfaceCalculations.Y_SurfaceGeneral(StageIndex, lineload.XPosition, Design, Project) - lineload.ZPositions(StageIndex)
                        End If

                        ' For a load with CutOffAboveElevation, the surface flag is overridden.
                        ' The influence height is limited to the load's height above the wall
                        ' bottom, but never below the fallback. Example: an influence height of 8
                        ' and a load 5 above the wall bottom gives 5.
                        If lineload.CutOffAboveElevation Then
                            Is_Surface_local = CBool(BinaryResources.GetInt(0))
                            y_K0_surface_used = Math.Min(y_K0_surface_used, lineload.ZPositions(StageIndex) - StageData.WallBottomActive)
                            y_K0_surface_used = Math.Max(y_K0_surface_used, BinaryResources.GetDouble(9))

                            K0_Surface_y_max_local = Math.Min(K0_Surface_y_max_local, lineload.ZPositions(StageIndex))
                        End If

                        ' Pz_LS_max_loc tracks the largest absolute node contribution, so the
                        ' report can later re-derive the value at that node.
                        Pz_LS_max_loc = BinaryResources.GetDouble(8)
                        Dim Using_section As Integer = Solver.NodeCount()
                        For Using_num = BinaryResources.GetInt(1) To Using_section
                            ' Only nodes at or below the cut elevation pa_nqu_Y receive surcharge.
                            ' Nodes above the retained surface are left unchanged.
                            If Solver.RES.EL(Using_num) <= pa_nqu_Y Then

                                ' y_prime_local is the vertical distance from the node up to the
                                ' load. Deeper nodes give larger values.
                                y_prime_local = lineload.ZPositions(StageIndex) - Solver.RES.EL(Using_num)

                                ' The two SH_LineLoad evaluations differ only in alpha, taken from
                                ' PressureAu and then PressureAv. Each result is floored at the
                                ' threshold resource and then scaled by x_intern and the load
                                ' factor.
                                alpha_local = Solver.PressureAu(Using_num)
                                Pxq_Local_end = x_intern * Math.Max(SH_LineLoad( _
                                                                     Pxq, K0_val_max_local, alpha_local, y_prime_local, section_length, _
                                                                     Is_Surface_local, K0_Surface_y_max_local, y_K0_surface_used, IsSupported, _
                                                                     ConstPhi_z_max_loc, Design.ProjectInfo), BinaryResources.GetDouble(8)) * boundary

                                alpha_local = Solver.PressureAv(Using_num)
                                Pz_local_v = x_intern * Math.Max(SH_LineLoad( _
                                                                   Pxq, K0_val_max_local, alpha_local, y_prime_local, section_length, _
                                                                   Is_Surface_local, K0_Surface_y_max_local, y_K0_surface_used, IsSupported, _
                                                                   ConstPhi_z_max_loc, Design.ProjectInfo), BinaryResources.GetDouble(8)) * boundary

                                ' On a new maximum, the node index is recorded, along with a flag
                                ' for whether the PressureAv result governed. Ties between the two
                                ' results go to the else branch.
                                If Math.Max(Math.Abs(Pxq_Local_end), Math.Abs(Pz_local_v)) > Pz_LS_max_loc Then
                                    Pz_LS_max_loc_using_num = Using_num

                                    If Math.Abs(Pz_local_v) > Math.Abs(Pxq_Local_end) Then
                                        Pz_LS_max_loc_Pz = CBool(BinaryResources.GetInt(0))
                                    Else
                                        Pz_LS_max_loc_Pz = CBool(BinaryResources.GetInt(1))
                                    End If

                                    Pz_LS_max_loc = Math.Max(Math.Abs(Pxq_Local_end), Math.Abs(Pz_local_v))
                                End If
                                ' Both surcharge arrays are added to rather than assigned, so
                                ' contributions from several line loads processed for the same
                                ' stage accumulate at each node.
                                Solver.SurchargeK(Using_num, StageIndex) = Solver.SurchargeK(Using_num, StageIndex) + Pxq_Local_end
                                Solver.SurchargeL(Using_num, StageIndex) = Solver.SurchargeL(Using_num, StageIndex) + Pz_local_v

                            End If
                        Next
                    End If

                End If
            End If
        End If

        ' The detailed report runs for OutputMode 0 even when the load was skipped above, using
        ' whatever values the locals then hold.
        If OutputMode = 0 Then

            Report.Add_SimpleText(TextDecoder.Decode("", 61843) & LineLoadNumber & TextDecoder.Decode("", 62683) & _
                                  section_length & Design.ProjectInfo.Grade & _
                                  TextDecoder.Decode("", 63480) & LineLoadNumber & TextDecoder.Decode("", 62683) & pa_nqu_Y & Design.ProjectInfo.Grade)

            ' Reports K0_val_max_local rounded with the project's Style setting.
            Report.Add_SimpleEqual(TextDecoder.Decode(" ", 63166), _
                                   TextDecoder.Decode("", 58142), _
                                   Math.Round(K0_val_max_local, Design.ProjectInfo.Style), _
                                   Design.ProjectInfo.Material)
            ' The horizontal load line appears only when Pxq differs from the threshold resource.
            If Not Pxq = BinaryResources.GetDouble(8) Then
                Report.Add_SimpleEqual(TextDecoder.Decode("", 58294), _
                                       TextDecoder.Decode("", 60023), _
                                       Math.Round(Pxq, Design.ProjectInfo.Style), _
                                       Design.ProjectInfo.Material)

            End If

            ' K0_val_max_local is reset to the same start value the node loop used, so the
            ' re-derivation below uses the same inputs.
            K0_val_max_local = BinaryResources.GetDouble(8)

            ' The governing-node derivation is written only when some node produced a maximum
            ' above the threshold resource.
            If Pz_LS_max_loc > BinaryResources.GetDouble(8) Then
                Report.Add_SimpleText(TextDecoder.Decode("", 63539) _
                                      & Math.Round(Solver.RES.EL(Pz_LS_max_loc_using_num), BinaryResources.GetInt(2)) & TextDecoder.Decode("", 57348) & _
                                      Design.ProjectInfo.Panel)

                ' The governing node's value is recomputed through the SH_LineLoad overload that
                ' takes Report, so that overload can write its derivation. This value is not
                ' scaled by x_intern; the factor is applied separately below.
                y_prime_local = lineload.ZPositions(StageIndex) - Solver.RES.EL(Pz_LS_max_loc_using_num)

                ' The alpha source follows the flag recorded in the node loop, so the report
                ' recomputes the branch that was stored with the maximum.
                If Pz_LS_max_loc_Pz Then
                    alpha_local = Solver.PressureAu(Pz_LS_max_loc_using_num)
                    Pxq_Local_end = Math.Max(SH_LineLoad( _
                                                Pxq, K0_val_max_local, alpha_local, y_prime_local, section_length, _
                                                Is_Surface_local, K0_Surface_y_max_local, y_K0_surface_used, IsSupported, _
                                                lineload.ElasticityEquation, Report, Design.ProjectInfo), BinaryResources.GetDouble(8))
                Else
                    alpha_local = Solver.PressureAv(Pz_LS_max_loc_using_num)
                    Pxq_Local_end = Math.Max(SH_LineLoad( _
                                                Pxq, K0_val_max_local, alpha_local, y_prime_local, section_length, _
                                                Is_Surface_local, K0_Surface_y_max_local, y_K0_surface_used, IsSupported, _
                                                lineload.ElasticityEquation, Report, Design.ProjectInfo), BinaryResources.GetDouble(8))
                End If

                ' The factored result is multiplied out and reported only when the load factor
                ' differs from the fallback value.
                If Not boundary = BinaryResources.GetDouble(9) Then
                    Pxq_Local_end *= boundary

                    Report.Add_TwoParameterMultiply(TextDecoder.Decode("", 62552), _
                                                    TextDecoder.Decode("", 58105) & LineLoadNumber, _
                                                    TextDecoder.Decode("", 63279), _
                                                    "", _
                                                    TextDecoder.Decode("", 58102), TextDecoder.Decode("", 61501), _
                                                    Math.Round(Pxq_Local_end, BinaryResources.GetInt(2)), Design.ProjectInfo.Grade)

                End If

                ' When x_intern is below the threshold resource, the node values were stored with
                ' its sign, so the report also prints the negated value.
                If x_intern < BinaryResources.GetDouble(8) Then
                    Report.Add_SimpleEqual(TextDecoder.Decode(" ", 62221), _
                                           TextDecoder.Decode("", 58105) & LineLoadNumber, _
                                           Math.Round(-Pxq_Local_end, BinaryResources.GetInt(2)), _
                                           Design.ProjectInfo.Grade)

                End If

            End If

            ' Writes one log message combining offset, cut elevation, horizontal load and K0 value
            ' for this load number.
            If Not Writer Is Nothing Then

                Writer.WriteMSG(String.Concat(preText, TextDecoder.Decode("", 61843), CStr(LineLoadNumber), TextDecoder.Decode("", 62683), _
                                              CStr(section_length), _
                                              TextDecoder.Decode("", 63480), CStr(LineLoadNumber), TextDecoder.Decode("", 62683), _
                                              CStr(pa_nqu_Y), _
                                              TextDecoder.Decode("", 58242), CStr(LineLoadNumber), TextDecoder.Decode("", 58094), _
                                              CStr(Pxq), _
                                              TextDecoder.Decode("", 63124), CStr(LineLoadNumber), TextDecoder.Decode("", 62683), _
                                              CStr(K0_val_max_local), _
                                              TextDecoder.Decode("", 63539)))

            End If

        End If

    End Sub


    ''' <summary>
    ''' Returns the factored vertical stress at point (Xin, ZinLet) from all active line loads in
    ''' the list. The contribution of non-permanent load types is also added into the ByRef
    ''' Sigmaq_SZ_PT, so the caller must initialise that value before the call.
    ''' </summary>
    Public Function Calculate_SZ_LineLoads_AtPoint(ByRef StageIndex As Integer, ByRef ListOfLineLoads As List(Of LineLoads.LineLoad), _
                                ByRef Xin As Double, ByRef Z_ground As Double, ByRef ZinLet As Double, _
                                ByRef DistanceEntreMurs As Double, ByRef StageData As StageListHelpers.StageSettings, _
                                ByRef Design As SummaryTableBuilder.DesignSection, ByRef Sigmaq_SZ_PT As Double, _
                                ByRef XD As SoilCodeDefaults.SoilCodeCase) As Double

        ' An empty list returns the threshold resource value without touching Sigmaq_SZ_PT.
        If ListOfLineLoads.Count = 0 Then
            Return BinaryResources.GetDouble(8)
        Else
            ' Phiq starts at the language default of zero and is the running total that is
            ' returned.
            Dim pai_intern, Phiq As Double
            Dim loadFactor_perm, loadFactor_vary As Double

            ' Any exception inside the loop ends it silently. The sum reached so far is returned,
            ' and Sigmaq_SZ_PT keeps whatever was already added to it.
            Try

                For iq_intern As Integer = BinaryResources.GetInt(1) To ListOfLineLoads.Count - BinaryResources.GetInt(0)

                    ' The load must be active in the stage and must pass the IsOnWall test. The
                    ' And is not short-circuit, so both sides are evaluated for every load.
                    If ListOfLineLoads(iq_intern).IsActive(StageIndex) And If(ListOfLineLoads(iq_intern).IsOnWall, 1, 0) = BinaryResources.GetInt(1) Then

                        ' The vertical distance runs from the load elevation down to the point,
                        ' and the horizontal offset is load x minus point x. A load left of the
                        ' point therefore has a negative offset.
                        Dim distanceBelowGroundLevelLine = ListOfLineLoads(iq_intern).ZPositions(StageIndex) - ZinLet
                        Dim abscisse_charge_ligne = ListOfLineLoads(iq_intern).XPosition - Xin

                        pai_intern = SZ_LineLoad(ListOfLineLoads(iq_intern).PxLoads(StageIndex), ListOfLineLoads(iq_intern).PzLoads(StageIndex), DistanceEntreMurs, _
                                                 distanceBelowGroundLevelLine, abscisse_charge_ligne, ListOfLineLoads(iq_intern).IsSurface)

                        ' The permanent and variable factors come from the load type and the soil
                        ' code case and are written into the two ByRef locals.
                        SoilCodeDefaults.SetSoilCaseLoadFactors(ListOfLineLoads(iq_intern).Type, XD, loadFactor_perm, loadFactor_vary, _
                                                                CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))

                        If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(ListOfLineLoads(iq_intern).Type) Then

                            Phiq = Phiq + (pai_intern * loadFactor_perm)

                        Else
                            Phiq = Phiq + (pai_intern * loadFactor_perm)

                            ' Only this branch also feeds Sigmaq_SZ_PT, so that total holds just
                            ' the non-permanent part of Phiq.
                            Sigmaq_SZ_PT = Sigmaq_SZ_PT + (pai_intern * loadFactor_perm)

                        End If
                    End If

                Next


            Catch ex As Exception

            End Try

            Return Phiq
        End If
    End Function

    ''' <summary>
    ''' Returns the factored horizontal stress at point (Xin, Zinlet_vert) from active line loads.
    ''' Each load's value is scaled by its permanent factor from p_Soil_Code_Case and by
    ''' GlobalLoadFactor. ConstrainedSurface limits which side of the point is counted.
    ''' </summary>
    Public Function Calculate_SH_LineLoads_AtPoint(ByRef StageIndex As Integer, ByRef ListOfLineLoads As List(Of LineLoads.LineLoad), _
                                ByRef Xin As Double, ByRef Z_ground As Double, ByRef Zinlet_vert As Double, _
                                ByRef DistanceEntreMurs As Double, ByRef StageData As StageListHelpers.StageSettings, _
                                ByRef RetainingWallData As WallAnalysis.RetainingWall, ByRef Design As SummaryTableBuilder.DesignSection, _
                                ByRef ConstrainedSurface As Integer, ByRef p_Soil_Code_Case As SoilCodeDefaults.SoilCodeCase, _
                                ByRef GlobalLoadFactor As Double, ByRef Project As CountryLookup.ProjectModel) As Double

        ' An empty list returns the threshold resource value immediately.
        If ListOfLineLoads.Count = 0 Then
            Return BinaryResources.GetDouble(8)
        Else

            Dim PhiH As Double

            Dim Pxq_intern As Double
            Dim KH_max_local, KH_Min_local As Double
            Dim distanceBelowGroundLevelLine As Double
            Dim abscisse_charge_ligne As Double
            Dim K0_surface_max_local As Double
            Dim KH_After_Surface_Calculation As Double
            Dim Is_Surface_local As Boolean

            ' Each surface lookup is wrapped separately. If a surface array lookup fails, the
            ' height keeps its default of zero, and the clamp below replaces it with the fallback
            ' value.
            Try
                KH_max_local = StageData.LeftSurface(StageData.LeftSurface.GetUpperBound(BinaryResources.GetInt(1))).Y - StageData.WallBottomActive
            Catch
            End Try

            Try
                KH_Min_local = StageData.RightSurface(BinaryResources.GetInt(1)).Y - StageData.WallBottomActive
            Catch
            End Try

            ' Non-positive heights are clamped to the fallback value, as in
            ' Calculate_LineSurchargeOnlyHorizontalBase, so SH_LineLoad never divides by them.
            If KH_max_local <= BinaryResources.GetDouble(8) Then KH_max_local = BinaryResources.GetDouble(9)
            If KH_Min_local <= BinaryResources.GetDouble(8) Then KH_Min_local = BinaryResources.GetDouble(9)

            ' A fixed resource flag is used as Calculate_K0_Surface here. For surface loads
            ' without an explicit equation it decides between equation cases 1 and 2.
            Dim Calculate_K0_Surface_local As Boolean = CBool(BinaryResources.GetInt(1))
            Dim z_factor_perm As Double = BinaryResources.GetDouble(9)
            Dim z_factor_vary As Double = BinaryResources.GetDouble(9)

            Try

                ' Any exception in the loop ends it, and the PhiH accumulated up to that load is
                ' returned.
                For iq_intern As Integer = BinaryResources.GetInt(1) To ListOfLineLoads.Count - BinaryResources.GetInt(0)
                    If ListOfLineLoads(iq_intern).IsActive(StageIndex) And If(ListOfLineLoads(iq_intern).IsOnWall, 1, 0) = BinaryResources.GetInt(1) Then

                        'Modification To Determine the K0Max and the Y used for the K0 surface cal K0 min or max
                        If ListOfLineLoads(iq_intern).XPosition <= RetainingWallData.X Then
                            ' The left-side height is used for loads at or left of the wall's X.
                            ' Unlike the first method, there is no separate test against the far
                            ' wall face.
                            KH_After_Surface_Calculation = KH_max_local
                        Else
                            KH_After_Surface_Calculation = KH_Min_local
                        End If

                        ' The vertical distance is load elevation minus point elevation. The
                        ' horizontal offset is load x minus point x, signed.
                        distanceBelowGroundLevelLine = ListOfLineLoads(iq_intern).ZPositions(StageIndex) - Zinlet_vert
                        abscisse_charge_ligne = ListOfLineLoads(iq_intern).XPosition - Xin
                        ' A value of -1 keeps only loads strictly right of the point. The other
                        ' listed case keeps only loads strictly left and flips the offset to a
                        ' positive Xin minus x. Any other value counts loads on both sides with
                        ' the signed offset.
                        Select Case ConstrainedSurface
                            Case -1
                                If ListOfLineLoads(iq_intern).XPosition <= Xin Then Continue For
                            Case BinaryResources.GetInt(0)
                                If ListOfLineLoads(iq_intern).XPosition >= Xin Then Continue For
                                abscisse_charge_ligne = Xin - ListOfLineLoads(iq_intern).XPosition
                        End Select
                        ' For a buried load, the depth below the ground surface at the load's x is
                        ' computed, as in the first method.
                        K0_surface_max_local = BinaryResources.GetDouble(8)
                        If Not ListOfLineLoads(iq_intern).IsSurface Then
                            K0_surface_max_local = SurfaceCalculations.Y_SurfaceGeneral(StageIndex, ListOfLineLoads(iq_intern).XPosition, Design, Project) - Design.LineLoads(iq_intern).ZPositions(StageIndex)
                        End If

                        Is_Surface_local = ListOfLineLoads(iq_intern).IsSurface
                        ' The cut-off handling matches the first method. In addition, a cut-off
                        ' load whose horizontal value equals the threshold resource is ignored at
                        ' points above its own elevation.
                        If ListOfLineLoads(iq_intern).CutOffAboveElevation Then
                            Is_Surface_local = CBool(BinaryResources.GetInt(0))
                            KH_After_Surface_Calculation = Math.Min(KH_After_Surface_Calculation, ListOfLineLoads(iq_intern).ZPositions(StageIndex) - StageData.WallBottomActive)
                            KH_After_Surface_Calculation = Math.Max(KH_After_Surface_Calculation, BinaryResources.GetDouble(9))
                            K0_surface_max_local = Math.Min(K0_surface_max_local, ListOfLineLoads(iq_intern).ZPositions(StageIndex))
                            If ListOfLineLoads(iq_intern).PxLoads(StageIndex) = BinaryResources.GetDouble(8) AndAlso Zinlet_vert > ListOfLineLoads(iq_intern).ZPositions(StageIndex) Then Continue For
                        End If

                        ' Unlike the node loop in the first method, this call passes the load's
                        ' horizontal and vertical values, the distance between walls, and the two
                        ' distances in SH_LineLoad's declared parameter order.
                        Pxq_intern = SH_LineLoad(ListOfLineLoads(iq_intern).PxLoads(StageIndex), ListOfLineLoads(iq_intern).PzLoads(StageIndex), DistanceEntreMurs, _
                                                 distanceBelowGroundLevelLine, abscisse_charge_ligne, _
                                                 Is_Surface_local, K0_surface_max_local, KH_After_Surface_Calculation, Calculate_K0_Surface_local, _
                                                 ListOfLineLoads(iq_intern).ElasticityEquation, Design.ProjectInfo)

                        SoilCodeDefaults.SetSoilCaseLoadFactors(ListOfLineLoads(iq_intern).Type, p_Soil_Code_Case, z_factor_perm, z_factor_vary, _
                                                                CBool(BinaryResources.GetInt(1)), CBool(BinaryResources.GetInt(1)))

                        ' Only the permanent factor is applied, together with GlobalLoadFactor.
                        ' z_factor_vary is filled but not used in the sum.
                        PhiH = PhiH + (Pxq_intern * z_factor_perm * GlobalLoadFactor)

                    End If
                Next

            Catch ex As Exception

            End Try

            Return PhiH

        End If

    End Function

    ''' <summary>
    ''' Computes the horizontal pressure from a line load at one point. It adds a vertical-component
    ''' term, chosen by equation case, to a horizontal-component term that is used when Px differs
    ''' from the threshold resource. The return value is the function-name variable, so any path
    ''' that never assigns it returns zero.
    ''' </summary>
    Public Function SH_LineLoad(ByVal Px As Double, ByVal Pz As Double, ByVal LoadDistance As Double, _
                                ByVal LineLoadOffset As Double, ByVal WallHeight As Double, _
                                ByVal IsSurface As Boolean, ByRef K0_Surface_ymax As Double, _
                                ByVal MaxInfluenceLevel As Double, ByRef Calculate_K0_Surface As Boolean, _
                                ByRef ElasticityEquation As Integer, _
                                ByRef p_ProjectInfo As ProjectInfoHelper.ProjectInfo2) As Double

        Dim rFunctionLoad As Double
        Dim lph As Double
        Dim y_hh As Double
        Dim lambda_x As Double
        Dim func3_ph As Double
        Dim func2_ph As Double

        ' Only ElasticityEquation values above the resource bound are kept. A value outside 1 to 4
        ' then falls back on the load type: a buried load uses the default branch (case 0), a
        ' surface load uses case 2 when Calculate_K0_Surface is set, and case 1 otherwise.
        ' Example: a kept value of 7 is out of range, so a buried load uses case 0.
        Dim EquationCase As Integer = If(ElasticityEquation > BinaryResources.GetInt(1), ElasticityEquation, 0)
        If EquationCase < 1 OrElse EquationCase > 4 Then
            If Not IsSurface Then
                EquationCase = 0
            ElseIf Calculate_K0_Surface Then
                EquationCase = 2
            Else
                EquationCase = 1
            End If
        End If

        ' Case 1 uses the closed form named in the comment below. The denominator raises the sum
        ' of WallHeight and LineLoadOffset, each taken to the same resource exponent, to that
        ' exponent again.
        Select Case EquationCase
            Case 1
                'K0 SURFACE' Timoshenko Foundation Settlement
                Dim k0_denom = System.Math.Pow( _
                                System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) _
                                + System.Math.Pow(LineLoadOffset, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(11))

                SH_LineLoad = BinaryResources.GetDouble(11) * Pz * _
                    System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) * LineLoadOffset / (BinaryResources.GetDouble(10) * k0_denom)

            Case 2, 4
                ' Cases 2 and 4 divide by MaxInfluenceLevel, so a non-positive level is replaced
                ' by the fallback value first.
                If MaxInfluenceLevel <= BinaryResources.GetDouble(8) Then MaxInfluenceLevel = BinaryResources.GetDouble(9)

                ' Both distances are normalised by the influence level and floored at the
                ' threshold resource. WallHeight is taken as an absolute value so its sign cannot
                ' flip the ratio.
                Dim x = Math.Max(Math.Abs(WallHeight / MaxInfluenceLevel), BinaryResources.GetDouble(8))
                Dim OmegaRadians_local = Math.Max(LineLoadOffset / MaxInfluenceLevel, BinaryResources.GetDouble(8))

                ' For small normalised distances, the branch that does not depend on x is used.
                ' Above the resource bound, the expression that weights by x raised to the
                ' resource exponent takes over.
                If x <= BinaryResources.GetDouble(22) Then
                    SH_LineLoad = BinaryResources.GetDouble(459) * Pz / MaxInfluenceLevel * OmegaRadians_local / _
                        System.Math.Pow(BinaryResources.GetDouble(460) + System.Math.Pow(OmegaRadians_local, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(11))
                Else
                    SH_LineLoad = BinaryResources.GetDouble(461) * Pz / MaxInfluenceLevel * _
                        (OmegaRadians_local * System.Math.Pow(x, BinaryResources.GetDouble(11))) / _
                        System.Math.Pow(System.Math.Pow(x, BinaryResources.GetDouble(11)) + System.Math.Pow(OmegaRadians_local, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(11))
                End If

            Case 3
                ' Case 3 delegates to the China DB33/T1008-2014 routine only when both conditions
                ' hold. Otherwise the result stays at its default before the horizontal term is
                ' added.
                If If(Not LineLoadOffset >= BinaryResources.GetDouble(8), 1, 0) = BinaryResources.GetInt(1) And WallHeight > BinaryResources.GetDouble(8) Then
                    SH_LineLoad = SH_LineLoad_ChinaDB33_T1008_2014(Pz, LoadDistance, LineLoadOffset, WallHeight, IsSurface, K0_Surface_ymax, MaxInfluenceLevel, BinaryResources.GetDouble(11))
                End If

            Case Else
                'STR BASE
                rFunctionLoad = (BinaryResources.GetDouble(9) - LoadDistance) / LoadDistance
                ' lph combines WallHeight with LineLoadOffset, and lambda_x combines WallHeight
                ' with K0_Surface_ymax plus y_hh. For a surface load with K0_Surface_ymax equal to
                ' zero, y_hh equals the offset and the two distances coincide.
                lph = System.Math.Sqrt(System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) + System.Math.Pow(LineLoadOffset, BinaryResources.GetDouble(11)))
                y_hh = LineLoadOffset + K0_Surface_ymax
                lambda_x = System.Math.Sqrt(System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) + System.Math.Pow(K0_Surface_ymax + y_hh, BinaryResources.GetDouble(11)))

                func3_ph = (y_hh - K0_Surface_ymax) * System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) / _
                           System.Math.Pow(lph, BinaryResources.GetDouble(15)) + ((y_hh + K0_Surface_ymax) * _
                           (System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(11) * System.Math.Pow(K0_Surface_ymax, BinaryResources.GetDouble(11))) - _
                           BinaryResources.GetDouble(11) * K0_Surface_ymax * System.Math.Pow(WallHeight, BinaryResources.GetDouble(11))) / _
                           System.Math.Pow(lambda_x, BinaryResources.GetDouble(15)) + BinaryResources.GetDouble(93) * K0_Surface_ymax * y_hh * _
                           (K0_Surface_ymax + y_hh) * System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) / _
                           System.Math.Pow(lambda_x, BinaryResources.GetDouble(92))

                ' func3_ph and func2_ph are weighted by (r + c)/(k r) and (r - c)/(m r), where r
                ' is rFunctionLoad and the constants are resources. Their sum, scaled by Pz and a
                ' resource divisor, gives the buried vertical-load result.
                func3_ph = func3_ph * (rFunctionLoad + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * rFunctionLoad)

                func2_ph = (-(y_hh - K0_Surface_ymax) / System.Math.Pow(lph, BinaryResources.GetDouble(11)) + _
                           (y_hh + BinaryResources.GetDouble(43) * K0_Surface_ymax) / System.Math.Pow(lambda_x, BinaryResources.GetDouble(11)) + _
                           BinaryResources.GetDouble(15) * y_hh * System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) / _
                           System.Math.Pow(lambda_x, BinaryResources.GetDouble(15))) * (rFunctionLoad - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * rFunctionLoad)

                SH_LineLoad = Pz / BinaryResources.GetDouble(10) * (func3_ph + func2_ph)
        End Select

        If Not Px = BinaryResources.GetDouble(8) Then

            ' For surface loads, the horizontal term reuses the case 1 denominator with a
            ' different resource power of WallHeight.
            If IsSurface Then
                Dim k0_denom = System.Math.Pow( _
                        System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) _
                        + System.Math.Pow(LineLoadOffset, BinaryResources.GetDouble(11)), BinaryResources.GetDouble(11))

                SH_LineLoad += BinaryResources.GetDouble(11) * Px * _
                    System.Math.Pow(WallHeight, BinaryResources.GetDouble(43)) / (BinaryResources.GetDouble(10) * k0_denom)

            Else
                ' lambda_x is still zero unless the default branch ran above. In that case the
                ' same geometric terms are computed here so the buried horizontal term can use
                ' them.
                If lambda_x = BinaryResources.GetDouble(8) Then
                    rFunctionLoad = (BinaryResources.GetDouble(9) - LoadDistance) / LoadDistance
                    lph = System.Math.Sqrt(System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) + System.Math.Pow(LineLoadOffset, BinaryResources.GetDouble(11)))
                    y_hh = LineLoadOffset + K0_Surface_ymax
                    lambda_x = System.Math.Sqrt(System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) + System.Math.Pow(K0_Surface_ymax + y_hh, BinaryResources.GetDouble(11)))

                End If
                ' The guard keeps the divisions by powers of lph and lambda_x from running with a
                ' non-positive distance.
                If lambda_x > BinaryResources.GetDouble(8) Then

                    func3_ph = System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) / _
                               System.Math.Pow(lph, BinaryResources.GetDouble(15)) + ((System.Math.Pow(WallHeight, BinaryResources.GetDouble(11)) + BinaryResources.GetDouble(93) * K0_Surface_ymax * y_hh + _
                               BinaryResources.GetDouble(92) * System.Math.Pow(K0_Surface_ymax, BinaryResources.GetDouble(11))) / _
                               System.Math.Pow(lambda_x, BinaryResources.GetDouble(15))) + BinaryResources.GetDouble(93) * K0_Surface_ymax * y_hh * _
                               System.Math.Pow(K0_Surface_ymax + y_hh, BinaryResources.GetDouble(11)) / System.Math.Pow(lambda_x, BinaryResources.GetDouble(92))

                    func3_ph = func3_ph * (rFunctionLoad + BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(11) * rFunctionLoad)

                    func2_ph = (BinaryResources.GetDouble(9) / System.Math.Pow(lph, BinaryResources.GetDouble(11)) + _
                               BinaryResources.GetDouble(43) / System.Math.Pow(lambda_x, BinaryResources.GetDouble(11)) - _
                               BinaryResources.GetDouble(15) * y_hh * (K0_Surface_ymax + y_hh) / _
                               System.Math.Pow(lambda_x, BinaryResources.GetDouble(15))) * (rFunctionLoad - BinaryResources.GetDouble(9)) / (BinaryResources.GetDouble(15) * rFunctionLoad)

                    ' The buried horizontal contribution is added to whatever the vertical branch
                    ' produced, scaled by Px times WallHeight over the resource divisor.
                    SH_LineLoad += Px * WallHeight / BinaryResources.GetDouble(10) * (func3_ph + func2_ph)
                End If

            End If

        End If

        ' Whether or not this condition holds, the caller receives the accumulated SH_LineLoad
        ' value, because a VB function returns its name variable at End Function.
        If SH_LineLoad < BinaryResources.GetDouble(8) Then Return SH_LineLoad
    End Function

End Module
