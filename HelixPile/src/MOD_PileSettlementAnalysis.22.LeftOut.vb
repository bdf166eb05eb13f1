' Computes plate capacities for helical and related piles from penetrometer and cone data, soil
' layers and water levels, and runs the settlement analysis for each active stage.
' CalculatePlateCapGEO_ULT_DCP fills the per-stage arrays of a HelicPlateResults record, including
' V_SVE. LimitTensionToPercentOfVerticalEffectiveStress reads V_SVE back to cap tension, so on
' that path it must follow the capacity call for the same stage index. SetCylinderStrenghtToZero
' clears tf_cylinder outside the plate span, and the equivalent-phi overloads and
' Return_InstallationTorque weight or integrate tf_cylinder, so running it first changes their
' results. PerformSettlementAnalysis dispatches each active stage by pile type, and
' SettlementAnalysis_PassCriticalValuesToDS reduces the stored criteria to one governing result.
Partial Module MOD_PileSettlementAnalysis

    Partial Public Class PileAnalysisCalculator

        ''' <summary>
        ''' Returns the compression capacity of one plate for stage MyN and also returns the tension
        ''' capacity through Q1T. Both are the averaged bearing pressure over a zone of length Le
        ''' times the plate area Ah. The zone lies below the plate for compression and above it for
        ''' tension. The method stores soil, stiffness, strength, effective stress and both
        ''' capacities into P's arrays at index MyN.
        ''' </summary>
        Public Function CalculatePlateCapGEO_ULT_DCP(ByRef P As HelicPlateResults, ByRef MyN As Integer, ByRef ST As StageListHelpers.StageSettings, ByRef GWT As FlowBoundaryHelpers.AnalysisOptions, ByRef MyB As BoringHelpers.Boring, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet, ByRef DS1 As SummaryTableBuilder.DesignSection, ByRef UseCustomLineMode As Boolean, ByRef SP As Helical_Pile, ByRef SPTrec As DCP_Record, ByRef SPTbearingAssume As SptAnalysis.SPT_Bearing_Analysis, ByRef Q1T As Double, ByRef MyXL As FormulaFormatting.FractionBuilder, ByRef MyDES As String, ByRef HA As Helical_Analysis_Settings, ByRef P3 As CountryLookup.ProjectModel) As Double
            Dim Out As Double

            ' Q1T is a ByRef output, so it is cleared before any early use and any caller sees
            ' zero until tension is computed.
            Q1T = 0  'this has to be on top

            '///GET Layer data/////////////////////////////
            Dim tMySoil As New EarthPressure.SoilLayer2
            tMySoil = ModMain.SoilAt_XYZ(MyN, P.X, P.Z, DS1, MyB, MySoils, tempUserCode, False, UseCustomLineMode, False, False, P3)


            '******SOIL and WATER LAYER properties*****
            Dim c1 As Double = If(DS1.ProjectInfo.UnitSystem >= 2, MOD_3D_Project.GeneralInfo.ConvC, 1000)
            ' Cohesion is divided by ConvC when UnitSystem is 2 or more, otherwise by 1000.
            Dim c As Double = tMySoil.Cohesion / c1
            Dim FR As Double
            FR = tMySoil.FrictionAngle * (Math.PI / 180)

            ' A failed store into P.MySL(MyN) is ignored here, but the later EurRatio write at the
            ' end of the method uses the same slot.
            Try
                P.MySL(MyN) = tMySoil
            Catch ex As Exception
            End Try


            Dim Uat As Double, EL_WT As Double, EL_Ground As Integer
            Uat = MODwater.Water_UatXYZ(MyN, DS1, P.X, P.Z, 0, DS1.ProjectInfo)
            EL_WT = MODwater.Water_EL(MyN, P.X, DS1, EL_Ground)
            '******END SOIL and WATER LAYER properties*****

            'GEO-encastre tip shear zone
            Dim SoilH As Double = 2.0
            If SP.IsHelical Then
                SoilH = 1.5
            End If
            ' Le is the plate diameter times ConvDX times 1.5 for helical piles or 2.0 otherwise.
            ' For example, a 0.3 diameter helical plate with ConvDX = 1 gives Le = 0.45.
            Dim Le As Double = P.D * DS1.ProjectInfo.ConvDX * SoilH

            Dim OVB_EFF_Z As Double = ModMain.SVE(MyN, P.X, P.Z, EL_WT, Uat, MyB, True, DS1.ProjectInfo.UnitSystem, MySoils, DS1, True, UseCustomLineMode, SoilCodeDefaults.Columns(0), False, P3)

            Dim XX As String
            XX = "For compression: Examine DCP N10 counts from El. " & Math.Round(P.Z, 3) & MOD_3D_Project.GeneralInfo.UnitL & " to El. " & Math.Round(P.Z - Le, 3) & MOD_3D_Project.GeneralInfo.UnitL
            MyXL.Add_SimpleText(XX)

            Dim MyTempE As Double, MyTempG As Double, MyTempEur As Double
            Dim MyTempE_Tens As Double, MyTempG_Tens As Double

            Dim av_Nblows As Double
            ' A positive Le averages downward from P.Z for compression. The tension call below
            ' passes -Le to average upward over the same length.
            av_Nblows = SPTrec.GetAverageBearingPressure(MyN, DS1, ST, MyB, MySoils, tempUserCode, SPTbearingAssume, P.Z, P.X, 2, Le, UseCustomLineMode, True,
                                            MyTempE, MyTempG, P.MyNSPT(MyN), MyXL, SP.PileInstallMethod, MyTempEur, P3)
            XX = "For tension: Examine DCP blow counts from El. " & Math.Round(P.Z, 3) & MOD_3D_Project.GeneralInfo.UnitL & " to El. " & Math.Round(P.Z + Le, 3) & MOD_3D_Project.GeneralInfo.UnitL
            MyXL.Add_SimpleText(XX)

            Q1T = SPTrec.GetAverageBearingPressure(MyN, DS1, ST, MyB, MySoils, tempUserCode, SPTbearingAssume, P.Z, P.X, 2, -Le, UseCustomLineMode, True,
                                            MyTempE_Tens, MyTempG_Tens, P.MyNSPT_TENS(MyN), MyXL, SP.PileInstallMethod, MyTempEur, P3)

            '//////////////////////////
            Dim FoS1 As Double
            ' The ratio plus one is only reported and stored in nQ. When the effective stress is
            ' zero or negative, both pressures are zeroed, so both capacities become 0 and FoS1
            ' keeps its default of 0.
            If OVB_EFF_Z > 0 Then
                FoS1 = av_Nblows / OVB_EFF_Z + 1
                MyXL.Add_OneParameterMergeTwoParameterFraction("N", "q", "1", "", "+", "q", "comp", GREEK_Sigma, "ve", Math.Round(FoS1, 3), " for reference, not used")
            Else
                av_Nblows = 0
                Q1T = 0
            End If

            ' The pressures are converted to forces by the plate area. For example, an averaged
            ' pressure of 200 on Ah = 0.07 gives Out = 14.
            Out = av_Nblows * P.Ah
            Q1T = Q1T * P.Ah

            '//////////////////////////
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Comp", "q", "comp.ULT", "A", "PL", Math.Round(Out, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            MyXL.Add_TwoParameterMultiply("Q", MyDES & ".ULT.Tension", "q", "tension.ULT", "A", "PL", Math.Round(Q1T, 3), MOD_3D_Project.Project3D.GeneralInfo.UnitS)

            P.Esoil(MyN) = MyTempE
            P.Gsoil(MyN) = MyTempG
            P.MySL(MyN).EurRatio = MyTempEur
            P.PHI(MyN) = Math.Round(FR * 180 / Math.PI, 3)
            P.c(MyN) = c
            P.nQ(MyN) = FoS1
            P.V_SVE(MyN) = OVB_EFF_Z
            P.CAPGEOULT(MyN) = Out
            P.CAPGEOULT_TENS(MyN) = Q1T

            Return Out
        End Function
        ''' <summary>
        ''' Caps the stored tension capacity of stage MyN at a percentage of the vertical effective
        ''' stress at the plate times the plate area, and writes the steps to MyXL. It relies on
        ''' V_SVE(MyN) and CAPGEOULT_TENS(MyN) already being filled.
        ''' </summary>
        Public Sub LimitTensionToPercentOfVerticalEffectiveStress(ByRef p As HelicPlateResults,
                                                                  ByRef MyN As Integer,
                                                                  ByRef HA As Helical_Analysis_Settings,
                                                                  ByRef MyXL As FormulaFormatting.FractionBuilder)
            ' For example, V_SVE = 100 with PercentMaxUpliftSVE = 50 gives qu_cap = 50. With Ah =
            ' 0.07, Q_cap = 3.5.
            Dim qu_cap As Double = p.V_SVE(MyN) * HA.PercentMaxUpliftSVE / 100
            MyXL.Add_SimpleText("Max bearing pressure set as percentage of vertical effective stress at plate:")
            MyXL.Add_SimpleEqual(GREEK_Sigma, "v.eff", Math.Round(p.V_SVE(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF + 2), MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            MyXL.Add_TwoParameterMultiply("q",
                                          "u.Tension.max",
                                          Math.Round(HA.PercentMaxUpliftSVE / 100, 3),
                                          "",
                                          GREEK_Sigma,
                                          "v.eff",
                                          Math.Round(qu_cap, MOD_3D_Project.Project3D.GeneralInfo.RoundF + 2),
                                          MOD_3D_Project.Project3D.GeneralInfo.UnitS)
            Dim Q_cap As Double = p.Ah * qu_cap
            MyXL.Add_TwoParameterMultiply("Q",
                                          "u.Tension.max",
                                          "A",
                                          "h",
                                          "q",
                                          "u.Tension.max",
                                          Math.Round(Q_cap, MOD_3D_Project.Project3D.GeneralInfo.RoundF),
                                          MOD_3D_Project.Project3D.GeneralInfo.UnitF)
            ' The cap only ever lowers the value. An existing tension capacity of 5 becomes 3.5 in
            ' the example above, while 2 would stay 2.
            p.CAPGEOULT_TENS(MyN) = Math.Min(p.CAPGEOULT_TENS(MyN), Q_cap)
            MyXL.Add_SimpleEqual("Q",
                                 "u.Tension",
                                 Math.Round(p.CAPGEOULT_TENS(MyN), MOD_3D_Project.Project3D.GeneralInfo.RoundF),
                                 MOD_3D_Project.Project3D.GeneralInfo.UnitF)
        End Sub
        ''' <summary>
        ''' Sets the averaging window around a plate at MyDepth for the Eslami-Fellenius cone
        ''' method. By default the window runs 8D above and 4D below, both scaled by the absolute
        ''' sine of the pile angle. A horizontal pile gives a zero-length window, and every depth is
        ''' floored at 0.
        ''' </summary>
        Public Sub GetCPT_EslamiFellenius_DepthAboveAndBelowTip(ByRef CPTrec As CptAnalysis.CptSounding, ByRef P As HelicPlateResults, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef MyDepth As Double, ByRef MyDepthAbove As Double, ByRef MyDepthBelow As Double, ByRef HP As Helical_Pile)
            Dim D As Double = P.D * MyI.ConvDX
            Dim FACTOR As Double = 8

            MyDepthAbove = Math.Max(0, MyDepth - (FACTOR * D * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180))))
            MyDepthBelow = Math.Max(0, MyDepth + (4 * D * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180))))

            Dim CheckDepthTop As Double, CheckDepthBottom As Double

            ' A separate check window runs 4D above and 1.5D below, used only to decide whether
            ' the upper limit should shrink.
            CheckDepthTop = Math.Max(0, MyDepth - (4 * D * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180))))
            CheckDepthBottom = Math.Max(0, MyDepth + (1.5 * D * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180))))

            Dim qtTOP As Double, qtTIP As Double, qtBOT As Double
            CPTrec.Findaverage_qt(CheckDepthTop, MyDepth, qtTOP) 'don't consider resistance near the top of the tip as tip resistance
            CPTrec.Findaverage_qt(MyDepth, MyDepthBelow, qtTIP) 'consider resistance known to be at the helix tip
            CPTrec.Findaverage_qt(MyDepth, CheckDepthBottom, qtBOT)
            ' When cone resistance both above and just below the plate clearly exceeds the
            ' resistance at the tip, the upper limit shrinks to 2D. For example, take D = 0.3, a
            ' vertical pile and depth 10. If qtTOP = 12, qtTIP = 10 and qtBOT = 13, then 12 > 11
            ' and 13 > 12.5, so MyDepthAbove moves from 7.6 to 9.4.
            If qtTOP > (1.1 * qtTIP) And qtBOT > (1.25 * qtTIP) Then
                FACTOR = 2
                MyDepthAbove = Math.Max(0, MyDepth - (FACTOR * D * Math.Abs(Math.Sin(HP.Angle * Math.PI / 180))))
            End If
        End Sub
        ''' <summary>
        ''' Returns compression and uplift resistance factors as averages of the per-soil-type
        ''' factors, weighted by each stress point's tf_cylinder. For example, weights 10 and 30
        ''' with factors 0.5 and 0.7 give (5 + 21) / 40 = 0.65. When every weight is zero, PHIcomp
        ''' and PHItens keep their incoming values.
        ''' </summary>
        Public Sub ReturnEquivalentPhi_AASHTOtype(ByRef PHIcomp As Double, ByRef PHItens As Double, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PR As SoilCodeDefaults.PileResistanceFactor, ByRef AASHTO_PILETYPE As Integer, ByRef SideShearMethod1 As Integer)

            Dim num As Double, denom As Double, denom_tens As Double
            Dim i As Integer
            For i = 0 To STRP.SL.GetUpperBound(0)
                num = num + STRP.tf_cylinder(i) * PR.Return_SideResist(STRP.SL(i).SoilType, AASHTO_PILETYPE, SideShearMethod1)
                denom_tens = denom_tens + STRP.tf_cylinder(i) * PR.Return_SideResistUplift(STRP.SL(i).SoilType, AASHTO_PILETYPE, SideShearMethod1)
                denom = denom + STRP.tf_cylinder(i)
            Next i

            If denom > 0 Then
                PHIcomp = num / denom
                PHItens = denom_tens / denom
            End If

        End Sub
        ''' <summary>
        ''' Same weighted average, but only over stress points whose distance from the first point
        ''' does not exceed Llimit.
        ''' </summary>
        Public Sub ReturnEquivalentPhi_AASHTOtype(ByRef PHIcomp As Double, ByRef PHItens As Double, ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef PR As SoilCodeDefaults.PileResistanceFactor, ByRef AASHTO_PILETYPE As Integer, ByRef SideShearMethod1 As Integer, ByRef Llimit As Double)

            Dim num As Double, denom As Double, denom_tens As Double
            Dim i As Integer
            For i = 0 To STRP.SL.GetUpperBound(0)
                ' The loop stops at the first point past Llimit, so later points are skipped even
                ' if they lie closer. Distances are expected to grow along the array.
                If StressPointDistanceFromStart(i, STRP) > Llimit Then
                    Exit For
                End If
                num = num + STRP.tf_cylinder(i) * PR.Return_SideResist(STRP.SL(i).SoilType, AASHTO_PILETYPE, SideShearMethod1)
                denom_tens = denom_tens + STRP.tf_cylinder(i) * PR.Return_SideResistUplift(STRP.SL(i).SoilType, AASHTO_PILETYPE, SideShearMethod1)
                denom = denom + STRP.tf_cylinder(i)
            Next i

            If denom > 0 Then
                PHIcomp = num / denom
                PHItens = denom_tens / denom
            End If

        End Sub
        ''' <summary>
        ''' Keeps tf_cylinder only on stress points between the distances of the last plate (iTip)
        ''' and the first plate, measured from stress point 0. A single-plate pile gets no cylinder
        ''' resistance at all.
        ''' </summary>
        Public Sub SetCylinderStrenghtToZero(ByRef STRP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile)

            'THIS IS CONSISTENT WITH CYLINDER SIDE SHEAR METHOD
            'NEXT SETS THE CYLINDER UNIT SIDE RESISTANCE TO ZERO 
            'JUST IN CASE CARRIED OVER

            If HP.MyPlates.GetUpperBound(0) = 0 Then
                For i = 0 To STRP.X.GetUpperBound(0)
                    STRP.tf_cylinder(i) = 0
                Next i
                Exit Sub
            End If

            Dim iTip As Integer = HP.MyPlates.GetUpperBound(0)
            Dim [iS] As Integer
            Dim Xo As Double = STRP.X(0), Zo As Double = STRP.Z(0)
            Dim DistanceTip As Double = Math.Sqrt(((HP.MyPlates(iTip).X - Xo) ^ 2) + ((HP.MyPlates(iTip).Z - Zo) ^ 2) + (HP.MyPlates(iTip).Y - STRP.Y(0)) ^ 2)
            Dim DistanceTop As Double = Math.Sqrt(((HP.MyPlates(0).X - Xo) ^ 2) + ((HP.MyPlates(0).Z - Zo) ^ 2) + (HP.MyPlates(0).Y - STRP.Y(0)) ^ 2)
            Dim iS_START As Integer

            ' iS_START becomes the last index at or within DistanceTip. If no point lies beyond
            ' DistanceTip, it stays 0.
            For [iS] = 0 To STRP.X.GetUpperBound(0)
                If StressPointDistanceFromStart([iS], STRP) > DistanceTip Then
                    iS_START = [iS] - 1
                    Exit For
                End If
            Next [iS]

            Dim iS_END As Integer
            iS_END = STRP.X.GetUpperBound(0)

            ' iS_END becomes the first index at or beyond DistanceTop, found by scanning back from
            ' the end. For points at 0, 0.5, …, 3.0 with DistanceTip 0.8 and DistanceTop 2.2,
            ' iS_START = 1 and iS_END = 5, so only the points at 1.0, 1.5 and 2.0 keep their
            ' value.
            For [iS] = STRP.X.GetUpperBound(0) To iS_START Step -1
                If StressPointDistanceFromStart([iS], STRP) < DistanceTop Then
                    iS_END = [iS] + 1
                    Exit For
                End If
            Next [iS]

            ' When iS_START is 0 nothing is cleared at this end, and when iS_END equals the last
            ' index nothing is cleared at the other end.
            If iS_START > 0 Then
                For [iS] = 0 To iS_START
                    STRP.tf_cylinder([iS]) = 0
                Next [iS]
            End If

            If iS_END < STRP.X.GetUpperBound(0) Then
                For [iS] = iS_END To STRP.X.GetUpperBound(0)
                    STRP.tf_cylinder([iS]) = 0
                Next [iS]
            End If


        End Sub
        ''' <summary>
        ''' Estimates installation torque by integrating, along the stress points, the side
        ''' resistance acting on a circumference of width w at lever arm w/2. The integral runs only
        ''' between the nearest and farthest plate distances. With a single plate no value is
        ''' assigned, so the function returns 0.
        ''' </summary>
        Public Function Return_InstallationTorque(ByRef H As Helical_Anchor, ByRef DS As SummaryTableBuilder.DesignSection, ByRef SP As MOD_HelicalPileResults.StressPoint, ByRef HP As Helical_Pile) As Double

            Dim D As Double = H.Dp
            Dim Conv As Double = DS.ProjectInfo.ConvDX
            Dim iTip As Integer = HP.MyPlates.GetUpperBound(0)
            'make running array of X values and side shear
            If iTip = 0 Then

            Else
                Dim nx As Integer = SP.Z.GetUpperBound(0)
                Dim X(nx), f_side(nx) As Double
                Dim X_p(iTip), d_p(iTip) As Double, i_p As Integer
                Dim Sholder_Width As Double

                Sholder_Width = D * Conv 'width of influence of sholder wire - assume that similar to average thickness of friction block width of pile

                ' The plate order is reversed so that index 0 holds plate iTip, the one nearest
                ' stress point 0. This keeps X_p rising with index for the lookup and the
                ' integration limits.
                For i_p = iTip To 0 Step -1
                    Dim i As Integer = iTip - i_p
                    X_p(i) = Math.Sqrt(((SP.X(0) - HP.MyPlates(i_p).X) ^ 2) + ((SP.Z(0) - HP.MyPlates(i_p).Z) ^ 2) + ((SP.Y(0) - HP.MyPlates(i_p).Y) ^ 2))
                    d_p(i) = HP.MyPlates(i_p).D * Conv
                Next i_p

                Dim i_x As Integer

                For i_x = 0 To nx
                    X(i_x) = StressPointDistanceFromStart(i_x, SP)
                    ' Points before the first plate or past the last take that plate's diameter.
                    ' Points in between get their width from Find_VALatX over the plate distance
                    ' and diameter pairs. Every width is then raised to at least Sholder_Width.
                    If X(i_x) <= X_p(0) Then
                        f_side(i_x) = d_p(0)
                    ElseIf X(i_x) >= X_p(iTip) Then
                        f_side(i_x) = d_p(iTip)
                    Else
                        Find_VALatX(X_p, d_p, X(i_x), f_side(i_x), 0)
                    End If

                    f_side(i_x) = Math.Max(f_side(i_x), Sholder_Width)
                Next i_x

                ' The end points are then forced to distance 0 and HP.Lfix, with the end plate
                ' widths, overriding the computed values for those two points.
                X(0) = 0
                f_side(0) = Math.Max(d_p(0), Sholder_Width)
                X(nx) = HP.Lfix
                f_side(nx) = Math.Max(d_p(iTip), Sholder_Width)

                Dim Atorque(nx) As Double, Angletorque(nx) As Double
                Angletorque(0) = 0
                ' Each angle comes from the change in radius between neighbouring points, and its
                ' cosine scales the resistance. The first point has no predecessor and uses 0.
                For i_x = 1 To nx
                    Angletorque(i_x) = FindAnglefromX(X(i_x - 1), f_side(i_x - 1) / 2, X(i_x), f_side(i_x) / 2)
                Next i_x

                For i_x = 0 To nx
                    ' Cylinder resistance is used where it is positive, otherwise shaft
                    ' resistance. For example, w = 0.3, tf = 50 and angle 0 give 0.3 × 50 × π ×
                    ' 0.15 ≈ 7.07 per unit length.
                    If SP.tf_cylinder(i_x) > 0 Then
                        'use outside edge of pile with circumference of cylinder - assume a leading edge
                        Atorque(i_x) = (f_side(i_x) * SP.tf_cylinder(i_x) * Math.PI * Math.Abs(Math.Cos(Angletorque(i_x))) * f_side(i_x) / 2)

                    Else
                        'use outside edge of pile with circumference of cylinder - assume a leading edge
                        Atorque(i_x) = (f_side(i_x) * SP.tf_shaft(i_x) * Math.PI * Math.Abs(Math.Cos(Angletorque(i_x))) * f_side(i_x) / 2)

                    End If
                Next i_x

                Return_InstallationTorque = Integral_Array(X, Atorque, X_p(0), X_p(iTip))
            End If


        End Function
        ''' <summary>
        ''' Returns the weight of a soil cone above a plate, built by stepping along the pile axis
        ''' and widening the cone by the friction angle each step. It returns 0 when the starting
        ''' stress is not positive, when no ground intersection is found, or when the ground is not
        ''' above the plate.
        ''' </summary>
        Public Function ConeWedgeWeightResistance(ByRef p As HelicPlateResults,
                                                  ByRef HP As Helical_Pile,
                                                  ByRef DS As SummaryTableBuilder.DesignSection,
                                                  ByRef MyN As Integer,
                                                  ByRef MySoils As List(Of EarthPressure.SoilLayer2),
                                                  ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                  ByRef HA As Helical_Analysis_Settings,
                                                  ByRef P3 As CountryLookup.ProjectModel) As Double

            'CREATES SHARED PATH FOR POTENTIAL FAILURE ENVELOPE FOR CONE
            'IF SOIL DIT IS > HELIX DIA, ASSUMES SOI BETWEEN HELIX AND SHEAR SURFACE IS EFFECTIVELY REMOUVED DUE TO HELIX ROTATION

            Dim Uat As Double = MODwater.Y_water(MyN, DS.Stages(MyN).WaterData, p.X, p.X)
            Dim Q1Lim As Double = 0.0
            Dim WedgeArea As Double = ModMain.SVE(MyN, p.X, p.Z, Uat, Q1Lim, P3.Borings(DS.BoringIndex), False, DS.ProjectInfo.UnitSystem,
                                    MySoils, DS, False, DS.UseCustomLineMode, tempUserCode, False, P3)


            ' WedgeArea holds the stress value returned by SVE. Dividing it by the height to the
            ' surface, below, gives the average unit weight used as sa on entry to the loop.
            If WedgeArea <= 0 Then Return 0


            Dim ShearSurfaceEl As Double
            ' A pile whose angle has a sine that rounds to 1 is treated as vertical and takes the
            ' ground elevation at its X. Other angles intersect a line through the plate at slope
            ' tan(angle) with the stage geometry.
            If Math.Round(Math.Sin(ToRadians(HP.Angle)), 2) = 1 Then
                ShearSurfaceEl = ModMain.Y_SurfaceGeneral(MyN, p.X, DS)
            Else
                Dim MyM As Double = Math.Tan(ToRadians(HP.Angle))
                Dim OutX As Double, OutY As Double
                If Not ModMain.Find_Line_StageIntersection(True, p.X, p.Z, MyM, DS.Stages(MyN), OutX, OutY) Then Return 0
                ShearSurfaceEl = OutY
            End If
            If ShearSurfaceEl <= p.Z Then Return 0

            Dim D As Double = p.D * DS.ProjectInfo.ConvDX

            ' Without the uplift diameter method, the cone width is effectively unlimited at 1000
            ' plate diameters.
            Dim MaxWidth As Double = 1000 * D
            If HA.UpliftDiameterMethod = 1 Then MaxWidth = HA.UpliftDiameterLimit * D
            Dim dZ As Double = 0.5
            If DS.ProjectInfo.UnitSystem > 1 Then dZ = 0.25


            Dim dZ0 As Double = dZ
            Dim X As Double = p.X, Y As Double = p.Z
            Dim W As Double = D, sa As Double = WedgeArea / Math.Abs(ShearSurfaceEl - p.Z), Pw As Double = 0.0, dhWall As Double


            Dim RAD_UNIT As Double
            ' The loop ends only when a step reaches soil whose unit weight, as used here, is
            ' zero. ShearSurfaceEl affects only the early exits and the starting sa.
            Do While sa > 0
                Dim MySoil As New EarthPressure.SoilLayer2
                'SIMPLY TREATS AS HELICAL PLATE
                X = X + dZ * Math.Cos(ToRadians(HP.Angle))
                Y = Y + dZ * Math.Sin(ToRadians(HP.Angle))
                MySoil = ModMain.SoilAt_XYZ(MyN, X, Y, DS, P3.Borings(DS.BoringIndex), MySoils, tempUserCode, True, DS.UseCustomLineMode, False, False, P3)


                RAD_UNIT = MySoil.FrictionAngle * Math.PI / 180
                ' Soil of type 1 with no friction angle spreads at 45°.
                If MySoil.FrictionAngle = 0 And MySoil.SoilType = 1 Then
                    RAD_UNIT = 45 * Math.PI / 180
                End If


                ' The width grows by 2·dZ·tan(phi), one side each. With dZ = 0.5 and phi = 30°,
                ' that adds 0.577.
                dZ0 = 2 * dZ * Math.Tan(RAD_UNIT)
                ' Below the water level the weight is the total unit weight minus DS.Water.Height,
                ' floored at 0. Above the water level the dry unit weight replaces it.
                sa = Math.Max(MySoil.UnitWeightTotal - DS.Water.Height, 0)

                W = W + dZ0
                W = Math.Min(W, MaxWidth)

                Uat = MODwater.Y_water(MyN, DS.Stages(MyN).WaterData, X, Y)
                If Y > Uat Then sa = MySoil.UnitWeightDry

                ' Slice weight is π/4 times the mean of W² and D², times dZ times the unit weight.
                ' For example, D = 0.3, W = 0.877, dZ = 0.5 and sa = 18 give about 3.04.
                dhWall = 45 * Math.PI / 180 * (W ^ 2 + D ^ 2) * dZ * sa * 0.5
                Pw = Pw + dhWall
            Loop
            Pw = Pw * DS.ProjectInfo.ConvG


            Return Pw

        End Function

        ''' <summary>
        ''' Runs the settlement analysis for each active stage whose settings request it, choosing
        ''' helical, non-helical or stone-column code by SP.GeneralType. Other type values do
        ''' nothing. HA must have an entry for every index of RES.IsActive.
        ''' </summary>
        Public Sub PerformSettlementAnalysis(ByRef tempSoils As List(Of EarthPressure.SoilLayer2),
                           ByRef SP As Helical_Pile,
                           ByRef DS As SummaryTableBuilder.DesignSection,
                           ByRef HA As List(Of Helical_Analysis_Settings),
                           ByRef RES As HelicalPileResults,
                           ByVal OptIncludeExternalRC As Boolean)

            Dim TempCode As New SoilCodeDefaults.SoilCodeSet
            Call Reset_SoilCode(TempCode)
            Dim ISuplift As Boolean
            Dim NumCode As Integer = DS.Return_UserCodeIndex
            For i = 0 To RES.IsActive.GetUpperBound(0)
                If RES.IsActive(i) = True Then
                    Call DS.Return_TempUserCode(i, NumCode, TempCode)
                    If HA(i).PerformSettlementAnalysis Then
                        'check if total compressive load is non-zero
                        If RES.Fx(i) >= 0 Then
                            ISuplift = False
                            'check if total compressive load is zero and total tension load is negative
                            If RES.Fx(i) = 0 AndAlso RES.FxTension(i) < 0 Then
                                ISuplift = True
                            End If
                        Else
                            ISuplift = True
                        End If


                        Select Case SP.GeneralType
                            Case 1
                                Call PerformSettlementAnalysisHelical(i, DS, TempCode, MOD_3D_Project.Project3D.Borings(DS.BoringIndex), tempSoils, ModMain.HelicalAnchors(SP.Index), ISuplift, RES, HA(i), SP, OptIncludeExternalRC)

                            ' Failures in the non-helical and stone-column analyses are swallowed,
                            ' so the remaining stages still run. A helical failure is not caught
                            ' and leaves the loop.
                            Case 0
                                Try
                                    Call PerformSettlementAnalysisNH(i, DS, TempCode, MOD_3D_Project.Project3D.Borings(DS.BoringIndex), tempSoils, ISuplift, RES, HA(i), SP)
                                Catch ex As Exception
                                    i = i
                                End Try
                            Case 2
                                Try
                                    Call PerformSettlementAnalysisStoneColumn(i, DS, TempCode, MOD_3D_Project.Project3D.Borings(DS.BoringIndex), tempSoils, ISuplift, RES, HA(i), SP)
                                Catch ex As Exception
                                    i = i
                                End Try
                        End Select
                    End If
                End If
            Next i


        End Sub

        ''' <summary>
        ''' Picks, across all stages with settlement analysis on, the active criterion with the
        ''' smallest ultimate resistance, and copies its four values together. The starting values
        ''' of -1 and 0 remain when nothing qualifies.
        ''' </summary>
        Public Sub SettlementAnalysis_PassCriticalValuesToDS(ByRef RES As HelicalPileResults, ByRef HA As List(Of Helical_Analysis_Settings))
            RES.RmaxComp_PY = -1
            RES.RallComp_PY = -1
            RES.YallComp_PY = 0
            RES.YmaxComp_PY = 0
            Dim FirstCriticalResult As Boolean
            If RES.PYcriteria Is Nothing Then Exit Sub
            For i = 0 To RES.IsActive.GetUpperBound(0)
                If HA(i).PerformSettlementAnalysis Then
                    If RES.PYcriteria(i).HasPult Is Nothing Then Continue For
                    For j = 0 To RES.PYcriteria(i).HasPult.GetUpperBound(0)
                        If RES.PYcriteria(i).HasPult(j) And PileSettlementCriteria(j).IsActive Then
                            ' A flag marks the first hit instead of comparing with the -1 starting
                            ' value, since -1 would beat every real resistance. For example, Pult
                            ' values of 120, 95 and 110 keep 95, and an equal later value does not
                            ' replace an earlier one.
                            If Not FirstCriticalResult Then
                                RES.RmaxComp_PY = RES.PYcriteria(i).Pult(j)
                                RES.YmaxComp_PY = RES.PYcriteria(i).yUlt(j)
                                RES.RallComp_PY = RES.PYcriteria(i).Pall(j)
                                RES.YallComp_PY = RES.PYcriteria(i).yAll(j)
                                FirstCriticalResult = True
                            Else
                                If RES.PYcriteria(i).Pult(j) < RES.RmaxComp_PY Then
                                    RES.RmaxComp_PY = RES.PYcriteria(i).Pult(j)
                                    RES.YmaxComp_PY = RES.PYcriteria(i).yUlt(j)
                                    RES.RallComp_PY = RES.PYcriteria(i).Pall(j)
                                    RES.YallComp_PY = RES.PYcriteria(i).yAll(j)

                                End If
                            End If
                        End If
                    Next j
                End If
            Next i
        End Sub


    End Class
End Module
