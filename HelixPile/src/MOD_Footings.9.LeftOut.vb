Partial Module MOD_Footings
    Partial Class Footing

        '0=Local
        '1=Global

        'LateralGroupMode is an integer that determines how the group pile cap lateral load is divided up into individual loads
        '0=Equilibrium                          - uses a least squares method to divide up the lateral load such that the sum of individual pile loads is zero.
        '1=Applied at local origin              - so that the overall pile cap Vx and Vy affect the local Vx and Vy in the pile, the torsion causes a secondary Vy in X piles and Vx in Y piles
        '2=Applied Isotropically                - so that the overall pile cap Vx and VY affect Vy in X piles and Vx in Y piles, torsion has a second order effect on the piles yaw moments.

        'VerticalGroupMode is an integer that determines how the group pile cap vertical loads are divided up into individual loads
        '0=Equilibrium          - uses a least squares method to divide up the moments so that the sum of individual pile vertical loads is zero
        '1=Rigid               - so that the rotation of the footing varies linearly with applications of moment
        '2=elastic             - so that the moment axis varies with the stiffness of the piles

        '0=Impose pile reaction and limit moment (M=qL^2/15)
        '1=Discrete piles as point loads in FE model
        '0=Distribution varies at zones
        '1=Distribution as tributary area
        '0= No lateral restraint (treat as slab with vertical point loads)
        '1= Lateral soil springs defined as (K1+Kp)x^2
        '2= Lateral linear soil springs 


        'the Lateral soil springs are defined in each zone as k1+k2,z*z^2, where z is the depth from the base of the pile cap (top of zone)
        'when a zone has pile cap above it, then the Kp*x^2 is added to the zone of pile cap that is above the soil 
        'the Kp*x^2 is added from greatest to least where k1 is adjusted to ensure that the normal pressure at the top of the zone is correct
        'where the K1 + k2,z*x^2 of a zone is completely matched by the Kp*x^2 of the zone above, the K2,z*z^2 term is set to zero, and the other (k1+kp)x^2 terms are converted to kp*x^2
        'when another soil zone is added below this one, the k2,z*z^2 term is assigned

        Sub ReadXML(ByRef xL As XmlNode)
            Dim PileReadingMode As Integer = -1
            Dim FLreadingmode As Integer = -1
            ' Piles, MyLoads, MyAreaLoads and MyLinearLoads must already exist, because Clear on a
            ' Nothing list throws before any element is read.
            Piles.Clear()
            MyLoads.Clear()
            MyAreaLoads.Clear()
            MyLinearLoads.Clear()
            ' Replaced up front, so a file with no UserPerimeter element does not keep the
            ' perimeter from a previous read.
            UserPerimeter = New SurfaceLine
            ' Unrecognised element names are skipped. CDbl and CBool parse with the current
            ' culture. Text they cannot convert throws and stops the read, leaving the lists
            ' cleared and only the earlier elements applied.
            For Each child As XmlNode In xL.ChildNodes
                Select Case child.LocalName
                    Case "Name" : Name = child.InnerText
                    Case "By" : By = CDBL(child.InnerText)
                    Case "Bx" : Bx = CDBL(child.InnerText)
                    Case "Dx" : Dx = CDbl(child.InnerText)
                    Case "Dy" : Dy = CDbl(child.InnerText)
                    Case "ElasticityEquation" : ElasticityEquation = CInt(child.InnerText)
                    Case "L" : L = CDbl(child.InnerText)
                    Case "Shape" : Shape = CInt(child.InnerText)
                    Case "T" : T = CDBL(child.InnerText)
                    Case "THETA" : THETA = CDBL(child.InnerText)
                    Case "X" : x = CDbl(child.InnerText)
                    Case "Y" : y = CDbl(child.InnerText)
                    Case "Z" : z = CDbl(child.InnerText)
                    Case "WallIndex" : WallIndex = CInt(child.InnerText)
                    Case "PilesAreFixed" : PilesAreFixed = CBool(child.InnerText)
                    ' The file tag is "LoadingModel" while the field is LoadingMode. Likewise the
                    ' stage tag "My" fills Myy, and "PrefferedReinforcements" is matched with that
                    ' exact spelling.
                    Case "LoadingModel" : LoadingMode = CInt(child.InnerText)
                    Case "LateralGroupMode" : LateralGroupMode = CInt(child.InnerText)
                    Case "VerticalGroupMode" : VerticalGroupMode = CInt(child.InnerText)
                    Case "TreatAsPileRaft" : TreatAsPileRaft = CBool(child.InnerText)
                    Case "IgnorePileCapWeight" : IgnorePileCapWeight = CBool(child.InnerText)
                    Case "RigidPerimeterConnection" : RigidPerimeterConnection = CBool(child.InnerText)
                    Case "PileRaftPileMethod" : PileRaftPileMethod = CInt(child.InnerText)
                    Case "PileRaftSoilSpringMethod" : PileRaftSoilSpringMethod = CInt(child.InnerText)
                    Case "PileRaftLateralResMethod" : PileRaftLateralResMethod = CInt(child.InnerText)
                    Case "ConcMatIndex" : ConcMatIndex = CInt(child.InnerText)
                    Case "RebarMatIndex" : RebarMatIndex = CInt(child.InnerText)
                    Case "Chamfer" : chamfer = CDbl(child.InnerText)
                    Case "r" : r = CDbl(child.InnerText)
                    Case "MaterialType" : MaterialType = CInt(child.InnerText)
                    Case "SteelMatIndex" : SteelMatIndex = CInt(child.InnerText)
                    Case "Nstages" : PileReadingMode = CInt(child.InnerText) : RedimStages(PileReadingMode, False)
                    ' Stage slots are filled in the order StageData elements appear. The counter
                    ' starts at -1, so the first element writes index 0 and the next writes index
                    ' 1. The counter is never reset, so the stage arrays must already hold one
                    ' slot per StageData element.
                    Case "StageData" : FLreadingmode += 1
                        For Each nextChild As XmlNode In child.ChildNodes
                            Select Case nextChild.LocalName
                                Case "IsActive" : IsActive(FLreadingmode) = CBool(nextChild.InnerText)
                                Case "AverageLoad" : AverageLoad(FLreadingmode) = CBool(nextChild.InnerText)
                                Case "Mx" : Mx(FLreadingmode) = CDbl(nextChild.InnerText)
                                Case "My" : Myy(FLreadingmode) = CDbl(nextChild.InnerText)
                                Case "Vx" : Vx(FLreadingmode) = CDbl(nextChild.InnerText)
                                Case "Vy" : Vy(FLreadingmode) = CDbl(nextChild.InnerText)
                                Case "P" : P(FLreadingmode) = CDbl(nextChild.InnerText)
                                Case "TreatAsPointLoad" : TreatAsPointLoad(FLreadingmode) = CBool(nextChild.InnerText)
                                Case "Torsion" : Torsion(FLreadingmode) = CDbl(nextChild.InnerText)
                            End Select
                        Next

                    Case "FootingPiles"
                        For Each nextChild As XmlNode In child.ChildNodes
                            Select Case nextChild.LocalName
                                Case "FootingPile"
                                    Dim MyPile As New FootingPile
                                    MyPile.ReadFromXML(nextChild)
                                    Piles.Add(MyPile)
                            End Select
                        Next

                    Case "RestrainSlabSprings"
                        For Each nextChild As XmlNode In child.ChildNodes
                            Select Case nextChild.LocalName
                                Case "SlabSpring"
                                    Dim MySpring As New slabSpring
                                    MySpring.ReadFromXML(nextChild)
                                    RestrainSlabSprings.Add(MySpring)
                            End Select
                        Next

                    Case "FootingLoadGroups"
                        For Each nextChild As XmlNode In child.ChildNodes
                            Select Case nextChild.LocalName
                                Case "LoadGroup"
                                    Dim MyGroup As New LoadGroup
                                    MyGroup.ReadFromXML(nextChild)
                                    MyLoads.Add(MyGroup)
                            End Select
                        Next

                    Case "UserPerimeter" : UserPerimeter = New SurfaceLine
                        For Each nextChild As XmlNode In child.ChildNodes
                            Select Case nextChild.LocalName
                                Case "SurfaceLine" : UserPerimeter.ReadFromXML(nextChild)
                            End Select
                        Next


                    ' Clearing here means a repeated AreaLoads element replaces the earlier loads.
                    ' Repeated FootingPiles or FootingLoadGroups elements add to the same list
                    ' instead.
                    Case "AreaLoads" : MyAreaLoads.Clear
                        For Each nextChild As XmlNode In child.ChildNodes
                            Select Case nextChild.LocalName
                                Case "AreaLoad"
                                    Dim MyAreaLoad As New MOD_AreaLoad.AreaLoad
                                    MyAreaLoad.ReadFromXML(nextChild)
                                    MyAreaLoads.Add(MyAreaLoad)
                            End Select
                        Next

                    Case "LinearLoads" : MyLinearLoads.Clear
                        For Each nextChild As XmlNode In child.ChildNodes
                            Select Case nextChild.LocalName
                                Case "LinearLoad"
                                    Dim MyLinearLoad As New LinearLoadModule.LinearLoad
                                    MyLinearLoad.ReadFromXML(nextChild)
                                    MyLinearLoads.Add(MyLinearLoad)
                            End Select
                        Next

                    Case "SlabStrips" : SlabStrip.ReadXMLlist(child.ChildNodes, SlabStrips)

                    Case "PrefferedReinforcements" : PreferredReinforcements = New SlabPreferredReinforcementSets : PreferredReinforcements.ReadXML(child.ChildNodes)


                    Case "TreatAsSlab" : TreatAsSlab = CBool(child.InnerText)

                    Case "UseSideWalls" : UseSideWalls = CBool(child.InnerText)

                    Case "Hwalls" : Hwalls = CDbl(child.InnerText)
                    Case "Twalls" : Twalls = CDbl(child.InnerText)

                End Select
            Next
            ' Runs once, after every element has been read. It therefore sees the final geometry
            ' and pile list whatever order the elements came in.
            ResetPileXYZ()
        End Sub


        ''' <summary>
        ''' Bearing capacity factor for surcharge
        ''' </summary>
        ''' <param name="FR"></param>
        ''' <returns></returns>
        Function FOOT_Nq(ByRef FR As Double) As Double
            ' Example: FR = 30 gives tan²(60°) = 3.0 and exp(π·tan 30°) ≈ 6.13, so Nq ≈ 18.40. FR
            ' = 0 gives exactly 1.
            Dim rad As Double = FR * PI / 180
            Return Math.Tan(PI / 4 + rad / 2) ^ 2 * Math.Exp(PI * Math.Tan(rad))
        End Function

        Function FOOT_Nc(ByRef FR As Double) As Double
            Dim rad As Double = FR * PI / 180
            ' At zero friction the general formula divides zero by sin(0) and would give NaN, so
            ' the limit value is returned instead. Small nonzero angles approach it through the
            ' formula, e.g. FR = 1 gives about 5.38.
            If FR = 0 Then Return 5.14
            ' Example: FR = 30 gives (18.40 − 1)·cot 30° ≈ 30.14.
            Return (FOOT_Nq(FR) - 1) * Math.Cos(rad) / Math.Sin(rad)
        End Function

        ''' <summary>
        ''' MyCase selects one of three formulas, and any other value returns 0. With FR = 30 (Nq =
        ''' 18.40), cases 0, 1 and 2 give about 22.40, 15.67 and 15.07. The result is returned as
        ''' Object, so callers convert it.
        ''' </summary>
        Function FOOT_Ng(ByVal MyCase As Integer, ByRef FR As Double)
            Dim rad As Double = FR * PI / 180
            Dim S As Double = FOOT_Nq(FR)

            Select Case MyCase
                Case 0 : Return 2 * (S + 1) * Math.Tan(rad)
                Case 1 : Return (S - 1) * Math.Tan(1.4 * rad)
                Case 2 : Return 1.5 * (S - 1) * Math.Tan(rad)
            End Select
            Return 0.0
        End Function

        ''' <summary>
        ''' Same as the degree version, but with isRad = True FR is taken as already in radians.
        ''' Returns Object.
        ''' </summary>
        Function FOOT_Nq(ByRef FR As Double, ByRef isRad As Boolean)
            Dim rad As Double = FR
            If Not (isRad) Then rad *= PI / 180
            Return Math.Tan(PI / 4 + rad / 2) ^ 2 * Math.Exp(PI * Math.Tan(rad))
        End Function

        Function FOOT_Nc(ByRef FR As Double, ByRef IsRad As Boolean) As Double
            Dim rad As Double = FR
            If Not (IsRad) Then rad *= PI / 180
            ' The zero test is on the raw input. This holds for both units because zero degrees
            ' and zero radians are the same.
            If FR = 0 Then Return 5.14
            Return (CDbl(FOOT_Nq(FR, IsRad)) - 1) * Math.Cos(rad) / Math.Sin(rad)
        End Function


        Function FOOT_Ng(MyCase As Integer, ByRef FR As Double, ByRef IsRAD As Boolean)
            Dim deg As Double = FR
            ' Radians are turned back into degrees because the degree overload does its own
            ' conversion. Only the local copy changes, so the caller's FR is untouched.
            If IsRAD Then deg *= 180 / PI
            Return CDbl(FOOT_Ng(MyCase, deg))
        End Function


        ''' <summary>
        ''' Strip footings, and MyCase values other than 0 and 1, return 1. L, and Nc for case 0,
        ''' must be nonzero or the ratio is infinite. Example with B/L = 0.5, Nq = 18.40, Nc =
        ''' 30.14: case 0 gives ≈ 1.305. Case 1 with FR = 30 gives 1 + 0.2·0.5·3 = 1.30.
        ''' </summary>
        Function FOOT_Fcs(ByVal MyCase As Integer, ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, FR As Double, ByRef Nq As Double, ByRef Nc As Double) As Double
            Dim rad As Double
            Dim S As Double = 1
            'Bearing capacity Fs factor
            'Bowels(1988)
            If Not (IsStrip) Then
                Select Case MyCase
                    Case 0
                        S = 1 + (B * Nq) / (L * Nc)
                        Return S
                    Case 1
                        'Terzaghi(1951
                        'NAVFAC(1982)
                        'Saran and Agarwal(1991)
                        If FR < 10 Then
                            S = 1 + 0.2 * B / L
                        Else
                            ' rad briefly holds 45 + FR/2 in degrees until the next line converts
                            ' it.
                            rad = 45 + FR / 2
                            rad *= PI / 180
                            S = 1 + 0.2 * (B / L) * Math.Tan(rad) ^ 2
                        End If
                        Return S
                End Select
            End If
            Return S
        End Function



        ''' <summary>
        ''' Strip footings and unknown MyCase return 1. With B/L = 0.5 and FR = 30, case 0 gives 1 +
        ''' 0.5·0.577 ≈ 1.289 and case 1 gives 1 + 0.1·0.5·3 = 1.15.
        ''' </summary>
        Function FOOT_Fqs(ByVal MyCase As Integer, ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, FR As Double) As Double
            Dim rad As Double
            Dim S As Double = 1
            'Bearing capacity factors Fq and Fs
            'Meyerhoff(1963)
            If Not (IsStrip) Then
                rad = FR * PI / 180
                Select Case MyCase
                    Case 0
                        S = 1 + (B * Math.Tan(rad)) / (L)
                        Return S
                    Case 1
                        'DeBeer(1970)
                        'Vesic(1973)
                        'Saran and Agarwal(1991)
                        If FR < 10 Then
                            S = 1
                        Else
                            rad = 45 + FR / 2
                            rad *= PI / 180
                            S = 1 + 0.1 * (B / L) * Math.Tan(rad) ^ 2
                        End If
                        Return S
                End Select
            End If
            Return S
        End Function


        ''' <summary>
        ''' Strip footings and unknown MyCase return 1. With B/L = 0.5, case 0 gives 0.5. Case 1
        ''' with FR = 30 gives 1.15, the same expression as case 1 of FOOT_Fqs.
        ''' </summary>
        Function FOOT_Fgs(ByVal MyCase As Integer, ByRef B As Double, ByRef L As Double, ByVal IsStrip As Boolean, FR As Double) As Double
            Dim rad As Double
            Dim S As Double = 1
            'Bearing capacity Fgamma factor
            If Not (IsStrip) Then
                rad = FR * PI / 180
                Select Case MyCase
                    Case 0 'Meyerhoff(1963)
                        S = 1 - (B / L)
                        Return S
                    Case 1 'DeBeer(1970)
                        'Vesic(1973)
                        If FR < 10 Then
                            S = 1
                        Else
                            rad = 45 + FR / 2
                            rad *= PI / 180
                            S = 1 + 0.1 * (B / L) * Math.Tan(rad) ^ 2
                        End If
                        Return S
                End Select
            End If
            Return S
        End Function


        ''' <summary>
        ''' Both angles are in radians, and a level base (thetaBaseRAD = 0) gives 1. Example: a 10°
        ''' tilt (0.1745) with FR = 30° gives exp(−0.2015) ≈ 0.818. Returns Object.
        ''' </summary>
        Public Function Foot_bq(ByRef thetaBaseRAD As Double, ByRef FRrad As Double)
            Return Math.Exp(-2 * thetaBaseRAD * Math.Tan(FRrad))
        End Function

        ''' <summary>
        ''' The same 10° tilt and 30° friction give exp(−0.272) ≈ 0.762. Returns Object.
        ''' </summary>
        Public Function Foot_bg(ByRef thetaBaseRAD As Double, ByRef FRrad As Double)
            Return Math.Exp(-2.7 * thetaBaseRAD * Math.Tan(FRrad))
        End Function


        ''' <summary>
        ''' Works on the depth ratio Df/B, so B must be nonzero. Strip footings and unknown MyCase
        ''' return 1.
        ''' </summary>
        Function FOOT_Fcd(ByVal MyCase As Integer, ByRef B As Double, ByRef Df As Double, ByVal IsStrip As Boolean, FR As Double, ByRef Nq As Double, ByRef Nc As Double) As Double
            Dim rad As Double
            Dim S As Double = 1
            'Bearing capacity Fd factor
            If Not IsStrip Then

                Select Case MyCase
                    Case 0 'Hansen(1970)
                        ' Example: Df = 1, B = 2 gives 1.2. Beyond Df/B = 1 the arctangent (in
                        ' radians) slows the growth, so Df = 4, B = 2 gives 1 + 0.4·1.107 ≈ 1.443.
                        ' This branch never exceeds 1 + 0.4·π/2 ≈ 1.63.
                        If (Df / B) <= 1 Then
                            S = 1 + 0.4 * Df / B
                            Return S
                        Else
                            S = 1 + 0.4 * Math.Atan(Df / B)
                            Return S
                            'Vesic(1970)
                        End If
                    Case 1 'DeBeer(1970)
                        'Vesic(1973)
                        If FR < 10 Then
                            S = 1 + 0.2 * Df / B
                        Else
                            rad = 45 + FR / 2
                            rad *= PI / 180
                            ' Here tan is not squared. FR = 30 and Df/B = 0.5 give 1 +
                            ' 0.2·0.5·1.732 ≈ 1.173.
                            S = 1 + 0.2 * (Df / B) * Math.Tan(rad)
                        End If
                        Return S
                End Select
            End If
            Return S
        End Function
    End Class
End Module
