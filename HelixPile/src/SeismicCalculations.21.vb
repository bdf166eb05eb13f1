' Computes the seismic soil thrust on one side of a wall section for stage MyN with the
' Machairas–Iskander coefficient, and passes the node pressures on to the wall.
' CALC_EQ_R_Machairas_Iskander picks the side from DR_SIDE and walks the nodes from 0 to iLR_. At
' each node it turns the vertical overburden into a seismic pressure for two spring sets with
' KEFF_R_Machairas_Iskander, and writes sample calculations to tempECHO when the soil layer
' changes. It then integrates the pressures into one thrust, reports it (and records it to XML
' when asked), hands it to EQ_DistributeTrapezoid, and gives EQ_PassToWall the pressures clipped
' at zero. KEFF_R_Machairas_Iskander returns only the seismic increment, the full coefficient less
' the static Coulomb active share, as a fraction of the overburden.
Partial Module SeismicCalculations
    Partial Public Class EquilibriumSolver
        ''' <summary>
        ''' DR_SIDE -1 works on the left soil (AtRestV overburden, ActiveSpringsA/B). Any other
        ''' value works on the right soil (AtRestU less the water force, PassiveSpringsA/B). aSUR is
        ''' passed unchanged to the coefficient as an angle in radians, and the text added to
        ''' tempECHO is prefixed by MySpaceS.
        ''' </summary>
        Public Shared Sub CALC_EQ_R_Machairas_Iskander(ByRef MyN As Integer, ByRef DR_SIDE As Integer, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.FlowSettings, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef tempECHO As String, ByRef MySpaceS As String, ByRef aSUR As Double, ByRef OptRecordXML As Boolean, ByRef MyXML As FormulaFormatting.FractionBuilder)
            Dim iSUR As Integer
            Dim iLR_ As Integer

            Dim C As Double
            Dim F As Double
            Dim SV As Double

            Dim FEQ_L As Double

            ' iLR_ is the last node index, and the arrays below run 0..iLR_, so each loop "To
            ' iLR_" includes that node; nExc keeps the count for EQ_DistributeTrapezoid.
            iLR_ = MyW.NodeCount
            Dim nExc As Integer = iLR_

            iSUR = MyW.RES.bc(MyN)
            Dim YsurL As Double = ModMain.Y_Surface(MyW.RES.x, ST)
            Dim YsurR As Double = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)

            iLR_ = MyW.NodeCount
            ' iSUR keeps the RES.bc node unless the other ground is the lower one. For -1 with the
            ' right ground higher, it becomes the last node. For 1 with the right ground lower, it
            ' becomes the node at the right surface elevation.
            Select Case DR_SIDE
                Case -1 'RETAIN ON LEFT OF SECTION
                    If (YsurR > YsurL) Then
                        'The wall retains on the right side
                        iSUR = MyW.NodeCount()
                        iLR_ = MyW.NodeCount()
                    End If
                Case 1 'RETAIN ON RIGHT OF SECTION
                    If (YsurR < YsurL) Then
                        iSUR = MyW.Find_iAtEL(YsurR)
                        iLR_ = MyW.NodeCount()
                    End If
            End Select
            '
            Dim EQ_IL(iLR_) As Double, EQ_IR(iLR_) As Double, EQ_JL(iLR_) As Double, EQ_JR(iLR_) As Double
            Dim dKxEffL(iLR_) As Double, dKxEffR(iLR_) As Double
            Dim dKyEffL(iLR_) As Double, dKyEffR(iLR_) As Double
            Dim EQ_IL_Temp(iLR_) As Double, EQ_IR_Temp(iLR_) As Double
            Dim K_EQ_R(iLR_) As Double, UWEQ_R(iLR_) As Double
            Dim EQ_JL_SoilResult(iLR_) As Double, EQ_JR_SoilResult(iLR_) As Double 'Net Effective (EQ Soil pressure) - EQ
            ' K_EQ_L takes the set A pressure and UWEQ_L the set B pressure at each node; both
            ' stay zero where the overburden is not positive.
            Dim K_EQ_L(MyW.NodeCount) As Double, UWEQ_L(MyW.NodeCount) As Double  'total pressure
            Dim EQ_JL_WaterResult(iLR_) As Double 'Seismic loads (FWL) - UWEQ
            '
            Dim H As Double
            Dim alL As Double
            Dim alR As Double
            Dim Ysur As Double

            Dim WL_EQ As Double
            '
            ST.GetLeftRightWaterElev(alL, alR, MyW)

            ' Only the size of the horizontal acceleration counts, so either direction gives the
            ' same coefficient; the vertical one enters the coefficient as (1 - aY).
            Dim aX As Double = Math.Abs(ST.EQ_ax)
            Dim aY As Double = ST.EQ_az
            Dim aWALL As Double = aX / (1.0# - aY)

            ' Both factors scale the cohesion and friction angle read from the springs; at 1.0
            ' those values pass through unchanged.
            Dim gamma_Q = 1.0
            Dim gamma_s As Double = 1.0

            Dim isVALID As Boolean
            Dim totKEAA As Integer

            If DR_SIDE = -1 Then
#Region "LEFT SOIL"
                '/ FIND WATER FORCE FROM GROUND WATER TABLE- point of the EQ application
                Ysur = ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).Y
                ' Water above the left ground becomes a force through GWT.Height and ConvG; it
                ' stays 0 when the ground is at or above the water line.
                If (Ysur < alL) Then WL_EQ = (alL - Ysur) * GWT.Height * MyI.ConvG

                For i As Integer = 0 To iLR_
                    SV = MyW.AtRestV(i, MyN) 'Overburden pressures
                    C = MyW.ActiveSpringsA(i).c(MyN) * gamma_s
                    F = MyW.ActiveSpringsA(i).Fr(MyN) * gamma_Q
                    ' A node without positive overburden keeps a zero coefficient, so the product
                    ' after this block gives it zero pressure.
                    If (SV > 0) Then
                        dKxEffL(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        ' A sample is echoed when a new soil index is met, and also at the last
                        ' node. totKEAA keeps the last echoed index, starts at 0 on this side, and
                        ' is shared with set B, so set B is echoed only when its index differs
                        ' from the last one echoed for either set.
                        If MyW.ActiveSpringsA(i).SoilIndex(MyN) <> totKEAA Or i = iLR_ Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            dKxEffL(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                            K_EQ_L(i) = SV * dKxEffL(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective = " & Math.Round(K_EQ_L(i), 3) & " " & MyI.UnitS & vbCrLf & vbCrLf
                            totKEAA = MyW.ActiveSpringsA(i).SoilIndex(MyN)
                        End If
                    End If
                    ' Assigned outside the If so that every node gets a pressure, including those
                    ' with no positive overburden.
                    K_EQ_L(i) = SV * dKxEffL(i)
                    '
                    C = MyW.ActiveSpringsB(i).c(MyN) * gamma_s
                    F = MyW.ActiveSpringsB(i).Fr(MyN) * gamma_Q
                    If (SV > 0) Then
                        dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        If MyW.ActiveSpringsB(i).SoilIndex(MyN) <> totKEAA Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                            UWEQ_L(i) = SV * dKxEffR(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective = " & Math.Round(UWEQ_L(i), 3) & " " & MyI.UnitS & vbCrLf & vbCrLf
                            totKEAA = MyW.ActiveSpringsB(i).SoilIndex(MyN)
                        End If
                    End If
                    UWEQ_L(i) = SV * dKxEffR(i)
                Next i

                '== WATER PRESSURE
                For i As Integer = 0 To iLR_ 'includes surface
                    EQ_JL_WaterResult(i) = Math.Abs(MyW.WaterPressureO(i, MyN)) * dKyEffL(i)
                Next i
#End Region
            Else
#Region "RIGHT SOIL"
                '/ FIND WATER FORCE FROM GROUND WATER TABLE- point of the EQ application
                Ysur = ModMain.Y_Surface(MyW.XCoordinate() + MyW.RES.W, ST)
                If (Ysur < alR) Then WL_EQ = (alR - Ysur) * GWT.Height * MyI.ConvG
                ' Starting at -1 means the first node with positive overburden is echoed for any
                ' soil index other than -1.
                totKEAA = -1
                '
                For i As Integer = 0 To iLR_
                    ' The water force found above is taken off every node's overburden before the
                    ' coefficient is applied.
                    SV = MyW.AtRestU(i, MyN) - WL_EQ 'Overburden pressures
                    C = MyW.PassiveSpringsA(i).c(MyN) * gamma_s
                    F = MyW.PassiveSpringsA(i).Fr(MyN) * gamma_Q
                    If (SV > 0) Then
                        dKxEffL(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        If MyW.PassiveSpringsA(i).SoilIndex(MyN) <> totKEAA Or i = iLR_ Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            ' At an echoed node of set A, the coefficient comes from KEFF_R_SHI,
                            ' which also writes to tempECHO, and that value sets this node's
                            ' pressure.
                            dKxEffL(i) = KEFF_R_SHI(F, C, aX, aY, SV, isVALID, tempECHO, MySpaceS, MyI)
                            K_EQ_L(i) = SV * dKxEffL(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective = " & Math.Round(K_EQ_L(i), 3) & " " & MyI.UnitS & vbCrLf & vbCrLf
                            totKEAA = MyW.PassiveSpringsA(i).SoilIndex(MyN)
                        End If
                    End If
                    K_EQ_L(i) = SV * dKxEffL(i)
                    '
                    C = MyW.PassiveSpringsB(i).c(MyN) * gamma_s
                    F = MyW.PassiveSpringsB(i).Fr(MyN) * gamma_Q
                    If (SV > 0) Then
                        dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                        If MyW.PassiveSpringsB(i).SoilIndex(MyN) <> totKEAA Then
                            tempECHO &= MySpaceS & "* Sample calculation at EL: " & Math.Round(MyW.RES.EL(i), 3) & vbCrLf
                            dKxEffR(i) = KEFF_R_Machairas_Iskander(F, C, aX, aY, SV, isVALID, aSUR, MyW.WaterLoadAw(i))
                            UWEQ_L(i) = SV * dKxEffR(i)
                            tempECHO &= MySpaceS & "*    Seismic pressure: EQ= Sv.eff x Keffective  = " & Math.Round(UWEQ_L(i), 3) & " " & MyI.UnitS & vbCrLf
                            totKEAA = MyW.PassiveSpringsB(i).SoilIndex(MyN)
                        End If
                    End If
                    UWEQ_L(i) = SV * dKxEffR(i)
                Next i

                '== WATER PRESSURE
                For i As Integer = 0 To iLR_ 'includes surface
                    'CALCULAIONS of EQ_wL
                    EQ_JL_WaterResult(i) = Math.Abs(MyW.WaterPressureP(i, MyN)) * dKyEffL(i)
                Next i
#End Region
            End If

            'NEGATIVE OVERBURDEN PRESSURE TREATMENT
            For i As Integer = 0 To iLR_ - 1
                ' The thrust is summed per node interval as its height times half of (set B
                ' pressure at the upper node + set A pressure at the lower node), with negative
                ' sums clipped. Elevations fall as the index rises. Example: EL 10 and 9,
                ' UWEQ_L(i)=2, K_EQ_L(i+1)=4 gives 1 × 6 / 2 = 3.
                Dim DeltaHI As Double = MyW.RES.EL(i) - MyW.RES.EL(i + 1)
                FEQ_L += DeltaHI * Math.Max(UWEQ_L(i) + K_EQ_L(i + 1), 0.0#) / 2.0#
            Next

            tempECHO &= MySpaceS & "*     TOTAL HORIZONTAL SEISMIC THRUST DUE TO SOIL Feqk= " & Math.Round(FEQ_L, 3) & MyI.Pigment & vbCrLf
            ' The XML gets the thrust rounded to MyI.RoundF places, with the unit text force per
            ' length.
            If OptRecordXML Then
                MyXML.Add_SimpleEqual("F", "eqk", Math.Round(FEQ_L, MyI.RoundF), MyI.UnitF & " per " & MyI.UnitL & "(total soil seismic thrust)")
                MyXML.Add_SimpleEqual("H", "", Math.Round(H, 3), MyI.UnitL)
            End If

            ' Spreads the integrated thrust FEQ_L over the nodes from iSUR, using the two node
            ' pressure arrays.
            EQ_DistributeTrapezoid(ST, MyW, iSUR, H, FEQ_L, iLR_, nExc, tempECHO, MySpaceS, K_EQ_L, UWEQ_L, MyI, OptRecordXML, MyXML)
            '
            'FIND SURCHARGE IN ZONE ABOVE SURFACE
            Dim dSurchAbove As Double = 1.0
            Dim YsurSide As Double
            Dim YwaterSide As Double
            Dim yLsurcharge As Double
            Dim yRsurcharge As Double
            Dim iLRsurcharge As Integer
            ' Both sides take the same surcharge level, RES.Top less RES.L; they differ only in
            ' the ground and water elevation they read.
            If DR_SIDE = -1 Then '//RETAIN ON LEFT OF SECTION
                YsurSide = ModMain.Y_Surface(MyW.RES.x, ST)
                iLRsurcharge = MyW.NodeCount()
                YwaterSide = alL
                yLsurcharge = MyW.RES.Top - MyW.RES.L
                yRsurcharge = yLsurcharge
            ElseIf DR_SIDE = 1 Then
                YsurSide = ModMain.Y_Surface(MyW.RES.x + MyW.RES.W, ST)
                iLRsurcharge = MyW.NodeCount()
                YwaterSide = alR
                yLsurcharge = MyW.RES.Top - MyW.RES.L
                yRsurcharge = yLsurcharge
            End If
            nExc = MyW.NodeCount()

            ' Height of water standing above the ground on the chosen side, clipped at 0 when the
            ' water is lower.
            Dim YaboveL As Double = Math.Max((YwaterSide - YsurSide), 0)
            Dim YaboveR As Double = Math.Max((yRsurcharge - yLsurcharge), 0)
            For i As Integer = 0 To iLR_
                ' These arrays start as zeros, so each result is that node's pressure clipped at
                ' zero.
                EQ_JL_SoilResult(i) = Math.Max(K_EQ_L(i) + EQ_JL_SoilResult(i), 0)
                EQ_JR_SoilResult(i) = Math.Max(UWEQ_L(i) + EQ_JR_SoilResult(i), 0)
            Next i
            ' The wall receives the clipped pressures of both spring sets for stage MyN and side
            ' DR_SIDE.
            EQ_PassToWall(MyW, MyN, DR_SIDE, EQ_JL_SoilResult, EQ_JR_SoilResult, ST, iLR_)

        End Sub

        '== CALCULATE EQ DATA FOR RIGHT SIDE ================================================================="
        'M-0 active earth pressure coefficient
        Public Shared Function KEFF_R_Machairas_Iskander(ByRef F As Double, ByRef C As Double, ByRef aX As Double, ByRef aY As Double, ByRef GZ1 As Double,
                                                         ByRef isVALID As Boolean,
                                                         ByRef aSUR As Double, ByRef aWALL As Double) As Double
            Dim aiae As Double
            Dim Keae As Double
            Dim KeaeCoul As Double
            Dim aPsi As Double
            '
            Dim yFR As Double = Math.PI / 2.0# - aWALL
            isVALID = False
            ' Any exception leaves aPsi at its default 0, so the function returns 0 instead of
            ' throwing.
            Try
                '
                aiae = Math.Atan(aX / (1.0# - aY))
                Dim dNR As Double = GZ1 * Math.Cos(aSUR) * Math.Cos(aSUR + aiae) * (1.0# - aY) / Math.Cos(aiae) + C * Math.Cos(F) * Math.Sin(F)
                'sqrt       C**2*Cos(F)**2+2*Y*Cz*Cos(F)*Ca*Cos(S+A)*(1-ky)*Sin(F)/Cos(A)+Y**2*Cz**2*Ca**2*(1-ky)**2*(Cos(S+A)**2-Cos(F)**2)/Cos(A)**2
                Dim dRT As Double = Math.Pow((GZ1 * Math.Cos(aSUR) * (1.0# - aY)), 2) * (Math.Pow(Math.Cos(aSUR + aiae), 2) - Math.Pow(Math.Cos(F), 2)) / Math.Pow(Math.Cos(aiae), 2) +
                    Math.Pow(C * Math.Cos(F), 2) + 2.0# * C * GZ1 * Math.Cos(F) * Math.Sin(F) * Math.Cos(aSUR) * Math.Cos(aSUR + aiae) * (1.0# - aY) / Math.Cos(aiae)
                ' A negative radicand gives NaN with no exception, and the NaN carries through dQ,
                ' dX and Keae until the NaN check below.
                dRT = Math.Sqrt(dRT)
                ' F is used as an angle in radians here, as everywhere in this function.
                Dim dQ As Double = (dNR - dRT) / Math.Pow(Math.Cos(F), 2)
                'EX4: CALCULATE MACHAIRAS - ISKANDER SOIL PRESSURE
                'B=(2*Cos(A)*Cos(S+A)*Q/(Cos(S)*(1-ky)*Cz)-1)*Sin(2*(S-Phi)) + Sin(2*(A+Phi))
                Dim dY As Double = (2.0# * Math.Cos(aiae) * Math.Cos(aSUR + aiae) * dQ / (Math.Cos(aSUR) * (1.0# - aY) * GZ1) - 1.0#) * Math.Sin(2.0# * (aSUR - yFR)) + Math.Sin(2.0# * (aiae + yFR))
                'A=(2*Cos(A)*Cos(S+A)*Q/(Cos(S)*(1-ky)*Cz)-1)*(Cos(S-Phi))^2+(Sin(A+Phi))^2
                dRT = (2.0# * Math.Cos(aiae) * Math.Cos(aSUR + aiae) * dQ / (Math.Cos(aSUR) * (1.0# - aY) * GZ1) - 1.0#) * Math.Pow(Math.Cos(aSUR - yFR), 2) + Math.Pow(Math.Sin(aiae + yFR), 2)
                'X=atan(B/(2*A))
                Dim dX As Double = Math.Atan(dY / (2.0# * dRT))
                'KAEX = Cos(S)*(1-ky)*((Sin(A+Phi))^2-(Cos(S-Phi))^2)/(Cos(X)*Cos(S+A)*Cos(A))+2*Q*(Cos(S-Phi))^2/(Cz*Cos(X))
                Keae = Math.Cos(aSUR) * (1.0# - aY) * (Math.Pow(Math.Sin(aiae + yFR), 2) - Math.Pow(Math.Cos(aSUR - yFR), 2)) / (Math.Cos(dX) * Math.Cos(aSUR + aiae) * Math.Cos(aiae)) + 2.0# * dQ * Math.Pow(Math.Cos(aSUR - yFR), 2) / (GZ1 * Math.Cos(dX))
                'KAEX=KAEX*Cos(X+Phi)
                Keae *= Math.Cos(dX + yFR)
                ' A negative coefficient returns 0 at once and skips the Coulomb step; a NaN fails
                ' this test and goes on to the next check.
                If (Keae < 0) Then
                    KEFF_R_Machairas_Iskander = 0.0#
                    Exit Function
                End If
                ' With Keae set to 0, aPsi below becomes -KeaeMK / GZ1, which is at most 0 and is
                ' clipped to 0.
                If Double.IsNaN(Keae) Then
                    Keae = 0
                End If
                'calculate Coulomb active earth pressure at AY
                KeaeCoul = MODsoils.Coulomb_Ka(F, aWALL, aSUR, dX, True, True)

                'CALCULATE COMPONENT CONTRIBUTED BY DISPLACEMENT THRESHHOLD5
                Dim KeaeMK As Double = Math.Max(GZ1 * KeaeCoul - 2.0# * C * Math.Sqrt(KeaeCoul), 0.0)
                '2. CALCULATE EFFECTIVE EQ Keae
                aPsi = (Keae * GZ1 - KeaeMK) / GZ1
                ' Example with GZ1 = 100, Keae = 0.5, KeaeCoul = 0.3. With C = 0, KeaeMK = 30 and
                ' aPsi = (50 - 30) / 100 = 0.2. With C = 10, KeaeMK = 30 - 20 × 0.548 ≈ 19.05 and
                ' aPsi ≈ 0.31.
                aPsi = Math.Max(aPsi, 0.0#)
            Catch ex As Exception
            End Try
            ' The caller multiplies this fraction by the node's overburden to get the seismic
            ' pressure.
            KEFF_R_Machairas_Iskander = aPsi
        End Function
    End Class
End Module
