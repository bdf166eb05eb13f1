Partial Friend Module BasalFootingCalculator

    ''' <summary>
    ''' Computes a factor of safety for the soil under the wall base when ground levels on the two
    ''' sides of the wall differ. It samples soil at a descending series of elevations from the
    ''' active wall bottom to the project bottom and evaluates a bearing-type ratio at each one. It
    ''' keeps the smallest ratio, appends it to Clc and returns it. InfluenceDepth and Clc are
    ''' outputs returned through ByRef, and report text goes to Csc only when ShowDetails is set.
    ''' </summary>
    Public Function Calculate_BasalFSIndex_ChineseCode(ByRef gwt As Integer, ByRef mit As WallAnalysis.WallSolver, ByVal bore As BoringHelpers.Boring, ByRef dm As StageListHelpers.StageSettings,
                                      ByRef wsp As StageListHelpers.StageSettings, ByRef flow As FlowBoundaryHelpers.AnalysisOptions, ByRef las As ProjectInfoHelper.ProjectInfo2, ByRef FOS As List(Of EarthPressure.SoilLayer2),
                                     ByRef sap As SoilCodeDefaults.SoilCodeSet, ByRef basal As SummaryTableBuilder.DesignSection, ByRef InfluenceDepth As Double, ByRef Eq_Soil As Boolean, ByRef Clc As String,
                                     ByRef Note As String, ByRef ShowDetails As Boolean, ByRef Csc As FormulaFormatting.FractionBuilder, ByRef wall As WallAnalysis.RetainingWall, ByRef pST As CountryLookup.ProjectModel) As Double
        ' This runs before any soil lookup in this function, so every later step works after the
        ' equivalent boring has been generated at the solver's x.
        If (Eq_Soil) Then
            'Calculate Equivalent Boring
            basal.SurfaceLines(0).GenerateEquivalentBoringAtX(gwt, mit.RES.x, basal, bore, FOS, pST)
        End If

        'Calculate_Water_Pressure_Equilibrium
        Dim pmx As Double
        Dim pmn As Double
        Dim l As Integer
        ' FS starts from a table value. It is replaced only by an explicit assignment on one of
        ' the paths below, so if no sampled ratio falls below minFS, the function returns this
        ' starting value.
        Dim FS As Double = BinaryResources.GetDouble(3)
        Dim wz_irf As Integer = -1
        Dim b() As Double
        Dim c() As Double
        Dim uw() As Double
        Dim Qu1st_Check As Integer
        Dim mnz As Double
        Dim mxz As Double
        Dim TmpCl As Double
        Dim pq As Double
        Dim lr As Double
        Dim mj As Double
        Dim ml As Double
        Dim dTw As Double

        'Calculate_stress_at_wall_bottom
        dm.GetLeftRightWaterElev(mnz, mxz, wall.X)
        ' l is the last index of the left surface. Its last point and the first right-surface
        ' point are the two ground levels that meet at the wall.
        l = dm.LeftSurface.GetUpperBound(0)

        pmx = Math.Max(dm.LeftSurface(l).Y, dm.RightSurface(0).Y)
        pmn = Math.Min(dm.LeftSurface(l).Y, dm.RightSurface(0).Y)
        ' TmpCl is the ground-level difference across the wall. For example, a left level of 10.0
        ' and a right level of 4.0 give pmx 10.0, pmn 4.0 and TmpCl 6.0.
        TmpCl = pmx - pmn 'Hw
        Dim b_oc As EarthPressure.SoilLayer2
        Dim b_un() As Double
        Dim n_h As Double = 0.5
        If basal.ProjectInfo.UnitSystem > 1 Then
            n_h = 0.05
        End If
        wz_irf = 0
        ' These are the sample elevations. The first is the active wall bottom, then each boring
        ' layer top that lies strictly between the project bottom and the last value added, and
        ' finally the project bottom.
        Dim Tmp_layers As New List(Of Double)
        Dim TmpBottom As Double = basal.ProjectInfo.Bottom
        Tmp_layers.Add(dm.WallBottomActive)
        ' Index 0 of the boring is skipped. Because each accepted layer must lie below the
        ' previous entry, layers out of descending order are dropped. Example: wall bottom -12,
        ' layers at -8, -15 and -20, bottom -25 gives [-12, -14.99999, -19.99999, -25]; the -8
        ' layer is skipped because it is above the wall bottom.
        For j As Integer = 1 To bore.Layers.Count - 1
            If (bore.Layers(j).EL > TmpBottom) And (bore.Layers(j).EL < Tmp_layers((Tmp_layers.Count - 1))) Then
                ' The 0.00001 offset puts the lookup just inside the layer below the boundary
                ' rather than on the boundary itself.
                Tmp_layers.Add(bore.Layers(j).EL - 0.00001)
            End If
        Next
        Tmp_layers.Add(TmpBottom)
        ' wz_irf is the last sample index. The list always holds at least the wall bottom and the
        ' project bottom, so wz_irf is at least 1.
        wz_irf = (Tmp_layers.Count - 1)
        ReDim Preserve b(wz_irf)
        ReDim Preserve c(wz_irf)
        ReDim Preserve b_un(wz_irf)
        ReDim Preserve uw(wz_irf)
        ' CC, FI and UU hold cohesion, friction angle and unit weight per sample. The later loop
        ' reads them by the same index s as Tmp_layers.
        Dim CC(wz_irf), FI(wz_irf), UU(wz_irf) As Double
        If (TmpCl > 0) Then 'Hw>0
            ' Qu1st_Check is -1 when the left ground is higher and 1 when the right ground is
            ' higher. It selects which branch of SetVerticalStressesForBasal runs.
            If (dm.LeftSurface(l).Y > dm.RightSurface(0).Y) Then
                Qu1st_Check = -1
            ElseIf (dm.LeftSurface(l).Y < dm.RightSurface(0).Y) Then
                Qu1st_Check = 1
            End If
            If (ShowDetails) Then
                Csc.Add_SimpleText(vbNewLine)
                Csc.Add_SimpleText("تعیین سرعت بحرانی جریان آب زیرزمینی در مقطع روبروی خاک زیر جداره" & dm.Name)
                Csc.Add_SimpleEqual("", "ΔHw", Math.Round(TmpCl, 3), las.Panel & "(متر)" & vbNewLine & vbNewLine & vbNewLine)
                Csc.Add_SimpleText("")
            End If
            ' With no soil zones, properties come from the single point at the solver's x.
            ' Otherwise, each property is the average of that point and the point at the first
            ' right-surface X.
            If (basal.SoilZones.Count = 0) Then
                For s As Integer = 0 To wz_irf
                    pmx = Tmp_layers(s)
                    b_un(s) = pmx
                    Dim TmpBasal_OC1 As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(gwt, mit.RES.x, pmx, dm, bore, wall, FOS, sap, False, basal, False, False, False, pST.Slabs, pST, 0)
                    b(s) = TmpBasal_OC1.Cohesion
                    c(s) = TmpBasal_OC1.FrictionAngle
                    uw(s) = TmpBasal_OC1.UnitWeightDry
                    ' At or below the higher water elevation, the dry unit weight is replaced by
                    ' the total unit weight minus the first wall's GroundWater.Height, scaled by
                    ' ProjectInfo.v.
                    If (pmx <= Math.Max(mnz, mxz)) Then
                        uw(s) = ((TmpBasal_OC1.UnitWeightTotal - basal.Walls(0).GroundWater.Height) * (basal.ProjectInfo.v))
                    End If
                    CC(s) = b(s)
                    FI(s) = c(s)
                    UU(s) = uw(s)
                Next
            Else
                b_oc = New EarthPressure.SoilLayer2(False)
                For s As Integer = 0 To wz_irf
                    pmx = Tmp_layers(s)
                    b_un(s) = pmx
                    Dim TmpBasal_OC1 As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(gwt, mit.RES.x, pmx, dm, bore, wall, FOS, sap, False, basal, False, False, False, pST.Slabs, pST, 0)
                    Dim TmpBasal_OC2 As EarthPressure.SoilLayer2 = UnitConversions.SoilAt_XYZ(gwt, dm.RightSurface(0).X, pmx, dm, bore, wall, FOS, sap, False, basal, False, False, False, pST.Slabs, pST, 0)
                    b(s) = 0.5 * (TmpBasal_OC1.Cohesion + TmpBasal_OC2.Cohesion)
                    c(s) = 0.5 * (TmpBasal_OC1.FrictionAngle + TmpBasal_OC2.FrictionAngle)
                    uw(s) = 0.5 * (TmpBasal_OC1.UnitWeightDry + TmpBasal_OC2.UnitWeightDry)
                    If (pmx <= Math.Max(mnz, mxz)) Then
                        uw(s) = (0.5 * (TmpBasal_OC1.UnitWeightTotal + TmpBasal_OC2.UnitWeightTotal) - basal.Walls(0).GroundWater.Height) * (basal.ProjectInfo.v)
                    End If
                    CC(s) = b(s)
                    FI(s) = c(s)
                    UU(s) = uw(s)
                Next
            End If
            ' After the loop, pmx holds the last sample, which is the project bottom, so that
            ' elevation becomes InfluenceDepth.
            InfluenceDepth = pmx
            If (wz_irf = -1) Then
                FS = BinaryResources.GetDouble(86)
            Else
                ' This first call evaluates the active wall bottom. Through ByRef it fills pq (the
                ' averaged stress on one side), lr (the averaged stress on the other side plus the
                ' strip water term), and mj and ml (the water pressures).
                SetVerticalStressesForBasal(Qu1st_Check, dm.WallBottomActive, gwt, dm, basal, mit, TmpCl, bore, FOS, las, sap, mnz, mxz, Csc, ShowDetails, pq, lr, mj, ml, wall, pST)
                ' A zero pq on the wall-bottom evaluation makes FS zero outright, and the
                ' per-sample loop is skipped.
                If (pq = 0) Then
                    FS = 0
                    If (ShowDetails) Then
                        Csc.Add_SimpleEqual("اختلاف فشار آب در دو طرف جداره در مقطع گسیختگی برشی خاک زیر جداره", "حفر کمتر از 20 متر برای آن فاکتور اطمینان را برای گسیختگی ناشی از جریان منفذی خواهیم داشت", "", "")
                    End If
                Else
                    Dim factorNq As Double, factorNc As Double
                    Dim dpy(wz_irf) As Double
                    Dim minFS As Double = BinaryResources.GetDouble(86)
                    Dim IRF As Integer = -1
                    Dim ftg As FootingModule.Footing = New FootingModule.Footing(False)
                    For s As Integer = 0 To wz_irf
                        If (ShowDetails) Then
                            Csc.Add_SimpleText("مقطع مورد بررسی ارتفاع  " & Math.Round(Tmp_layers(s), 3) & las.Panel)
                        End If
                        ' Nq and Nc depend only on the sample's friction angle. The FOOT_Ng result
                        ' is not kept.
                        factorNq = ftg.FOOT_Nq(FI(s), False)
                        factorNc = ftg.FOOT_Nc(FI(s), False)
                        ftg.FOOT_Ng(0, FI(s), False)
                        ' Sample 0 is the wall bottom, so it reuses the first call's outputs.
                        ' Deeper samples recompute pq and lr at their own elevation.
                        If (s > 0) Then 'calculate via exact depth
                            SetVerticalStressesForBasal(Qu1st_Check, Tmp_layers(s), gwt, dm, basal, mit, TmpCl, bore, FOS, las, sap, mnz, mxz, Csc, ShowDetails, pq, lr, mj, ml, wall, pST)
                        End If
                        ' The ratio is (pq*Nq + w*c*Nc)/lr. For example, pq 100, Nq 2, w 1, c 10,
                        ' Nc 8 and lr 140 give (200 + 80)/140 = 2.0. A zero lr yields an infinite
                        ' or NaN Double rather than an exception.
                        dpy(s) = ((pq * factorNq) + (basal.ProjectInfo.w * CC(s) * factorNc)) / (lr)
                        If (ShowDetails) Then
                            Csc.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "ΔTw'", Math.Round(dTw, 3), las.Grade & "(فاکتور کاهشی)" & vbNewLine)
                            '
                            Dim Tmtx_w() As String = New String(2) {}
                            Dim Tmtx_w2() As String = New String(2) {}
                            Dim Tmtx_w3() As String = New String(2) {}
                            Dim Tmtx_w4() As String = New String(2) {}
                            Dim Tmtx_wx() As String = New String(1) {}
                            Dim Tmtx_wx2() As String = New String(1) {}
                            Dim Tmtx_wx3() As String = New String(1) {}
                            Dim Tmtx_wx4() As String = New String(1) {}
                            '
                            Csc.Add_SimpleText(vbNewLine & "مقدار بازدارندگی خاک زیر جداره ")
                            Csc.Add_SimpleEqual("", "T", Math.Round(CC(s), las.Style), las.Thickness)
                            Csc.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "", Math.Round(FI(s), 2), "")
                            Csc.Add_SimpleEqual("", "", Math.Round(factorNc, 3), vbNewLine)
                            Csc.Add_SimpleEqual("", "", Math.Round(factorNq, 3), vbNewLine)
                            '
                            Tmtx_w2(0) = ""
                            Tmtx_w3(0) = "T"
                            Tmtx_w2(1) = "" & GeometryHelpers.ConfigTextFour
                            Tmtx_w3(1) = ""
                            Tmtx_w2(2) = ""
                            Tmtx_w3(2) = ""
                            Tmtx_wx2(0) = GeometryHelpers.ConfigTextFour
                            Tmtx_wx3(0) = ""
                            Tmtx_wx2(1) = ""
                            Tmtx_wx3(1) = ""
                            '
                            Csc.Add_FractionGeneric("", "حفر کمتر از 20 متر برای آن فاکتور اطمینان را برای گسیختگی ناشی از جریان منفذی خواهیم داشت", Tmtx_w, Tmtx_w2, Tmtx_w3, Tmtx_w4, Tmtx_wx, Tmtx_wx2, Tmtx_wx3, Tmtx_wx4,
                                                       Math.Round(dpy(s), 3), "")
                        End If
                        ' Strict less-than keeps the shallower sample on ties. IRF records the
                        ' index of the governing sample for the summary below.
                        If (dpy(s) < minFS) Then
                            IRF = s
                            FS = dpy(s)
                            minFS = FS
                        End If
                    Next
                    ' The governing-section summary is written only when some ratio beat the
                    ' starting minFS, which means IRF was set.
                    If (ShowDetails And IRF >= 0) = True Then
                        '
                        Csc.Add_SimpleText("دامنه اعمال اختلاف فشار آب در مقطع گسیختگی برشی خاک زیر جداره بابت اعماق حفاری بیشتر از 20 متر ارتفاع  " & Math.Round(Tmp_layers(IRF), 3) & las.Panel)
                        Csc.Add_SimpleEqual(GeometryHelpers.ConfigTextFour, "ΔTw'", Math.Round(dTw, 3), las.Grade & "(فاکتور کاهشی)" & vbNewLine)
                        '
                        Dim Tmtx_w() As String = New String(2) {}
                        Dim Tmtx_w2() As String = New String(2) {}
                        Dim Tmtx_w3() As String = New String(2) {}
                        Dim Tmtx_w4() As String = New String(2) {}
                        Dim Tmtx_wx() As String = New String(1) {}
                        Dim Tmtx_wx2() As String = New String(1) {}
                        Dim Tmtx_wx3() As String = New String(1) {}
                        Dim Tmtx_wx4() As String = New String(1) {}
                        '
                        Csc.Add_SimpleText(vbNewLine & "مقدار بازدارندگی خاک زیر جداره ")
                        Csc.Add_SimpleEqual("", "T", Math.Round(CC(IRF), las.Style), las.Thickness)
                        Csc.Add_SimpleEqual(GeometryHelpers.ConfigTextTwo, "", Math.Round(FI(IRF), 2), "")
                        '
                        Tmtx_w2(0) = ""
                        Tmtx_w3(0) = "T"
                        Tmtx_w2(1) = "" & GeometryHelpers.ConfigTextFour
                        Tmtx_w3(1) = ""
                        Tmtx_w2(2) = "" & GeometryHelpers.ConfigTextNine
                        Tmtx_w3(2) = ""
                        Tmtx_wx2(0) = GeometryHelpers.ConfigTextFour
                        Tmtx_wx3(0) = ""
                        Tmtx_wx2(1) = ""
                        Tmtx_wx3(1) = ""
                        '
                        Csc.Add_FractionGeneric("", "حفر کمتر از 20 متر برای آن فاکتور اطمینان را برای گسیختگی ناشی از جریان منفذی خواهیم داشت", Tmtx_w, Tmtx_w2, Tmtx_w3, Tmtx_w4, Tmtx_wx, Tmtx_wx2, Tmtx_wx3, Tmtx_wx4,
                                                   Math.Round(FS, 3), "")
                    End If

                End If
            End If

        Else
            ' With equal ground levels there is no head difference, so FS takes the table value
            ' and no samples are evaluated.
            FS = BinaryResources.GetDouble(86)
            Csc.Add_SimpleEqual("", "حفر کمتر از 20 متر برای آن فاکتور اطمینان را برای گسیختگی ناشی از جریان منفذی خواهیم داشت", "", "")
        End If

        ' Clc is extended, not replaced, so repeated calls accumulate their results in the
        ' caller's string.
        Clc = Clc & Note & "" & Math.Round(FS, 3) & ""

        Return FS
    End Function

End Module
