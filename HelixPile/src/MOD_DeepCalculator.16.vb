' Computes the stresses in the soil that line loads and strip surcharges produce next to a
' retaining wall, and writes each formula step to a report builder as it goes. SH_LineLoad picks
' an equation for the vertical load: Boussinesq after Poulos and Davis, the wall-height equations
' (which hand over to the DB33 function above m = 0.4), or Melan's solution for a load below the
' surface. It then adds the term for the horizontal load. SZ_LineLoad gives the vertical-stress
' counterpart without any report output. The two AtPoint functions loop over the line loads, turn
' load positions into offsets from the evaluation point, call the single-load functions and sum
' the factored results. The strip-surcharge routines choose a distribution method from option
' flags; the two-way variant fills stress arrays and trims their boundary entries before passing
' them on.
Imports ZedGraph
Imports HelixPile.MOD_SoilCodes
Imports HelixPile.MOD_StageClass
Imports HelixPile.MOD_XmlResults
Imports HelixPile.MOD_WallResults
Imports HelixPile.MOD_Groundwater
Imports HelixPile.MOD_Surcharges
Imports HelixPile.MOD_BoringClass
Imports HelixPile.MOD_WalingAnchors
Imports HelixPile.MOD_Safety
Imports HelixPile.MOD_StripWalls
Imports HelixPile.MOD_CalculationSection
Imports HelixPile.MOD_DesignSection
Imports HelixPile.MOD_Structural
Imports HelixPile.MOD_externalPrograms
Imports HelixPile.MOD_ProjectLoader
Imports System
Imports HelixPile.MOD_FEMunlimited
Imports HelixPile.MOD_Drawing
Imports System.Math
Imports HelixPile.MOD_3D_Project
Imports HelixPile.MOD_StageGraph
Imports HelixPile.MOD_SoilModels
Imports DevExpress
Imports HelixPile.ModMOD_Drawing
Imports DeepEx
Imports System.Runtime.CompilerServices


Partial Module MOD_DeepCalculator
    Partial Public Class DeepCalculatorSimple

        ''' <summary>
        ''' use column B.8 DIN 4014:03.1990
        ''' Intention: x = horizontal distance of pile from structure
        '''            z = depth displacement to be detected 
        '''            d = depth from ESOK to bottom of structure
        ''' point load Px, Pz!
        ''' </summary>
        ''' <param name="MyPX"> horizontal line load</param>
        ''' <param name="MyPZ"> vertical line load</param>
        ''' <param name="DZ"> positive in depth from ESOK (so usually replace dz by -dz if vertical )</param>
        ''' <param name="DX"> positive if toward 'soil side'</param>
        ''' <returns>in the manual equation by Poulus and Davis Eq. 2.7a (also manual in Ciria Report)</returns>
        Public Shared Function SH_LineLoad(ByVal MyPX As Double, ByVal MyPZ As Double, ByVal v As Double,
                            ByVal DZ As Double, ByVal DX As Double, IsSurface As Boolean, ByRef d As Double, ByVal Hwall As Double, ByRef UseHwallEquationB As Boolean, ByRef OptEquationApproach As Integer, ByRef MyXML As FormulaFormatting.FractionBuilder, ByRef MyI As ProjectInfoHelper.ProjectInfo2) As Double


            Dim Theta As Double
            Dim R, R2, R3 As Double
            Dim TEMPresult As Double
            Dim M As Double
            ' VB sets locals to zero, and the EndSub section relies on Rk still being 0 to tell
            ' whether the Melan geometry was already computed on the way in.
            Dim R1, Z1, Rk As Double
            Dim T1 As Double
            Dim T2 As Double


            ' A positive OptEquationApproach forces one method: 1 Poulos and Davis, 2 the
            ' wall-height equations, 3 the UseSimpleSG label. Any other positive value, like 0,
            ' falls through to the IsSurface and UseHwallEquationB checks below.
            If OptEquationApproach > 0 Then
                'use the selected line load equations
                Select Case OptEquationApproach
                    Case 1
                        ' Poulus and davis formula:
                        GoTo UsePoulus
                    Case 2
                        'Terzaghi equations with embedded wall
                        GoTo UseTerzaghi
                    Case 3
                        GoTo UseSimpleSG
                End Select
            End If
            ' Default choice: a load below the surface always goes to Melan. A surface load uses
            ' the wall-height equations only when UseHwallEquationB is set; otherwise it falls
            ' through to UsePoulus.
            If IsSurface = False Then
                GoTo MelanEquation
            ElseIf UseHwallEquationB Then
                GoTo UseTerzaghi
                'Else go on with Poulus and davisformula
            End If

UsePoulus:

            ' R2 holds r^4 = (DX² + DZ²)², not a squared distance. Example: DX = 1, DZ = 1 gives
            ' R2 = 4, and with Pz = 10 the stress is 2·10·1·1/(π·4) ≈ 1.592.
            R2 = (DX ^ 2 + DZ ^ 2) ^ 2
            TEMPresult = (2 * MyPZ * DX ^ 2 * DZ / (pi * R2))

            ' The report lines only describe the calculation; the value actually returned is
            ' TEMPresult, which is rounded here only for display.
            With MyXML
                .Add_SimpleText("Calculate horizontal surcharge from Boussinesq Eq., Poulos and Davis Eq. 2.7.a:")
                .Add_ThreeParameterMerge(GREEK_DELTA_CAP & "r^4", "", "(" & GREEK_DELTA_CAP, "x", "2", "+", "", GREEK_DELTA_CAP, "z", "2", "", ")", "", "2", "", Math.Round(R2, 3), " Eq. 2.7a")

                'surcharge q in terms of h:
                Dim AY(2) As String
                Dim AW(2) As String
                Dim AK1(2) As String
                Dim AK2(2) As String
                ' Each index of these parallel arrays is one term of the fraction: base text,
                ' subscript and exponent. The numerator arrays must match each other in length,
                ' and so must the denominator arrays.
                AY(0) = "2 P" : AW(0) = "z"
                AY(1) = GREEK_DELTA_CAP : AW(1) = "x" : AK1(1) = "2"
                AY(2) = GREEK_DELTA_CAP : AW(2) = "z" : AK1(2) = "2"
                Dim ABX(1) As String
                Dim ABW(1) As String
                Dim ACZ(1) As String
                Dim ACY(1) As String
                ABX(0) = GeometryHelpers.GREEK_PI : ABX(1) = GREEK_DELTA_CAP : ABW(1) = "r" : ACZ(1) = "4"
                .Add_FractionGeneric("Produced surcharge q", "h", AK2, AY, AW, AK1, ACY, ABX, ABW, ACZ, Math.Round(TEMPresult, 3), MyI.UnitS)
            End With
            ' Every equation block jumps to EndSub, so the horizontal-load contribution is added
            ' exactly once, whichever vertical equation ran.
            GoTo EndSub


UseTerzaghi:
            'in the version with the wall height:
            'there are additional equations in the Terzaghi and Peck book

            If Hwall <= 0 Then Hwall = 1
            ' The wall height has just been raised to 1 if it was not positive, so m and n never
            ' divide by zero and the DB33 function never receives a zero height.
            With MyXML

                .Add_SimpleText("Calculate horizontal surcharge from Terzaghi equations that use wall height:")
                Dim MF As Double
                Dim NF As Double
                ' m is the absolute horizontal offset in wall heights. n is clamped at 0, so a
                ' point above the load (negative DZ) gives n = 0 and therefore no vertical-load
                ' stress in the m ≤ 0.4 branch.
                MF = Max(Abs(DX / Hwall), 0.0)
                .Add_TwoParameterFractionExtended("Factor m", "", GREEK_DELTA_CAP, "x", "", "H", "wall", "", Math.Round(MF, 3), " ", Math.Abs(Math.Round(DX, 3)), 1, 1, Abs(Math.Round(Hwall, 3)))
                NF = Max(DZ / Hwall, 0.0)
                .Add_TwoParameterFractionExtended("Factor n", "", GREEK_DELTA_CAP, "z", "", "H", "wall", "", Math.Round(NF, 3), " ", Math.Abs(Math.Round(DZ, 3)), 1, 1, Abs(Math.Round(Hwall, 3)))

                If MF <= 0.4 Then
                    .Add_SimpleText("m is smaller equal than 0.4, thus:")
                    ' For m <= 0.4 the result does not depend on m. E.g. Pz = 10, H = 5, n = 0.5
                    ' gives 0.4 × 0.5/0.41² ≈ 1.190.
                    TEMPresult = 0.2 * MyPZ / Hwall * NF / (0.16 + NF ^ 2) ^ 2
                    Dim AY(1) As String
                    Dim AW(1) As String
                    Dim AK1(1) As String
                    Dim AK2(1) As String
                    AY(0) = "2 P" : AW(0) = "z"
                    AY(1) = "n"
                    Dim ABX(3) As String
                    Dim ABW(3) As String
                    Dim ACZ(3) As String
                    Dim ACY(3) As String
                    ABX(0) = "H" : ABW(0) = "wall"
                    ABX(1) = "(0.16 +" : ABX(2) = "n" : ACZ(2) = "2" : ABX(3) = ")" : ACZ(3) = "2"

                    .Add_FractionGeneric("Produced surcharge q", "h", AK2, AY, AW, AK1, ACY, ABX, ABW, ACZ, Math.Round(TEMPresult, 3), MyI.UnitS)

                Else
                    ' Beyond m = 0.4 the DB33 function is called with mLoad = 2, giving 4 Pz m²
                    ' n/(π H (m² + n²)²). That function applies Abs to DZ/H itself instead of
                    ' using the clamped n. Example: Pz = 10, H = 5, DX = 5, DZ = 2.5 give m = 1, n
                    ' = 0.5 and 20/(π·5·1.5625) ≈ 0.815.
                    TEMPresult = SH_LineLoad_ChinaDB33_T1008_2014(MyPZ, v, DZ, DX, IsSurface, d, Hwall, 2)
                    .Add_SimpleText("Calculate horizontal surcharge from DB33/T 1008-2014 equations that use wall height (rigid wall):")
                    Dim AY(2) As String
                    Dim AW(2) As String
                    Dim AK1(2) As String
                    Dim AK2(2) As String
                    AY(0) = "4 P" : AW(0) = "z"
                    AY(1) = "n" : AW(1) = "1.x" : AK1(1) = "2"
                    AY(2) = "n" : AW(2) = "2.z"
                    Dim ABX(3) As String
                    Dim ABW(3) As String
                    Dim ACZ(3) As String
                    Dim ACY(3) As String
                    ABX(0) = GREEK_PI & " H" : ABW(0) = "wall"
                    ABX(1) = "(n" : ABW(1) = "1.x" : ACZ(1) = "2"
                    ABX(2) = "+ n" : ABW(2) = "2.z" : ACZ(2) = "2"
                    ABX(3) = ")" : ACZ(3) = "2"

                    .Add_FractionGeneric("Produced surcharge q", "h", AK2, AY, AW, AK1, ACY, ABX, ABW, ACZ, Math.Round(TEMPresult, 3), MyI.UnitS)

                End If
            End With

            GoTo EndSub

UseSimpleSG:
            'load equation after Norris without concrete wall stiffness
            Dim SAY(2) As String
            Dim SAW(2) As String
            Dim SAK1(2) As String
            Dim SAK2(2) As String
            SAY(0) = "1.28 P" : SAW(0) = "z"
            SAY(1) = "n"
            SAY(2) = "m" : SAK1(2) = "2"
            Dim SABX(3) As String
            Dim SABW(3) As String
            Dim SACZ(3) As String
            Dim SACY(3) As String
            SABX(0) = "H" : SABW(0) = "wall"
            SABX(1) = "(m" : SACZ(1) = "2"
            SABX(2) = "+ n" : SACZ(2) = "2"
            SABX(3) = ")" : SACZ(3) = "2"

            GoTo EndSub

MelanEquation:

            'Equations from Rainer Melan
            'Melan problem I:
            'z here > D
            With MyXML
                .Add_SimpleText("Line load is within soil mass, apply Melan problem I, eq. 2.10b:")
                ' v = 0 would divide by zero here. For v = 0.3, M ≈ 2.333, so T1 is later scaled
                ' by (M + 1)/(2M) ≈ 0.714 and T2 by (M − 1)/(4M) ≈ 0.143.
                M = (1 - v) / v
                .Add_TwoParameterFractionExtended("Factor m", "", "1 - v", "", "", "v", "", "", Math.Round(M, 4), "", 1 - v, 1, 1, v)
                ' R1 is the distance from the load to the point. Because Z1 − d equals DZ, R1
                ' matches the (z − d) terms of the formula.
                R1 = Math.Sqrt(DX ^ 2 + DZ ^ 2)
                .Add_ThreeParameterMerge("r", "1", "(" & GREEK_DELTA_CAP, "x", "2", "+", "", GREEK_DELTA_CAP, "z", "2", "", ")", "", "0.5", "", Math.Round(R1, 3), " ")
                .Add_SimpleEqual("d", "", Math.Round(d, 3), MyI.UnitL)
                ' Z1 is the depth of the point below the ground surface: its depth below the load
                ' plus the load's own depth d.
                Z1 = DZ + d
                .Add_TwoParameterAdd("z", "", GREEK_DELTA_CAP, "z", "d", "", Math.Round(Z1, 3), MyI.UnitL)
                ' Rk is the distance from the point to the mirror image of the load above the
                ' surface, whose vertical offset is d + Z1 = 2d + DZ.
                Rk = Math.Sqrt(DX ^ 2 + (d + Z1) ^ 2)
                .Add_ThreeParameterMerge("r", "2", "(" & GREEK_DELTA_CAP, "x", "2", "+", "", "(d + z)", "", "2", "", ")", "", "0.5", "", Math.Round(Rk, 3), " ")
                ' T1 is computed in one expression here, and its three parts are recomputed
                ' separately only for the report, so a change to either must be repeated in the
                ' other.
                T1 = (Z1 - d) * DX ^ 2 / R1 ^ 4 + ((Z1 + d) * (DX ^ 2 + 2 * d ^ 2) - 2 * d * DX ^ 2) / Rk ^ 4 + 8 * d * Z1 * (d + Z1) * DX ^ 2 / Rk ^ 6
                .Add_FractionTwoByOne("t", "1a", "(z - d)", "", "", GREEK_DELTA_CAP, "x", "2", "r", "1", "4", Math.Round((Z1 - d) * DX ^ 2 / R1 ^ 4, 4), " ")

                Dim AY(4) As String
                Dim AW(4) As String
                Dim AK1(4) As String
                Dim AK2(4) As String
                Dim ABX(0) As String
                Dim ABW(0) As String
                Dim ACZ(0) As String
                Dim ACY(0) As String
                AY(0) = "(z + d)"
                AY(1) = "(" & GREEK_DELTA_CAP : AW(1) = "x" : AK1(1) = "2"
                AY(2) = "+ 2 d" : AK1(2) = "2"
                AY(3) = ") - 2 d " & GREEK_DELTA_CAP : AW(3) = "x" : AK1(3) = "2"
                AY(4) = ")"
                ABX(0) = "r" : ABW(0) = "2" : ACZ(0) = "4"
                .Add_FractionGeneric("t", "1b", AK2, AY, AW, AK1, ACY, ABX, ABW, ACZ, Math.Round(((Z1 + d) * (DX ^ 2 + 2 * d ^ 2) - 2 * d * DX ^ 2) / Rk ^ 4, 4), " ")
                .Add_TwoParameterFractionExtended("t", "1c", "8 d z (d+z) " & GREEK_DELTA_CAP, "x", "2", "r", "2", "4", Math.Round(8 * d * Z1 * (d + Z1) * DX ^ 2 / Rk ^ 6, 4), " ")
                ' The (M + 1)/(2M) scaling is applied after the report has shown t1a to t1c
                ' unscaled.
                T1 = T1 * (M + 1) / (2 * M)

                ' ReDim without Preserve discards the previous contents, so each new fraction
                ' starts from blank terms, and unused slots stay Nothing.
                ReDim AY(4), AW(4), AK1(4), AK2(4)
                ReDim ABX(0), ABW(0), ACZ(0), ACY(0)
                AY(0) = "(t" : AW(0) = "1a"
                AY(1) = "+ t" : AW(1) = "1b"
                AY(2) = "+ t" : AW(2) = "1c"
                AY(3) = ")"
                AY(4) = "(m + 1)"
                ABX(0) = "2 m"
                .Add_FractionGeneric("t", "1", AK2, AY, AW, AK1, ACY, ABX, ABW, ACZ, Math.Round(T1, 4), " ")
                Dim T2a, T2b, T2c As Double
                ' As with T1, the full T2 is computed here; T2a to T2c only feed the report.
                T2 = (-(Z1 - d) / R1 ^ 2 + (Z1 + 3 * d) / Rk ^ 2 + 4 * Z1 * DX ^ 2 / Rk ^ 4) * (M - 1) / (4 * M)

                T2a = -(Z1 - d) / R1 ^ 2
                .Add_TwoParameterFractionExtended("t", "2a", "-(z-d)", "r", "", "r", "1", "2", Math.Round(T2a, 4), " ")
                T2b = (Z1 + 3 * d) / Rk ^ 2
                .Add_TwoParameterFractionExtended("t", "2b", "(z + 3 d)", "r", "", "r", "2", "2", Math.Round(T2b, 4), " ")
                T2c = 4 * Z1 * DX ^ 2 / Rk ^ 4
                .Add_TwoParameterFractionExtended("t", "2c", "4 z " & GREEK_DELTA_CAP, "x", "2", "r", "2", "4", Math.Round(T2c, 4), " ")

                ReDim AY(4), AW(4), AK1(4), AK2(4)
                ReDim ABX(0), ABW(0), ACZ(0), ACY(0)
                AY(0) = "(t" : AW(0) = "2a"
                AY(1) = "+ t" : AW(1) = "2b"
                AY(2) = "+ t" : AW(2) = "2c"
                AY(3) = ")(m-1)"
                ABX(0) = "4 m"
                .Add_FractionGeneric("t", "2", AK2, AY, AW, AK1, ACY, ABX, ABW, ACZ, Math.Round(T2, 4), " ")
                ' The vertical-load stress is Pz/π times (T1 + T2), with both terms already scaled
                ' by their Poisson factors.
                TEMPresult = MyPZ / pi * (T1 + T2)

                ReDim AY(0), AW(0), AK1(0), AK2(0)
                ReDim ABX(3), ABW(3), ACZ(3), ACY(3)
                ReDim AY(3), AW(3), AK1(3), AK2(3)
                ReDim ABX(0), ABW(0), ACZ(0), ACY(0)
                AY(0) = "P" : AW(0) = "z"
                ABX(0) = GREEK_PI
                AY(1) = "(t" : AW(1) = "1"
                AY(2) = "+ t" : AW(2) = "2"
                AY(3) = ")"
                .Add_FractionGeneric("Produced surcharge " & GREEK_Sigma, "h", AK2, AY, AW, AK1, ACY, ABX, ABW, ACZ, Math.Round(TEMPresult, 3), MyI.UnitS)
            End With

EndSub:
            ' For a surface load the horizontal-load term is 2 Px DX³/(π r⁴). It keeps the sign of
            ' DX, so a load on the other side subtracts. Example: Px = 10, DX = 1, DZ = 1 gives
            ' 20/(4π) ≈ 1.592.
            If IsSurface Then
                R2 = (DX ^ 2 + DZ ^ 2) ^ 2
                TEMPresult += (2 * MyPX * DX ^ 3 / (pi * R2))
            Else
                ' Rk is still zero when a below-surface load reached this point through a forced
                ' equation (OptEquationApproach 1 to 3), so the Melan geometry is computed here
                ' first.
                If Rk = 0 Then
                    'calculate values first because needed for horizontal line load
                    M = (1 - v) / v
                    R1 = Math.Sqrt(DX ^ 2 + DZ ^ 2)
                    Z1 = DZ + d
                    Rk = Math.Sqrt(DX ^ 2 + (d + Z1) ^ 2)
                End If
                ' Rk stays zero only when DX = 0 and 2d + DZ = 0. In that case the horizontal term
                ' is skipped rather than divided by zero.
                If Rk > 0 Then
                    ' These are Melan's terms for a horizontal line load, which differ from the
                    ' vertical-load terms above. They use the same M, R1, Z1 and Rk but are not
                    ' written to the report.
                    T1 = DX ^ 2 / (R1 ^ 4) + (DX ^ 2 + 8 * d * Z1 + 6 * d ^ 2) / Rk ^ 4 + 8 * d * Z1 * (d + Z1) ^ 2 / Rk ^ 6
                    T1 = T1 * (M + 1) / (2 * M)
                    T2 = (1 / R1 ^ 2 + 3 / Rk ^ 2 - 4 * Z1 * (d + Z1) / Rk ^ 4) * (M - 1) / (4 * M)
                    TEMPresult += (MyPX * DX / pi * (T1 + T2))
                End If
            End If

            ' The result is the sum of the vertical-load and horizontal-load contributions.
            Return TEMPresult

        End Function

        ''' <summary>
        ''' With m = |DX|/H and n = |DZ|/H, the result is 2·mLoad·Pz·m²·n/(π H (m² + n²)²). Because
        ''' of Abs, the signs of the offsets do not matter. When Hwall is 0, TEMPresult keeps its
        ''' default and 0 is returned.
        ''' </summary>
        Public Shared Function SH_LineLoad_ChinaDB33_T1008_2014(ByVal MyPZ As Double, ByVal v As Double, ByVal DZ As Double, ByVal DX As Double,
                    IsSurface As Boolean, ByRef d As Double, ByVal Hwall As Double, ByRef mLoad As Double) As Double

            Dim TEMPresult As Double

            If Not Hwall = 0 Then 'check
                'Vertical/horizontal distance coordinates of the active point from point load
                Dim HorizontalDistance, VerticalDistance As Double
                HorizontalDistance = Abs(DX / Hwall)
                VerticalDistance = Abs(DZ / Hwall)
                TEMPresult = (2 * mLoad * MyPZ * HorizontalDistance ^ 2 * VerticalDistance / (pi * Hwall * (HorizontalDistance ^ 2 + VerticalDistance ^ 2) ^ 2))
            End If
            Return TEMPresult

        End Function

        '''<summary> z vertical stress produced by line loads at a given location</summary>
        '''<remarks>used for stress calculations at the end of a stage</remarks>
        Public Shared Function SZ_LineLoad(ByVal MyPX As Double, ByVal MyPZ As Double, ByVal v As Double,
                            ByVal DZ As Double, ByVal DX As Double, IsSurface As Boolean) As Double

            Dim TEMPresult As Double
            'use column B.8 DIN 4014:03.1990

            Dim DXZ2 As Double
            Dim DXZ4 As Double

            ' For a surface load this is 2 Pz DZ³/(π r⁴). Example: DX = 0, DZ = 2, Pz = 10 gives
            ' 160/(16π) ≈ 3.18, which equals 2P/(πz).
            If IsSurface Then
                DXZ2 = (DX ^ 2 + DZ ^ 2) ^ 2
                TEMPresult = (2 * MyPZ * DZ ^ 3 / (pi * DXZ2))

            Else
                ' The formula for a load below the surface depends on Poisson's ratio and is
                ' clamped at zero, so it never adds tension; v = 1 would divide by zero. With DX =
                ' DZ = 0 the divisions become 0/0, which Double arithmetic turns into NaN rather
                ' than an exception.
                DXZ2 = DX ^ 2 + DZ ^ 2 'assume DZ is positive 
                TEMPresult = (MyPZ * Max(((DZ / (2 * pi * (1 - v) * DXZ2)) * (-(1 - 2 * v) / 2 + DX ^ 2 / DXZ2)), 0))
            End If

            ' The horizontal-load part is added on top, with the same surface/embedded split. The
            ' surface term 2 Px DX DZ²/(π r⁴) changes sign with DX, while the embedded term is
            ' again clamped at zero.
            If IsSurface Then
                DXZ2 = (DX ^ 2 + DZ ^ 2) ^ 2
                TEMPresult = TEMPresult + (2 * MyPX * DX * DZ ^ 2 / (pi * DXZ2))

            Else
                DXZ2 = (DX ^ 2 + DZ ^ 2) 'assume DZ is positive (down)
                TEMPresult = TEMPresult + (MyPX * Max(((DZ / (2 * pi * (1 - v) * DXZ2)) * ((3 - 2 * v) / 2 - DX ^ 2 / DXZ2)), 0))
            End If

            Return TEMPresult

        End Function

        '''<summary>Calculate vertical stress produced by all line loads</summary>
        Public Shared Function Calculate_SZ_LineLoads_AtPoint(ByRef MyN As Integer, ByRef L As List(Of LineLoads.LineLoad), ByRef x As Double,
                                ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection,
                                ByRef qPermCalc As Double, ByRef s As SoilCodeCase) As Double

            Dim f As Integer
            ' The function name acts as the return variable. It starts at 0, so an empty list
            ' returns 0 at once.
            Calculate_SZ_LineLoads_AtPoint = 0
            Dim S1 As Double
            If L.Count = 0 Then Exit Function
            Dim LinePointZGeneral As Double
            Dim LinePointXGeneral As Double
            Dim LoadFactor, PsiFactor As Double
            ' Any exception inside the loop is swallowed, so the caller gets the sum of the loads
            ' processed before the failure.
            Try
                For f = 0 To L.Count - 1
                    ' Only loads that are active in stage MyN and not attached to the wall
                    ' contribute.
                    If L(f).IsActive(MyN) = True And L(f).IsOnWall = False Then

                        ' Offsets are load minus point. DZ is positive when the load lies above
                        ' the point, which SZ_LineLoad reads as depth below the load. DX is
                        ' positive when the load is at larger x.
                        LinePointZGeneral = L(f).ZPositions(MyN) - z
                        LinePointXGeneral = L(f).XPosition - x
                        S1 = SZ_LineLoad(L(f).PxLoads(MyN), L(f).PzLoads(MyN), v, LinePointZGeneral, LinePointXGeneral, L(f).IsSurface)
                        ' The partial factor for this load type and soil code case comes back in
                        ' LoadFactor; PsiFactor is not used afterwards.
                        SetSoilCaseLoadFactors(L(f).Type, s, LoadFactor, PsiFactor, False, False)
                        ' Both branches add the factored stress to the total. Loads that
                        ' IsPermanent reports as not permanent are also added to the ByRef
                        ' qPermCalc, which grows from whatever value the caller passed in.
                        If LoadTypeHelpers.LoadTypeCatalog.IsPermanent(L(f).Type) Then
                            Calculate_SZ_LineLoads_AtPoint += (S1 * LoadFactor)
                        Else
                            Calculate_SZ_LineLoads_AtPoint += (S1 * LoadFactor)
                            qPermCalc += (S1 * LoadFactor)
                        End If
                    End If
                Next
            Catch ex As Exception

            End Try

        End Function

        Public Shared Function Calculate_SH_LineLoads_AtPoint(ByRef MyN As Integer, ByRef L As List(Of LineLoads.LineLoad), ByRef x As Double,
                        ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As StageListHelpers.StageSettings, ByRef MyW As WallAnalysis.WallSolver,
                        ByRef DS As SummaryTableBuilder.DesignSection, ByRef IgnoreSide As Integer, ByRef S As SoilCodeCase, ByRef mElastic As Double,
                        ByRef P3 As CountryLookup.ProjectModel) As Double

            ' The function result is 0 by default, so an empty list returns 0.
            If L.Count = 0 Then Exit Function

            Dim f As Integer
            Dim S1, ZGWS, SurfaceZ As Double
            Dim LinePointZGeneral, LinePointXGeneral, HwallActive As Double
            Dim HasHorizontalLoads As Boolean

            Dim LoadFactor, PsiFactor As Double

            Calculate_SH_LineLoads_AtPoint = 0


            Try  'needed for hwall active
                ' ZGWS is the height from the wall bottom up to the ground surface at the wall. If
                ' Y_Surface throws, ZGWS stays 0 and is raised to 1 below.
                ZGWS = (ModMain.Y_Surface(MyW.XCoordinate, ST) - MyW.ReturnBottom)
            Catch ex As Exception

            End Try
            Try 'needed for hwall passive
                SurfaceZ = ZGWS
            Catch ex As Exception

            End Try
            ' Both heights are forced to at least 1, so the wall-height equations never receive
            ' zero or a negative height from here.
            If ZGWS <= 0 Then ZGWS = 1
            If SurfaceZ <= 0 Then SurfaceZ = 1

            ' HasHorizontalLoads stays False and is passed as UseHwallEquationB. In the default
            ' approach, a surface load therefore always takes the Poulos and Davis branch rather
            ' than the wall-height equations.
            HasHorizontalLoads = False 'if true then mh always positive
            'check use side here:
            Dim mh, mv As Double
            ' mh starts at 1 and is later passed to SetSoilCaseLoadFactors in the load-factor
            ' position. mv does not enter the sum.
            mh = 1 : mv = 1
            ' Exceptions inside the loop are swallowed, so the partial sum built so far is
            ' returned.
            Try
                For f = 0 To L.Count - 1
                    If L(f).IsActive(MyN) = True And L(f).IsOnWall = False Then

                        ' Loads at or left of the wall's x take ZGWS and the others take SurfaceZ;
                        ' both start from the same surface-minus-bottom value.
                        If L(f).XPosition <= MyW.XCoordinate Then
                            HwallActive = ZGWS
                        Else
                            HwallActive = SurfaceZ
                        End If
                        LinePointZGeneral = L(f).ZPositions(MyN) - z
                        LinePointXGeneral = L(f).XPosition - x

                        'X ist die position der last und z ist die Höhe über Errechnungsniveau

                        Select Case IgnoreSide
                            ' IgnoreSide −1 keeps only loads strictly right of x, 1 keeps only
                            ' loads strictly left of x, and 0 keeps all of them.
                            Case -1
                                'ignore pressures left of x (used for wallpile right)
                                If L(f).XPosition <= x Then Continue For
                            Case 0
                                'no side def... usedefault according to system side
                                '(no action) 
                            Case 1
                                'ignore pressures right of x (used for wall pile left)
                                If L(f).XPosition >= x Then Continue For
                                ' For left-side loads DX is flipped so that it is positive toward
                                ' the load. Example: x = 4 and a load at 1 give DX = 3 instead of
                                ' −3.
                                LinePointXGeneral = x - L(f).XPosition
                        End Select

                        Dim HorizontalDistance As Double
                        Dim Tempd As Double = 0
                        ' For a load below the surface, Tempd is its depth below the ground at its
                        ' own x, which Melan uses as d; surface loads keep 0. The depth is read
                        ' from DS.LineLoads(f), so L must be in the same order as that list.
                        If L(f).IsSurface = False Then
                            Tempd = ModMain.Y_SurfaceGeneral(MyN, L(f).XPosition, DS) - DS.LineLoads(f).ZPositions(MyN)
                        End If

                        Dim LineisSurface As Boolean = L(f).IsSurface

                        ' A cut-off load is treated as a surface load. Its wall height is limited
                        ' to its elevation above the active wall bottom, with a minimum of 1.
                        ' Example: load at 8, wall bottom −2, ZGWS 12 gives min(12, 10) = 10. The
                        ' depth d is also limited to the load elevation.
                        If L(f).CutOffAboveElevation Then
                            LineisSurface = True 'energy cutoff above is only used in first part of ChinaDB33_T1008_2014
                            HwallActive = Min(HwallActive, L(f).ZPositions(MyN) - ST.WallBottomActive)
                            HwallActive = Max(HwallActive, 1)
                            Tempd = Min(Tempd, L(f).ZPositions(MyN))

                            ' A cut-off load with no horizontal component gives nothing to points
                            ' above its elevation, so it is skipped.
                            If L(f).PxLoads(MyN) = 0 AndAlso z > L(f).ZPositions(MyN) Then
                                'this load has no effect on calculation
                                Continue For
                            End If
                        End If

                        S1 = SH_LineLoad(L(f).PxLoads(MyN), L(f).PzLoads(MyN), v, LinePointZGeneral, LinePointXGeneral, LineisSurface, Tempd, HwallActive, HasHorizontalLoads, L(f).ElasticityEquation, DS.ProjectInfo)
                        SetSoilCaseLoadFactors(L(f).Type, S, mh, mv, False, False)
                        ' Each load's stress is multiplied by its own mh and by mElastic, which is
                        ' the same for every load.
                        Calculate_SH_LineLoads_AtPoint += (S1 * mh * mElastic)

                    End If
                Next
            Catch ex As Exception

            End Try

        End Function

        ''' <summary>
        ''' everything else is done in SurchargeApplyLateralFromVertical
        ''' </summary>
        Public Shared Sub StripSurcharges_ApplyFromVerticalStressAndKa(ByRef S1 As SurchargeCalculations.Surcharge, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection,
                                                                             ByRef MyN As Integer, THETAdegV As Double, ByRef MyLF As Double, ByRef IsTwoWay As Boolean,
                                                                             ByRef OptConsiderSoilPHI As Double, ByRef tempUserCode As SoilCodeDefaults.SoilCodeSet,
                                                                             ByRef OptUseElasticityToSV As Boolean, ByRef MySoils As List(Of EarthPressure.SoilLayer2), ByRef MyB As BoringHelpers.Boring,
                                                                             ByRef OptDistApproach As Integer, ByRef P3 As CountryLookup.ProjectModel)


            ' Approach 5 is checked first, so the CIRIA SP95 method runs regardless of the
            ' elasticity and two-way flags.
            If OptDistApproach = 5 Then
                StripSurcharge_CiriaSP95_1993_MEthod(MyN, MyW, DS, ST, S1, tempUserCode, MySoils, MyLF, P3)
                Exit Sub
            End If

            Dim UseApproach7 As Boolean
            ' Without the elasticity option, two-way spread takes precedence; otherwise the
            ' one-direction method runs, with approach 7 passed as a flag. With the elasticity
            ' option, every approach other than 5 goes to StripSurcharge_ElasticToVerticalThenKa.
            If OptUseElasticityToSV = False Then
                If IsTwoWay Then
                    StripSurcharges_ApplyFromVerticalStressAndKaTwoWay(S1, MyW, ST, DS, MyN, THETAdegV, MyLF)
                    Exit Sub
                End If
                If OptDistApproach = 7 Then UseApproach7 = True
                StripSurcharge_ApplyFromVerticalStressAndKaOneDirection(S1, MyW, ST, DS, MyN, THETAdegV, MyLF, OptConsiderSoilPHI, tempUserCode, UseApproach7, P3)
                Exit Sub
            End If

            StripSurcharge_ElasticToVerticalThenKa(S1, MyN, MyW, ST, MyLF, DS, MyB, MySoils, tempUserCode, P3)

        End Sub

        Public Shared Sub StripSurcharges_ApplyFromVerticalStressAndKaTwoWay(ByRef S1 As SurchargeCalculations.Surcharge, ByRef MyW As WallAnalysis.WallSolver, ByRef ST As StageListHelpers.StageSettings, ByRef DS As SummaryTableBuilder.DesignSection,
                                                                             ByRef MyN As Integer, THETAdegV As Double, ByRef MyLF As Double)

            ' mCount is the upper bound of the wall's elevation array, so each work array holds
            ' mCount + 1 entries, one per elevation.
            Dim mCount As Integer = MyW.RES.EL.GetUpperBound(0)
            Dim DistanceToStress As Double() = New Double(mCount) {}
            Dim ZToStress0 As Double() = New Double(mCount) {}
            Dim ZToStress As Double() = New Double(mCount) {}
            Dim ZToTotAct As Double() = New Double(mCount) {}

            Dim minX, maxx As Double
            ' The x values of the first and last left-surface points bound the range over which
            ' the surcharge is spread.
            minX = ST.LeftSurface(0).X
            maxx = ST.LeftSurface(ST.LeftSurface.GetUpperBound(0)).X

            Dim THETArad As Double
            ' The angle is first replaced by its complement and then converted to radians.
            ' Example: 60° becomes 30°, about 0.524 rad.
            THETArad = 90 - THETAdegV 'to support both +/- theta alternatively compare e.g. the '2 way case case3.wpf 09 07 2020 
            THETArad *= Math.PI / 180
            ' The still-empty arrays are handed over by reference, so the called routine can fill
            ' DistanceToStress and ZToStress0 in place.
            Call StripSurcharge_ApplyToVerticalStress(S1, MyW, ST, DS, MyN, minX, maxx, DistanceToStress, ZToStress0, THETArad, MyLF)

            Array_Copy(DistanceToStress, ZToStress, True)
            Array_Copy(ZToStress0, ZToTotAct, True)

            Dim d As Integer
            ' This loop finds the first index where DistanceToStress turns nonzero and zeroes
            ' ZToStress there. The reverse loop below zeroes the last nonzero DistanceToStress
            ' entry before the values drop back to zero. Example: 0,0,3,4,5,0 sets ZToStress(2) =
            ' 0 and DistanceToStress(4) = 0. Exit For limits each loop to one edge, and an array
            ' with no such transition is left unchanged.
            For d = 1 To mCount
                If Not DistanceToStress(d) = 0 And DistanceToStress(d - 1) = 0 Then
                    ZToStress(d) = 0.0#
                    Exit For
                End If
            Next
            For d = mCount To 1 Step -1
                If DistanceToStress(d) = 0 And Not DistanceToStress(d - 1) = 0 Then
                    DistanceToStress(d - 1) = 0.0#
                    Exit For
                End If
            Next

            ' All four arrays go on to SurchargeApplyLateralFromVertical, which turns them into
            ' lateral pressure on the wall.
            SurchargeApplyLateralFromVertical(MyW, MyN, ST, ZToStress, DistanceToStress, ZToTotAct, ZToStress0)

        End Sub


    End Class


End Module
