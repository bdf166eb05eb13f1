' For an inclined tieback of type 0, Tieback_R places nodes along the fixed length beyond the free
' length and gets each node's soil resistance from ComputeSectionResistance. It then runs a
' load-transfer model in which node displacement mobilizes resistance through a power law that is
' capped by that resistance. An inner loop alternates a forward march (displacement reduced by
' elastic stretch, force shed to the soil) with a backward trapezoid sum of force until the head
' force settles. An outer loop rescales the head displacement until it, plus the free-length
' stretch under that force, matches Bi. When equalmode is set, an equivalent boring is rebuilt at
' each X through DS.SurfaceLines before any soil lookup at that X.
Partial Module Calculations

    Partial Public Class Tieback
        Public Const Code14 As Integer = 14

        ''' <summary>
        ''' 2025/01/13擴充桿身區段下搜尋破壞面與土層交界面處之強度(前一版本為桿身中央座標強度)
        ''' </summary>
        Public Function Tieback_R(ByVal BNo As Integer, ByVal Bi As Double, _
                                 ByRef TB As SoilReinforcement.Support, ByRef Bnd As StageListHelpers.StageSettings, ByRef PC As FlowBoundaryHelpers.AnalysisOptions, ByVal PF As BoringHelpers.Boring, _
                                 ByVal SL As Integer, ByRef h As Integer, ByRef SP As List(Of EarthPressure.SoilLayer2), ByRef PL As SoilCodeDefaults.SoilCodeSet, _
                                 ByRef DS As SummaryTableBuilder.DesignSection, ByRef equalmode As Boolean, ByRef isSaveProjectFileOutput3D As Boolean, ByRef BD As CountryLookup.ProjectModel) As Double
            Dim l As Integer
            ' Per-node arrays; the loops below address them from index GetInt(1) up to SL, and
            ' each segment pairs node l with node l + GetInt(0). All entries start at zero, which
            ' the first force estimate relies on.
            Dim qxe(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim qxr(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim qxc(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim qcx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim qxf(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim qfx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim tndsx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim tndVx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim dfsx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim tndAx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim fratx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim eratx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim dratx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim ftx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim fcrx(SL + BinaryResources.GetInt(0) - 1) As Double
            Dim ft(SL + BinaryResources.GetInt(0) - 1) As Double

            Dim BL As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            Dim soil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            Dim ans As Double
            Dim delL As Double
            Dim ln As Integer

            ' TB.Angle is scaled by a ratio of two resource constants before it reaches Math.Cos
            ' and Math.Sin, which take radians.
            Dim theta As Double = TB.Angle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)
            Dim XG As Double = BinaryResources.GetDouble(95)
            ' The project factor z replaces the resource default and scales the diameter (qxc),
            ' the reference length dref and the free length Lf below.
            XG = DS.ProjectInfo.z
            Dim I = DS.ProjectInfo
            Dim nDiv As Integer
            Dim u0, fcr, dref, sf, dfs, EA, EA2, Lf, ti, ansFail, sumc As Double
            Dim tolF, tolD As Double
            Dim nTry, uk As Integer
            ' Only type 0 is computed; for any other type ans is never assigned and the function
            ' returns a Double's default of zero.
            If TB.Type = 0 Then

                ' First node: the point reached by stepping back the free length from (BaseOffset,
                ' Elevation) along the tieback axis.
                qxe(BinaryResources.GetInt(1)) = TB.BaseOffset - TB.Lfree * Math.Cos(theta)
                qxr(BinaryResources.GetInt(1)) = TB.Elevation - TB.Lfree * Math.Sin(theta)
                ' The fixed length is split into SL equal segments, so SL must be nonzero.
                delL = TB.Lfix / SL
                qxc(BinaryResources.GetInt(1)) = BD.Slots(TB.Index).Dfix / XG
                If equalmode Then DS.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BNo, qxe(BinaryResources.GetInt(1)), DS, PF, SP, BD)
                UnitConversions.SoilAt_XYZ(BNo, qxe(BinaryResources.GetInt(1)), qxr(BinaryResources.GetInt(1)), Bnd, PF, SP, PL, BinaryResources.GetInt(1) <> 0, DS, BinaryResources.GetInt(1) <> 0, isSaveProjectFileOutput3D, BinaryResources.GetInt(1) <> 0, BD)
                ln = UnitConversions.LayerAt_XYZ(BNo, qxe(BinaryResources.GetInt(1)), qxr(BinaryResources.GetInt(1)), Bnd, PF, DS, BinaryResources.GetInt(1) <> 0)
                ' A layer index below GetInt(1) means the point lies in no soil layer, and the
                ' else branch then gives the node placeholder resistance and exponent values.
                If ln >= BinaryResources.GetInt(1) Then
                    qcx(BinaryResources.GetInt(1)) = ComputeSectionResistance(BNo, qxe(BinaryResources.GetInt(1)), qxr(BinaryResources.GetInt(1)), TB.Angle, qxc(BinaryResources.GetInt(1)), Bnd, PC, PF, h, SP, PL, DS, BinaryResources.GetInt(1) <> 0, isSaveProjectFileOutput3D, BD)
                    ' fratx is the layer's elastic modulus divided by a constant times (constant +
                    ' Poisson ratio), and it sets the displacement scale of the power law.
                    fratx(BinaryResources.GetInt(1)) = SP(PF.MyLayerIndex(ln)).ElasticModulus / (BinaryResources.GetDouble(Code11) * (BinaryResources.GetDouble(9) + SP(PF.MyLayerIndex(ln)).PoissonRatio))
                    dratx(BinaryResources.GetInt(1)) = SP(PF.MyLayerIndex(ln)).ModulusExponent
                    eratx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(9) / BinaryResources.GetDouble(Code11) ^ dratx(BinaryResources.GetInt(1))
                Else
                    qcx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8) : eratx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8) : dratx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(9)
                End If
                ' Each later node steps a further l times delL down the axis from the first node,
                ' and its soil values are found the same way as the first node's.
                For l = BinaryResources.GetInt(0) To SL Step BinaryResources.GetInt(0)

                    qxe(l) = qxe(BinaryResources.GetInt(1)) - delL * Math.Cos(theta) * l
                    qxr(l) = qxr(BinaryResources.GetInt(1)) - delL * Math.Sin(theta) * l
                    qxc(l) = qxc(BinaryResources.GetInt(1))
                    If equalmode Then DS.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(BNo, qxe(l), DS, PF, SP, BD)
                    UnitConversions.SoilAt_XYZ(BNo, qxe(l), qxr(l), Bnd, PF, SP, PL, BinaryResources.GetInt(1) <> 0, DS, BinaryResources.GetInt(1) <> 0, isSaveProjectFileOutput3D, BinaryResources.GetInt(1) <> 0)
                    ln = UnitConversions.LayerAt_XYZ(BNo, qxe(l), qxr(l), Bnd, PF, DS, BinaryResources.GetInt(1) <> 0)
                    If ln >= BinaryResources.GetInt(1) Then
                        qcx(l) = ComputeSectionResistance(BNo, qxe(l), qxr(l), TB.Angle, BD.Slots(TB.Index).Dfix, Bnd, PC, PF, h, SP, PL, DS, BinaryResources.GetInt(1) <> 0, isSaveProjectFileOutput3D, CountryLookup.Project3D)
                        fratx(l) = SP(PF.MyLayerIndex(ln)).ElasticModulus / (BinaryResources.GetDouble(Code11) * (BinaryResources.GetDouble(9) + SP(PF.MyLayerIndex(ln)).PoissonRatio))
                        dratx(l) = SP(PF.MyLayerIndex(ln)).ModulusExponent
                        eratx(l) = BinaryResources.GetDouble(9) / BinaryResources.GetDouble(Code11) ^ dratx(l)
                    Else
                        qcx(l) = BinaryResources.GetDouble(8) : eratx(l) = BinaryResources.GetDouble(8) : dratx(l) = BinaryResources.GetDouble(9)
                    End If
                Next
                ' The starting head displacement u0 is Bi split into nDiv parts, so the outer loop
                ' starts from a small trial and scales it up.
                nDiv = BinaryResources.GetInt(42)
                u0 = Bi / nDiv
                dref = BinaryResources.GetDouble(15) * XG
                Lf = TB.Lfree * XG
                ' Both tolerances are relative: tolF is compared against the previous head force
                ' ti and tolD against Bi.
                tolF = BinaryResources.GetDouble(456)
                tolD = BinaryResources.GetDouble(456)
                nTry = BinaryResources.GetInt(1)
                uk = BinaryResources.GetInt(1)
                ' sumc is the full resistance the fixed length can give: a trapezoid sum over each
                ' segment of resistance times qxc, times delL, scaled by the Code10 value. The
                ' head force is never allowed to exceed it.
                For l = BinaryResources.GetInt(1) To SL - BinaryResources.GetInt(0) Step BinaryResources.GetInt(0)
                    sumc += delL * BinaryResources.GetDouble(Code10) * (qcx(l) * qxc(l) + qcx(l + BinaryResources.GetInt(0)) * qxc(l + BinaryResources.GetInt(0)))
                Next
                ' ansFail is the result recorded when the force iteration fails to settle within
                ' the try limit.
                ansFail = BinaryResources.GetDouble(4223)
                EA = BD.Slots(TB.Index).Afree * BD.Slots(TB.Index).Efree
                EA2 = BD.Slots(TB.Index).Afree * BD.Slots(TB.Index).Efree
                ' Seed the head node: its displacement is u0, and tndAx is that displacement over
                ' qxc times dref.
                ftx(BinaryResources.GetInt(1)) = u0
                tndAx(BinaryResources.GetInt(1)) = ftx(BinaryResources.GetInt(1)) / (qxc(BinaryResources.GetInt(1)) * dref)
                Try
                    ' Mobilized resistance follows a power law of normalized displacement and is
                    ' capped at the node's full resistance qcx. If the expression throws, the node
                    ' gets the GetDouble(8) value instead.
                    fcrx(BinaryResources.GetInt(1)) = eratx(BinaryResources.GetInt(1)) * qcx(BinaryResources.GetInt(1)) * (tndAx(BinaryResources.GetInt(1)) / (BinaryResources.GetDouble(17) * qcx(BinaryResources.GetInt(1)) / fratx(BinaryResources.GetInt(1)))) ^ dratx(BinaryResources.GetInt(1))
                    fcrx(BinaryResources.GetInt(1)) = Math.Min(qcx(BinaryResources.GetInt(1)), fcrx(BinaryResources.GetInt(1)))
                Catch ex As Exception
                    fcrx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                End Try
                ' The first force estimate uses only the first segment's trapezoid, and fcrx at
                ' the next node is still zero here, so ti starts low.
                ft(BinaryResources.GetInt(1)) = ft(BinaryResources.GetInt(1)) + BinaryResources.GetDouble(Code10) * (fcrx(BinaryResources.GetInt(1)) * qxc(BinaryResources.GetInt(1)) + fcrx(BinaryResources.GetInt(0)) * qxc(BinaryResources.GetInt(0))) * delL
                ti = ft(BinaryResources.GetInt(1))
                ' Each pass marches forward from the head, summing force back from the tip, then
                ' tests the head force for convergence before adjusting the head displacement.
                Do
                    nTry += BinaryResources.GetInt(0)
                    For l = BinaryResources.GetInt(0) To SL Step BinaryResources.GetInt(0)
                        ' Displacement drops by the elastic stretch of the previous segment: force
                        ' times delL times the GetDouble(95) factor, divided by EA.
                        sf = ft(l - BinaryResources.GetInt(0)) * delL * BinaryResources.GetDouble(95) / EA
                        ftx(l) = ftx(l - BinaryResources.GetInt(0)) - sf
                        Select Case ftx(l)
                            ' While displacement stays positive, the node mobilizes resistance and
                            ' the force falls by that segment's trapezoid of resistance times qxc.
                            ' The force is clamped so it never goes below the GetDouble(8) value.
                            Case Is > BinaryResources.GetDouble(8)
                                Try
                                    tndAx(l) = ftx(l) / (qxc(l) * dref)
                                    fcrx(l) = eratx(l) * qcx(l) * (tndAx(l) / (BinaryResources.GetDouble(17) * qcx(l) / fratx(l))) ^ dratx(l)
                                    fcrx(l) = Math.Min(qcx(l), fcrx(l))
                                    ft(l) = ft(l - BinaryResources.GetInt(0)) - BinaryResources.GetDouble(Code10) * (fcrx(l) * qxc(l) + fcrx(l - BinaryResources.GetInt(0)) * qxc(l - BinaryResources.GetInt(0))) * delL
                                    ft(l) = Math.Max(ft(l), BinaryResources.GetDouble(8))
                                Catch ex As Exception
                                    fcrx(l) = BinaryResources.GetDouble(8)
                                End Try
                            ' Displacement exactly at the GetDouble(8) value ends the march, and
                            ' later nodes keep their earlier values.
                            Case BinaryResources.GetDouble(8)
                                Exit For
                            ' When displacement crosses below zero, the previous node's force is
                            ' scaled by the share of displacement left. For example, ftx(prev) = 4
                            ' and ftx(l) = -1 give (4 - 1) / 4 = 0.75, and the march then stops.
                            Case Is < BinaryResources.GetDouble(8)
                                Try
                                    ft(l - BinaryResources.GetInt(0)) = ft(l - BinaryResources.GetInt(0)) * ((ftx(l - BinaryResources.GetInt(0)) - Math.Abs(ftx(l))) / ftx(l - BinaryResources.GetInt(0)))
                                Catch ex As Exception
                                    ft(l - BinaryResources.GetInt(0)) = ft(l - BinaryResources.GetInt(0))
                                End Try

                                Exit For
                        End Select
                    Next
                    ' Backward pass from the tip: each node's force is the next node's force plus
                    ' that segment's trapezoid, so ft at the start node becomes the total
                    ' transferred force. Nodes past the point where the march stopped still use
                    ' the fcrx they held before.
                    For l = SL - BinaryResources.GetInt(0) To BinaryResources.GetInt(1) Step -1
                        ft(l) = ft(l + BinaryResources.GetInt(0)) + BinaryResources.GetDouble(Code10) * (fcrx(l) * qxc(l) + fcrx(l + BinaryResources.GetInt(0)) * qxc(l + BinaryResources.GetInt(0))) * delL
                    Next
                    ' Cap the head force at the full capacity sumc.
                    If ft(BinaryResources.GetInt(1)) > sumc Then
                        ft(BinaryResources.GetInt(1)) = sumc
                        ti = ft(BinaryResources.GetInt(1))
                    ElseIf If(ft(BinaryResources.GetInt(1)) >= (BinaryResources.GetDouble(9) - tolF) * ti, 0, 1) = BinaryResources.GetInt(1) And If(ft(BinaryResources.GetInt(1)) <= (BinaryResources.GetDouble(9) + tolF) * ti, 0, 1) = BinaryResources.GetInt(1) Then
                        ti = ft(BinaryResources.GetInt(1))
                    ElseIf nTry > BinaryResources.GetInt(45) Then
                        ans = ansFail
                    Else
                        ' Not yet settled: store the new head force and repeat the forward and
                        ' backward passes.
                        ti = ft(BinaryResources.GetInt(1))
                        Continue Do
                    End If
                    uk += BinaryResources.GetInt(0)
                    ' The free length stretches by ti·Lf/EA2, and this adds to the displacement at
                    ' the start of the fixed length to give the head displacement fcr.
                    sf = ti * Lf / EA2
                    fcr = ftx(BinaryResources.GetInt(1)) + sf
                    dfs = Bi - fcr
                    ' The head displacement is accepted within tolD·Bi of Bi, and the settled
                    ' force is returned.
                    If Math.Abs(dfs) <= tolD * Bi Then
                        ans = ti
                        Exit Do
                    End If
                    If fcr > BinaryResources.GetDouble(8) Then
                        ' This scales the start displacement by Bi/fcr. For example, ftx = 2, fcr
                        ' = 4 and Bi = 5 give dfs = 1 and a new ftx of 2 + 1·2/4 = 2.5, which
                        ' equals 2·5/4. The force is then nudged using the new ftx.
                        ftx(BinaryResources.GetInt(1)) = ftx(BinaryResources.GetInt(1)) + dfs * ftx(BinaryResources.GetInt(1)) / fcr
                        ft(BinaryResources.GetInt(1)) = ft(BinaryResources.GetInt(1)) + ft(BinaryResources.GetInt(1)) * ((dfs - ftx(BinaryResources.GetInt(1))) / fcr)
                        ti = ft(BinaryResources.GetInt(1))
                    Else
                        ' With a non-positive fcr the ratio can't be used, so the displacement is
                        ' shifted by dfs over a resource constant instead.
                        ftx(BinaryResources.GetInt(1)) = ftx(BinaryResources.GetInt(1)) + dfs / BinaryResources.GetDouble(43)
                        ft(BinaryResources.GetInt(1)) = ft(BinaryResources.GetInt(1))
                    End If
                    ti = ft(BinaryResources.GetInt(1))
                    ' Recompute the start node's normalized displacement and mobilized resistance
                    ' so the next pass marches from the new head state.
                    tndAx(BinaryResources.GetInt(1)) = ftx(BinaryResources.GetInt(1)) / (qxc(BinaryResources.GetInt(1)) * dref)
                    Try
                        fcrx(BinaryResources.GetInt(1)) = eratx(BinaryResources.GetInt(1)) * qcx(BinaryResources.GetInt(1)) * (tndAx(BinaryResources.GetInt(1)) / (BinaryResources.GetDouble(17) * qcx(BinaryResources.GetInt(1)) / fratx(BinaryResources.GetInt(1)))) ^ dratx(BinaryResources.GetInt(1))
                        fcrx(BinaryResources.GetInt(1)) = Math.Min(qcx(BinaryResources.GetInt(1)), fcrx(BinaryResources.GetInt(1)))
                    Catch ex As Exception
                        fcrx(BinaryResources.GetInt(1)) = BinaryResources.GetDouble(8)
                    End Try
                    ' The outer loop is bounded by the same limit; when it is reached, the last
                    ' head force is returned unconverged.
                    If uk > BinaryResources.GetInt(45) Then
                        ans = ti
                        Exit Do
                    End If
                    ' Resetting nTry gives each new head displacement a fresh budget of inner
                    ' tries.
                    nTry = BinaryResources.GetInt(1)
                Loop
            End If

            Return ans

        End Function

        ''' <summary>
        ''' 計算土層摩擦阻抗
        ''' </summary>
        Public Function ComputeSectionResistance(ByVal Bno As Integer, ByVal X As Double, ByVal Z As Double, _
                             ByVal Theta As Double, ByVal Y0 As Double, _
                             ByRef Bnd As StageListHelpers.StageSettings, ByRef PC As FlowBoundaryHelpers.AnalysisOptions, ByVal PF As BoringHelpers.Boring, _
                             ByRef h As Integer, ByRef SP As List(Of EarthPressure.SoilLayer2), ByRef PL As SoilCodeDefaults.SoilCodeSet, _
                             ByRef DS As SummaryTableBuilder.DesignSection, ByRef equalmode As Boolean, ByRef isSaveProjectFileOutput3D As Boolean, _
                             ByRef BD As CountryLookup.ProjectModel) As Double
            ' Same angle scaling as Tieback_R, and it needs the same units for Theta.
            Dim theta_1 As Double = Theta * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)
            Dim EL_water, U_water As Double
            Dim soil As New EarthPressure.SoilLayer2(BinaryResources.GetInt(1) <> 0)
            Dim fmax, sf As Double
            Dim ln As Integer
            Dim d2 As Double = BinaryResources.GetDouble(86)
            ' d2 is a constant over the project factor w, so cohesion / d2 on the last line scales
            ' cohesion in proportion to w.
            d2 = BinaryResources.GetDouble(9) / DS.ProjectInfo.w
            ' Water level and pore pressure at (X, Z) come from the flow boundary settings and are
            ' passed into the stress calculation.
            EL_water = FlowBoundaryHelpers.Water_EL(Bno, PC, X)
            U_water = FlowBoundaryHelpers.Water_U(Bno, PC, X, Z, h, DS.ProjectInfo, DS)
            If equalmode Then DS.SurfaceLines(BinaryResources.GetInt(1)).GenerateEquivalentBoringAtX(Bno, X, DS, PF, SP, BD)
            ' fmax is the stress at the point from SurfaceCalculations.SVE, using the water values
            ' found above.
            fmax = SurfaceCalculations.SVE(Bno, X, Z, EL_water, U_water, Bnd, PF, BinaryResources.GetInt(0) <> 0, h, SP, DS, BinaryResources.GetInt(0) <> 0, BinaryResources.GetInt(1) <> 0, SoilCodeDefaults.Columns(BinaryResources.GetInt(1)), BinaryResources.GetInt(1) <> 0)
            soil = UnitConversions.SoilAt_XYZ(Bno, X, Z, Bnd, PF, SP, PL, BinaryResources.GetInt(1) <> 0, DS, BinaryResources.GetInt(1) <> 0, isSaveProjectFileOutput3D, BinaryResources.GetInt(1) <> 0)
            ln = UnitConversions.LayerAt_XYZ(Bno, X, Z, Bnd, PF, DS, BinaryResources.GetInt(1) <> 0)
            ' The layer's Ko turns fmax into the side stress sf; outside any layer sf takes the
            ' GetDouble(8) value.
            If ln >= BinaryResources.GetInt(1) Then sf = fmax * PF.Ko(ln) Else sf = BinaryResources.GetDouble(8)
            ' Normal stress on the inclined axis is |fmax·cos| plus the sf·sin term counted twice,
            ' divided by the Code11 value, times the tangent of the friction angle, plus scaled
            ' cohesion. For example, when sin is 0 this reduces to fmax/Code11·tan(φ) +
            ' cohesion/d2.
            Return (Math.Abs(fmax * Math.Cos(theta_1)) + Math.Abs(sf * Math.Sin(theta_1)) + Math.Abs(sf * Math.Sin(theta_1))) / BinaryResources.GetDouble(Code11) * Math.Tan(soil.FrictionAngle * BinaryResources.GetDouble(Code10) / BinaryResources.GetDouble(90)) + soil.Cohesion / d2

        End Function
    End Class

End Module
