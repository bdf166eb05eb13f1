Module MOD_Norlund_Method
    Public Class NorlundMethod
        ''' <summary>
        ''' These codes are the PileType values that Norlund_DeltaByFriction_for_PileTypeENG
        ''' accepts, with 0 to 6 matching its Case 0 to Case 6.
        ''' </summary>
        Public Const Norlund_PileType_CaseA_ClosedEndPipe As Integer = 0
        Public Const Norlund_PileType_CaseB_TimberPiles As Integer = 1
        Public Const Norlund_PileType_CaseC_PrecastConcretePiles As Integer = 2
        Public Const Norlund_PileType_CaseD_ReymondSteptaperPiles As Integer = 3
        Public Const Norlund_PileType_CaseE_ReymindUniformTaperPiles As Integer = 4
        Public Const Norlund_PileType_CaseF_Hpiles As Integer = 5
        Public Const Norlund_PileType_CaseG_MonotubeTaparedOption As Integer = 6

        Dim P25V1 As Object
        ''' <summary>
        ''' Each array holds the coefficients of one fitted curve and is read only through
        ''' Polynomial.PolyVal; the P25 to P40 sets are the Kd curves, Pcd1 to Pcd7 the Cd curves,
        ''' Pnq the Nq curve and Pa20, Pa30 and Pa45 the alpha curves.
        ''' </summary>
        Dim P25V2, P25V3, P30V1, P30V2, P30V3, P35V1, P35V2, P35V3, P40V1, P40V2, P40V3, Pcd1, Pcd2, Pcd3, Pcd4, Pcd5, Pcd6, Pcd7, Pnq, Pa45, Pa30, Pa20 As Object
        ' values 25-phi . first V1
        Sub New()
            P25V1 = New Double() {0.4611, -2.2983, 3.0973, -0.0566, 0.4421, 0.707}
            ' values 25-phi V = 1.0
            P25V2 = New Double() {0.3674, -2.0304, 3.1985, -0.7868, 0.7837, 0.8397}
            '********** 25-phi V = 1.5 *******************
            ' values 25-phi V = 1.5
            P25V3 = New Double() {0.3402, -2.0543, 3.689, -1.6365, 1.0743, 0.9799}
            '********** 30-phi V = 0.5 *******************
            ' values 30-phi V = 0.5
            P30V1 = New Double() {-2.1464, 12.7327, -26.1084, 18.8957, -0.0615, 1.1935, 0.8519}
            '********** 30-phi V = 1.0 *******************
            ' values 30-phi V = 1.0
            P30V2 = New Double() {-1.3019, 7.8336, -16.0679, 10.8913, 1.118, 1.7325, 1.1688}
            '********** 30-phi V = 1.5 *******************
            ' values 30-phi V = 1.5
            P30V3 = New Double() {-0.8696, 5.5898, -12.3621, 9.5279, -0.3096, 2.3107, 1.4841}
            '********** 35-phi V = 0.5 *******************
            ' values 35-phi V = 0.5
            P35V1 = New Double() {-21.1066, 77.2891, -107.9295, 53.2438, 6.5337, 1.2245, 1.1584}
            '********** 35-phi V = 1.0 *******************
            ' values 35-phi V = 1.0
            P35V2 = New Double() {33.4546, -120.6079, 161.2608, -112.556, 49.6858, -2.6125, 1.779}
            '********** 35-phi V = 1.5 *******************
            ' values 35-phi V = 1.5
            P35V3 = New Double() {-0.3707, -15.2796, 36.4542, -37.8657, 23.6294, 1.54, 2.3454}
            '********** 40-phi V = 0.5 *******************
            ' values 40-phi V = 0.5
            P40V1 = New Double() {-2787.86206634279, 4818.66726510368, -2827.23244739412, 496.31732044104, 37.7769591907092, 27.4646099203753, 1.75478537209307}
            '********** 40-phi V = 1.0 *******************
            ' values 40-phi V = 1.0
            P40V2 = New Double() {2818.73141397326, -3481.0685023098, 1271.13118041381, -144.872986955589, 1.31884751334184, 34.4759722780597, 2.99682392193126}
            '********** 40-phi V = 1.5 *******************
            ' values 40-phi V = 1.5
            P40V3 = New Double() {-8126.87420620759, 15457.4180481086, -11014.2092704684, 3484.53585592316, -449.742159833072, 44.3648994729617, 4.29832343171595}
            ' dF =0.2
            Pcd1 = New Double() {-0.00000345761572971419, 0.0000808516182072184, -0.0139906392317419,
                                            1.01019788458947}
            ' dF =0.4
            Pcd2 = New Double() {-0.0000066095111805753, 0.000437664306601637, -0.0225427654030943,
                                            1.14980290886668}
            ' dF =0.6
            Pcd3 = New Double() {-0.000000522953833693794, -0.000109722034815092, -0.00258836575614003,
                                            1.00553618368739}
            ' dF =0.8
            Pcd4 = New Double() {-0.00000385695709340166, 0.000219743558764291, -0.00680947773202556,
                                            1.04805087775615}
            ' dF =1.0
            Pcd5 = New Double() {0, 0, 0, 1}
            ' dF =1.2
            Pcd6 = New Double() {0.00000397958034082669, -0.000221925920179824, 0.00535274610358887,
                                            0.961538023498594}
            ' dF =1.4
            Pcd7 = New Double() {0.00000214622695554096, -0.0000405422262021493, 0.000934875688627812,
                                            1.00589420891974}

            '********** B option Nq values *******************
            Pnq = New Double() {0.000144286760245537, -0.0184089896424825, 0.928011963789602,
                                -22.8747843501699, 275.128820276032, -1285.09644886272}
            '********** B option Na45 values *******************
            Pa45 = New Double() {0.00000104605758278662, -0.000178008713476805, 0.0100294606763572,
                                             -0.200059969538896, 1.42514705400808}
            '********** B option Na30 values *******************
            Pa30 = New Double() {0.00000110831253104465, -0.000170860688460235, 0.00895701955474838,
                                             -0.167229837909439, 1.20954666431532}
            '********** B option Na20 values *******************
            Pa20 = New Double() {0.00000131777155188183, -0.000186216601379929, 0.00926550727303545,
                                             -0.173710726730181, 1.41919753360049}
        End Sub
        ''' <summary>
        ''' pile.Li must hold at least one section, because its last entry supplies the diameter for
        ''' L; an empty list fails on the Count - 1 index.
        ''' </summary>
        Public Function getAcoefficient(frictionAngle As Double, ByRef pile As MOD_Helical.Helical_Pile)
            ' L is the total pile length divided by the diameter of the last section, giving a
            ' length-to-diameter ratio.
            Dim L As Single = (pile.Lfree + pile.Lfix) / (ModMain.NonHelicalSections(pile.Li(pile.Li.Count - 1).NonHelicalIndex).getD * MOD_3D_Project.GeneralInfo().ConvDX)
            Dim d20, d30, d45 As Object
            ' Both inputs are clamped to 20..45, so values outside the fitted range return the
            ' edge curve's value.
            frictionAngle = Math.Max(Math.Min(frictionAngle, 45), 20)
            L = Math.Max(Math.Min(L, 45), 20)
            d45 = PolynomialMath.PolyVal(Pa45, frictionAngle)
            d30 = PolynomialMath.PolyVal(Pa30, frictionAngle)
            d20 = PolynomialMath.PolyVal(Pa20, frictionAngle)
            ' The three points sit at L/D of 20, 30 and 45, and the spline through them is read at
            ' the clamped L.
            Dim Sc As New Splines(New Double() {20, 30, 45}, New Double() {d20, d30, d45})
            Dim c As Single = CSng(Sc.SplineValue(L))
            Return Sc.SplineValue(L)
        End Function
        Public Function getNc(frictionAngle As Object)
            ' Friction angles are clamped to 15..45, so Nq stays constant beyond either end of
            ' that range.
            frictionAngle = Math.Max(Math.Min(frictionAngle, 45), 15)
            Return (PolynomialMath.PolyVal(Pnq, frictionAngle))
        End Function
        Public Function getCdValues(ByVal frictionAngle As Double, ByRef DtoF As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim cd1, cd3, cd2, cd4, cd5, cd6, cd7 As Object
            ' The Cd curves are fitted only from 25 to 40 degrees.
            frictionAngle = Math.Max(Math.Min(frictionAngle, 40), 25)
            ' find Polys for CD curves depending on Friction Angle
            cd1 = PolynomialMath.PolyVal(Pcd1, frictionAngle)
            cd2 = PolynomialMath.PolyVal(Pcd2, frictionAngle)
            cd3 = PolynomialMath.PolyVal(Pcd3, frictionAngle)
            cd4 = PolynomialMath.PolyVal(Pcd4, frictionAngle)
            cd5 = PolynomialMath.PolyVal(Pcd5, frictionAngle)
            cd6 = PolynomialMath.PolyVal(Pcd6, frictionAngle)
            cd7 = PolynomialMath.PolyVal(Pcd7, frictionAngle)

            ' DtoF is ByRef, so the clamped value in 0.2..1.4 is written back to the caller's
            ' variable.
            DtoF = Math.Max(Math.Min(DtoF, 1.4), 0.2)
            ' Cd is interpolated across the seven D/F curves at the clamped ratio.
            Dim Sc As New Splines(New Double() {0.2, 0.4, 0.6, 0.8, 1, 1.2, 1.4}, New Double() {cd1, cd2, cd3, cd4, cd5, cd6, cd7})
            getCdValues = Sc.SplineValue(DtoF)
        End Function
        ''' <summary>
        ''' V and omega are ByVal, so the conversion and clamping below do not reach the caller.
        ''' </summary>
        Public Function getKdvalues(ByRef pile As MOD_Helical.Helical_Pile, frictionAngle As Double, NorlundPileType As Integer, ByVal V As Double, ByVal omega As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2)
            Dim k25v1, k25v2, k25v3, k30v1, k30v2, k30v3, k35v1, k35v2, k35v3, k40v1, k40v2, k40v3 As Double
            Dim kc25, kc30, kc35, kc40 As Object
            If MyI.UnitSystem > 1 Then
                ' 10.7639... is the number of square feet in a square metre; V is rescaled by it
                ' only when UnitSystem is above 1.
                V = V * 10.763910416709722
            End If
            ' V is clamped to 0.1..10 to match the spline knots at 0.1, 1 and 10, and omega is
            ' clamped to 0..2.
            V = Math.Max(Math.Min(V, 10), 0.1)
            omega = Math.Max(Math.Min(omega, 2), 0)

            ' find Polys for Kd curves depending on V and Omega; for friction 25
            k25v1 = PolynomialMath.PolyVal(P25V1, omega)
            k25v2 = PolynomialMath.PolyVal(P25V2, omega)
            k25v3 = PolynomialMath.PolyVal(P25V3, omega)
            Dim S25 As New Splines(New Double() {0.1, 1, 10}, New Double() {k25v1, k25v2, k25v3})
            kc25 = S25.SplineValue(V)
            ' find Polys for Kd curves depending on V and Omega; for friction 30
            k30v1 = PolynomialMath.PolyVal(P30V1, omega)
            k30v2 = PolynomialMath.PolyVal(P30V2, omega)
            k30v3 = PolynomialMath.PolyVal(P30V3, omega)
            Dim S30 As New Splines(New Double() {0.1, 1, 10}, New Double() {k30v1, k30v2, k30v3})
            kc30 = S30.SplineValue(V)
            ' find Polys for Kd curves depending on V and Omega; for friction 35
            k35v1 = PolynomialMath.PolyVal(P35V1, omega)
            k35v2 = PolynomialMath.PolyVal(P35V2, omega)
            k35v3 = PolynomialMath.PolyVal(P35V3, omega)
            Dim S35 As New Splines(New Double() {0.1, 1, 10}, New Double() {k35v1, k35v2, k35v3})
            kc35 = S35.SplineValue(V)
            ' Above omega 1.1 the 35-degree value is fixed at 10.35 for every V, and the spline
            ' result is discarded.
            If omega > 1.1 Then kc35 = 10.35

            ' find Polys for Kd curves depending on V and Omega; for friction 40
            k40v1 = PolynomialMath.PolyVal(P40V1, omega)
            k40v2 = PolynomialMath.PolyVal(P40V2, omega)
            k40v3 = PolynomialMath.PolyVal(P40V3, omega)
            Dim S40 As New Splines(New Double() {0.1, 1, 10}, New Double() {k40v1, k40v2, k40v3})
            kc40 = S40.SplineValue(V)
            ' Above omega 0.55 the 40-degree value is fixed at 17.55 for every V.
            If omega > 0.55 Then kc40 = 17.55
            ' The angle is clamped only here, because the four per-angle values above do not
            ' depend on it.
            frictionAngle = Math.Max(Math.Min(frictionAngle, 40), 25)

            Dim Sk As New Splines(New Double() {25, 30, 35, 40}, New Double() {kc25, kc30, kc35, kc40})
            Return CDbl(Sk.SplineValue(frictionAngle))
        End Function
        ''' <summary>
        ''' Gets friction factor from the penetrration ratio Delta/d for 0.3 < V < 1.9
        ''' </summary>
        ''' <param name="V">Loading factor [V=(qw*Bw/Eb)+Ws] with qw= unit point load w/B ratio (K/ft2), 
        ''' Bw=Width of Footing, Eb = Modulus of Steel   and  Ws = Unit load on the outer band of piles (K/ft2)</param>
        ''' <param name="PileType">Numeric code to return values for different pile types.
        '''     Value=0     Case a: Closed-end pipe piles, and concrete piles that have been cast in walled casings and 
        '''                         then driven, so that the thin outer shell is forced against the surrounding earth.
        '''     Value=1     Case b: Timber piles
        '''     Value=2     Case c: Precast concrete piles
        '''     Value=3     Case d: Reymond step-tapered piles
        '''     Value=4     Case e: Reymond uniform-tapered piles
        '''     Value=5     Case f: Concrete or precast H-piles
        '''     Value=6     Case g: Monotube tapered piles, taper diameter = 0.25LB
        ''' </param>
        ''' <returns></returns>
        Public Function Norlund_DeltaByFriction_for_PileType(ByRef V As Double, ByRef PileType As Integer, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double
            Dim QQ, DeltaBYd As Double
            ' QQ is a copy, so the unit conversion does not alter the caller's V even though it is
            ' passed ByRef.
            QQ = V
            If MyI.UnitSystem > 1 Then
                QQ = QQ * 10.763910416709722
            End If
            DeltaBYd = Norlund_DeltaByFriction_for_PileTypeENG(QQ, PileType)
            Return DeltaBYd

        End Function
        ''' <summary>
        ''' Any PileType outside 0..6 matches no Case and returns 0.
        ''' </summary>
        Public Function Norlund_DeltaByFriction_for_PileTypeENG(ByRef V As Double, ByRef PileType As Integer) As Double
            Dim MyEquation As Double
            Select Case PileType
                Case 0
                    ' Closed-end pipe piles, and concrete piles that have been cast in walled casings and then driven, so that the thin outer shell is forced against the surrounding earth.
                    If V < 0.3 Then
                        MyEquation = 0.35
                    ElseIf V > 1.9 Then
                        MyEquation = 0.8
                    Else
                        MyEquation = ((0.0159 * V ^ 4) + (0.0221 * V ^ 3) - (0.3658 * V ^ 2) + (0.8658 * V) + (0.1177))
                    End If
                Case 1
                    ' Timber piles
                    If V < 0.3 Then
                        MyEquation = 0.4
                    ElseIf V > 1.9 Then
                        MyEquation = 0.82
                    Else
                        MyEquation = (-(0.0127 * V ^ 4) + (0.1201 * V ^ 3) - (0.4592 * V ^ 2) + (0.8641 * V) + (0.1776))
                    End If
                Case 2
                    ' PreCast Concrete Piles
                    If V < 0.3 Then
                        MyEquation = 0.47
                    ElseIf V > 1.9 Then
                        MyEquation = 0.92
                    Else
                        MyEquation = ((0.0095 * V ^ 4) + (0.0482 * V ^ 3) - (0.3913 * V ^ 2) + (0.8629 * V) + (0.2394))
                    End If
                Case 3
                    ' Reymond step-tapered piles
                    If V < 0.3 Then
                        MyEquation = 0.57
                    ElseIf V > 1.9 Then
                        MyEquation = 1.02
                    Else
                        MyEquation = (-(0.0531 * V ^ 4) + (0.3179 * V ^ 3) - (0.7877 * V ^ 2) + (1.0895 * V) + (0.3055))
                    End If
                Case 4
                    ' Reymond uniform-tapered piles
                    If V < 0.3 Then
                        MyEquation = 0.8
                    ElseIf V > 1.9 Then
                        MyEquation = 1.27
                    Else
                        MyEquation = (-(0.0583 * V ^ 4) + (0.2812 * V ^ 3) - (0.5419 * V ^ 2) + (0.7582 * V) + (0.6154))
                    End If
                Case 5
                    ' Concrete or precast H-piles
                    If V < 0.09 Then
                        MyEquation = 0.73
                    ElseIf V > 0.51 Then
                        MyEquation = 0.97
                    Else
                        MyEquation = ((7.3134 * V ^ 4) - (8.7306 * V ^ 3) + (2.6392 * V ^ 2) + (0.5409 * V) + 0.6709)
                    End If
                Case 6
                    ' Monotube tapered piles, taper diameter = 0.25LB
                    If V < 0.3 Then
                        MyEquation = 0.65
                    ElseIf V > 1.9 Then
                        MyEquation = 1.06
                    Else
                        MyEquation = (-(0.0203) * (V ^ 4) + (0.1523) * (V ^ 3) - (0.471) * (V ^ 2) + (0.8082) * V + 0.4451)
                    End If
            End Select
            Return MyEquation
        End Function
        ''' <summary>
        ''' is used to locate unit adhesion as function of unit shear in SOIL vS
        ''' </summary>
        ''' <param name="Cu">Unit shear in soil</param>
        ''' <param name="PILE_MAT">type of material</param>
        ''' <param name="LbyD">ratio of pile length to diameter of pile</param>
        ''' <returns></returns>
        Public Function Pile_Adhesion(ByRef Cu As Double, ByRef MyI As ProjectInfoHelper.ProjectInfo2, ByRef PILE_MAT As Integer, ByRef LbyD As Double) As Double
            Dim LOW_D, HIGH_D, LocVal, DD As Double
            ' The conversion is applied to a copy, so the caller's Cu is left unchanged.
            Dim CuAD As Double = Cu
            If Cu > 100 Then Cu = Cu
            If MyI.UnitSystem > 1 Then
                CuAD = CuAD * UnitConvert(MyI.UnitSystem - 1).SectionModulus / UnitConvert(0).SectionModulus
            End If
            Select Case PILE_MAT
                ' Materials 1 and 3, and any code not listed, leave LOW_D and HIGH_D at 0, so the
                ' adhesion returned is 0.
                Case 1, 3
                Case 0, 4, 5, 9
                    LOW_D = Pile_Adhension_Concrete_D10(CuAD)
                    HIGH_D = Pile_Adhension_Concrete_D40(CuAD)
                Case 2
                    LOW_D = Pile_Adhension_SmoothSteel_D10(CuAD)
                    HIGH_D = Pile_Adhension_SmoothSteel_D40(CuAD)
            End Select
            ' Below L/D 10 the low curve is used unchanged and above 40 the high curve, so results
            ' are constant beyond those ratios.
            If LbyD <= 10 Then
                DD = LOW_D
            ElseIf LbyD >= 40 Then
                DD = HIGH_D
            Else
                ' Between the two ratios the value is taken between the curves; for concrete at Cu
                ' = 1 the D10 curve gives about 0.935 and the D40 curve about 1.089.
                DD = Find_VALinBetweenX(LbyD, 10, LOW_D, 40, HIGH_D)
            End If
            If MyI.UnitSystem > 1 Then
                Return DD * UnitConvert(0).SectionModulus / UnitConvert(MyI.UnitSystem - 1).SectionModulus
            End If
            Return DD
        End Function
        '******************* End of Equations for different types of material of Piles *************************
        '******************* Equations for Concrete and steel Piles for different diameters of pile  *************************
        ''' <summary>
        ''' This is ton/ft^2 for concrete piles.For concrete with D=4ft.
        ''' </summary>
        ''' <param name="Cu">undrained cohesion in ton/ft^2</param>
        Public Function Pile_Adhension_Concrete_D40(ByRef Cu As Double) As Double
            Dim Cu_adh As Double
            Dim Pile_Adh As Double
            ' Cu is capped at 3.45, so any stronger soil gets the adhesion at 3.45; there is no
            ' lower bound, and Cu = 0 gives 0.0005.
            Cu_adh = Math.Min(Cu, 3.45)
            Pile_Adh = 0
            Try
                Pile_Adh = (((((0.0614 * (Cu_adh ^ 5)) - (0.5003 * (Cu_adh ^ 4)) + (1.3738 * (Cu_adh ^ 3)) - (1.7405 * (Cu_adh ^ 2))) + (1.8938 * Cu_adh)) + 0.0005))
            Catch ex As Exception
            End Try
            Return Pile_Adh
        End Function
        ''' <summary>
        ''' This is ton/ft^2 for smooth piles.For smooth  steel with D=4ft.
        ''' </summary>
        ''' <param name="Cu">undrained cohesion in ton/ft^2</param>
        ''' <returns></returns>
        Public Function Pile_Adhension_SmoothSteel_D40(ByRef Cu As Double) As Double
            Dim Cu_adh As Double
            Dim Pile_Adh As Double
            ' The steel curves cap Cu at 3.1, lower than the 3.45 cap used for concrete.
            Cu_adh = Math.Min(Cu, 3.1)
            Pile_Adh = 0
            Try
                ' At Cu = 1 this gives about 0.943, against about 0.790 from the D10 steel curve.
                Pile_Adh = ((((((0.0187 * (Cu_adh ^ 5)) - (0.1449 * (Cu_adh ^ 4))) + (0.3303 * (Cu_adh ^ 3))) - (0.4429 * (Cu_adh ^ 2))) + (1.1857 * Cu_adh)) - 0.0036)
            Catch ex As Exception
            End Try
            Return Pile_Adh
        End Function
        ''' <summary>
        ''' Unit shear of concrete piles with D=1ft. ton/ft^2
        ''' </summary>
        ''' <param name="Cu">undrained cohesion in ton/ft^2</param>
        ''' <returns></returns>
        Public Function Pile_Adhension_Concrete_D10(ByRef Cu As Double) As Double
            Dim Cu_adh As Double
            Dim Pile_Adh As Double = 0
            Cu_adh = Math.Min(Cu, 3.45)
            Try
                ' At Cu = 1 this gives about 0.935; Cu = 0 gives 0.0014.
                Pile_Adh = ((((((((-0.0236) * (Cu_adh ^ 6)) + (0.268 * (Cu_adh ^ 5))) - (1.0821 * (Cu_adh ^ 4))) + (1.864 * (Cu_adh ^ 3))) - (1.562 * (Cu_adh ^ 2))) + (1.4696 * Cu_adh)) + 0.0014)
            Catch ex As Exception
            End Try
            Return Pile_Adh
        End Function
        ''' <summary>
        ''' Unit shear of smooth Steel piles with D=1ft. ton/ft^2
        ''' </summary>
        ''' <param name="Cu">undrained cohesion in ton/ft^2</param>
        ''' <returns></returns>
        Public Function Pile_Adhension_SmoothSteel_D10(ByRef Cu As Double) As Double
            Dim Cu_adh As Double
            Dim Pile_Adh As Double
            ' At Cu = 0 this gives -0.002, a small negative adhesion.
            Cu_adh = Math.Min(Cu, 3.1)
            Pile_Adh = 0
            Try
                Pile_Adh = (((((((0.0207 * (Cu_adh ^ 6)) - (0.1638 * (Cu_adh ^ 5))) + (0.5113 * (Cu_adh ^ 4))) - (0.8825 * (Cu_adh ^ 3))) + (0.6685 * (Cu_adh ^ 2))) + (0.6378 * Cu_adh)) - 0.002)
            Catch ex As Exception
            End Try
            Return Pile_Adh
        End Function
    End Class 'NorlundMethod

End Module 'MOD_Norlund_Method
